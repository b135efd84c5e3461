' Stand-in for the commercial Dart SSH library (Dart.Ssh): it hands the work to SSH.NET
' (Renci.SshNet). Only the members that GENEVA calls are here.
Imports System.IO
Imports Renci.SshNet

''' <summary>
''' SFTP client. SSH.NET opens and authenticates a session in one call, so Connect only checks
''' where to go and Authenticate opens the session: a connection error therefore surfaces there.
''' State is <see cref="ConnectionState.Connected"/> (3) only once Authenticate has succeeded.
''' Relative remote paths start from the folder the server logs in to.
''' </summary>
Public Class Sftp
    Implements IDisposable

    Private ReadOnly _connection As New SshConnection()
    Private _client As SftpClient
    Private _connecting As Boolean

    ''' <summary>Server and proxy to use; set before Connect.</summary>
    Public ReadOnly Property Connection As SshConnection
        Get
            Return _connection
        End Get
    End Property

    Public ReadOnly Property State As ConnectionState
        Get
            If _client IsNot Nothing AndAlso _client.IsConnected Then Return ConnectionState.Connected
            If _connecting Then Return ConnectionState.Connecting
            Return ConnectionState.Closed
        End Get
    End Property

    ''' <summary>Starts a session to Connection.RemoteEndPoint; Authenticate completes it.</summary>
    Public Sub Connect()
        If String.IsNullOrEmpty(_connection.RemoteEndPoint.HostNameOrAddress) Then
            Throw New InvalidOperationException("No host set in Connection.RemoteEndPoint.")
        End If
        Close()
        _connecting = True
    End Sub

    ''' <summary>Opens the session and logs in with a password (or keyboard-interactive).</summary>
    Public Sub Authenticate(user As String, password As String)
        If Not _connecting Then Throw New InvalidOperationException("Authenticate needs Connect first.")
        _connecting = False

        Dim passwordMethod As New PasswordAuthenticationMethod(user, password)
        Dim keyboardMethod As New KeyboardInteractiveAuthenticationMethod(user)
        AddHandler keyboardMethod.AuthenticationPrompt,
            Sub(sender, e)
                For Each prompt In e.Prompts
                    prompt.Response = password
                Next
            End Sub

        Dim server As SshEndPoint = _connection.RemoteEndPoint
        Dim proxy As HttpProxyData = _connection.Proxy
        Dim info As ConnectionInfo
        If proxy IsNot Nothing Then
            info = New ConnectionInfo(server.HostNameOrAddress, server.Port, user,
                                      ProxyTypes.Http, proxy.HostNameOrAddress, proxy.Port,
                                      proxy.Username, proxy.Password,
                                      passwordMethod, keyboardMethod)
        Else
            info = New ConnectionInfo(server.HostNameOrAddress, server.Port, user,
                                      passwordMethod, keyboardMethod)
        End If

        Dim client As New SftpClient(info)
        Try
            client.Connect()
        Catch
            client.Dispose()
            Throw
        End Try
        _client = client
    End Sub

    ''' <summary>The entries of a remote folder, without "." and "..".</summary>
    Public Function List(remoteFolder As String) As List(Of ListEntry)
        Dim entries As New List(Of ListEntry)
        For Each file In Session.ListDirectory(remoteFolder)
            If file.Name = "." OrElse file.Name = ".." Then Continue For
            entries.Add(New ListEntry(file.Name, file.IsRegularFile))
        Next
        Return entries
    End Function

    ''' <summary>Downloads a remote file to a local file, which is replaced if it exists.</summary>
    Public Sub [Get](remotePath As String, localPath As String)
        ' The remote file is opened first, so a missing one leaves no empty local file behind.
        Using source As Stream = Session.OpenRead(remotePath)
            Using target As FileStream = File.Create(localPath)
                source.CopyTo(target)
            End Using
        End Using
    End Sub

    ''' <summary>Uploads a local file to a remote file, which is replaced if it exists.</summary>
    Public Sub Put(localPath As String, remotePath As String, Optional mode As CopyMode = CopyMode.Overwrite)
        Using source As FileStream = File.OpenRead(localPath)
            Session.UploadFile(source, remotePath, True)
        End Using
    End Sub

    ''' <summary>Deletes a remote file.</summary>
    Public Sub Remove(remotePath As String)
        Session.DeleteFile(remotePath)
    End Sub

    ''' <summary>Ends the session. Does nothing when there is none.</summary>
    Public Sub Close()
        _connecting = False
        If _client Is Nothing Then Return
        Dim client As SftpClient = _client
        _client = Nothing
        Try
            If client.IsConnected Then client.Disconnect()
        Finally
            client.Dispose()
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub

    Private ReadOnly Property Session As SftpClient
        Get
            If State <> ConnectionState.Connected Then Throw New InvalidOperationException("No authenticated SFTP session.")
            Return _client
        End Get
    End Property

End Class
