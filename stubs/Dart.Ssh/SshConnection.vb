' Stand-in for the commercial Dart SSH library (Dart.Ssh): it hands the work to SSH.NET
' (Renci.SshNet). Only the members that GENEVA calls are here.

''' <summary>Where an <see cref="Sftp"/> session goes: the server, and an optional proxy.</summary>
Public Class SshConnection

    Private ReadOnly _remoteEndPoint As New SshEndPoint()

    Friend Sub New()
    End Sub

    ''' <summary>The SSH server.</summary>
    Public ReadOnly Property RemoteEndPoint As SshEndPoint
        Get
            Return _remoteEndPoint
        End Get
    End Property

    ''' <summary>HTTP proxy to go through, or Nothing for a direct connection.</summary>
    Public Property Proxy As HttpProxyData

End Class

''' <summary>Host and port of the SSH server.</summary>
Public Class SshEndPoint

    Friend Sub New()
    End Sub

    Public Property HostNameOrAddress As String
    ''' <summary>TCP port, 22 unless set.</summary>
    Public Property Port As Integer = 22

End Class
