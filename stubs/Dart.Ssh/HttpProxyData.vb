' Stand-in for the commercial Dart SSH library (Dart.Ssh): it hands the work to SSH.NET
' (Renci.SshNet). Only the members that GENEVA calls are here.

''' <summary>An HTTP proxy (CONNECT) to reach the SSH server through.</summary>
Public Class HttpProxyData

    Public Property HostNameOrAddress As String
    Public Property Port As Integer
    ''' <summary>Proxy account; none is sent when empty.</summary>
    Public Property Username As String
    Public Property Password As String

End Class
