' Stand-in for the commercial Limilabs FTP client library (Limilabs.FTP.Client): it hands the
' work to FluentFTP. Only the members that GENEVA calls are here.
Imports System.IO
Imports System.Net
Imports System.Security.Authentication
Imports FluentFTP

''' <summary>
''' FTP client for plain FTP, FTP over explicit TLS (Connect then AuthTLS) and FTP over implicit
''' SSL (ConnectSSL). FluentFTP opens, secures and logs in a session in one call, so Connect,
''' ConnectSSL and AuthTLS only record where to go and how, and the session is opened by Login or
''' LoginAnonymous: a connection error therefore surfaces there, and Connected is True only once
''' logged in.
''' </summary>
Public Class Ftp
    Implements IDisposable

    Private Const DefaultImplicitSslPort As Integer = 990

    Private ReadOnly _client As FtpClient
    Private ReadOnly _sslConfiguration As New SSLConfiguration()
    Private _host As String
    Private _port As Integer
    Private _mode As FtpEncryptionMode = FtpEncryptionMode.None

    ''' <summary>
    ''' Raised while TLS is negotiated, with the errors the standard certificate check found. The
    ''' connection goes on only when IsValid is True once the handlers have run; with no handler
    ''' that means only a certificate without policy errors is accepted.
    ''' </summary>
    Public Event ServerCertificateValidate As EventHandler(Of ServerCertificateValidateEventArgs)

    Public Sub New()
        _client = New FtpClient()
        _client.SslProtocols = SslProtocols.Tls12 Or SslProtocols.Tls11 Or SslProtocols.Tls
        _client.ValidateAnyCertificate = False
        AddHandler _client.ValidateCertificate, AddressOf OnValidateCertificate
    End Sub

    ''' <summary>TLS settings, read when the session is opened.</summary>
    Public ReadOnly Property SSLConfiguration As SSLConfiguration
        Get
            Return _sslConfiguration
        End Get
    End Property

    ''' <summary>True while a logged-in session is open.</summary>
    Public ReadOnly Property Connected As Boolean
        Get
            Return _client.IsConnected
        End Get
    End Property

    ''' <summary>Targets host:port, in plain FTP, or in implicit SSL when useSSL is True.</summary>
    Public Sub Connect(host As String, port As Integer, useSSL As Boolean)
        Target(host, port, If(useSSL, FtpEncryptionMode.Implicit, FtpEncryptionMode.None))
    End Sub

    ''' <summary>Targets host:port (990 by default) in implicit SSL.</summary>
    Public Sub ConnectSSL(host As String, Optional port As Integer = DefaultImplicitSslPort)
        Target(host, port, FtpEncryptionMode.Implicit)
    End Sub

    ''' <summary>Secures the plain connection with AUTH TLS (explicit TLS) before the login.</summary>
    Public Sub AuthTLS()
        If _host Is Nothing Then Throw New InvalidOperationException("AuthTLS needs Connect first.")
        If _mode = FtpEncryptionMode.None Then _mode = FtpEncryptionMode.Explicit
    End Sub

    ''' <summary>Opens the session and logs in with the given account.</summary>
    Public Sub Login(user As String, password As String)
        OpenSession(New NetworkCredential(user, password))
    End Sub

    ''' <summary>Opens the session and logs in anonymously.</summary>
    Public Sub LoginAnonymous()
        OpenSession(New NetworkCredential("anonymous", "anonymous@"))
    End Sub

    ''' <summary>The entries of a remote folder.</summary>
    Public Function GetList(remoteFolder As String) As List(Of FtpItem)
        Dim items As New List(Of FtpItem)
        For Each entry As FtpListItem In _client.GetListing(remoteFolder)
            items.Add(New FtpItem(entry.Name))
        Next
        Return items
    End Function

    ''' <summary>Downloads a remote file to a local file, which is replaced if it exists.</summary>
    Public Sub Download(remotePath As String, localPath As String)
        If _client.DownloadFile(localPath, remotePath, FtpLocalExists.Overwrite, FtpVerify.None) = FtpStatus.Failed Then
            Throw New IOException("Download of " & remotePath & " failed.")
        End If
    End Sub

    ''' <summary>Uploads a local file to a remote file, which is replaced if it exists.</summary>
    Public Sub Upload(remotePath As String, localPath As String)
        If _client.UploadFile(localPath, remotePath, FtpRemoteExists.Overwrite, False, FtpVerify.None) = FtpStatus.Failed Then
            Throw New IOException("Upload of " & remotePath & " failed.")
        End If
    End Sub

    ''' <summary>Deletes a remote file.</summary>
    Public Sub DeleteFile(remotePath As String)
        _client.DeleteFile(remotePath)
    End Sub

    ''' <summary>Ends the session (QUIT). Does nothing when no session is open.</summary>
    Public Sub Close()
        If _client.IsConnected Then _client.Disconnect()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _client.Dispose()
    End Sub

    Private Sub Target(host As String, port As Integer, mode As FtpEncryptionMode)
        If String.IsNullOrEmpty(host) Then Throw New ArgumentException("No host given.", NameOf(host))
        _host = host
        _port = port
        _mode = mode
    End Sub

    Private Sub OpenSession(credentials As NetworkCredential)
        If _host Is Nothing Then Throw New InvalidOperationException("Connect or ConnectSSL must come before the login.")
        _client.Host = _host
        _client.Port = _port
        _client.EncryptionMode = _mode
        _client.ValidateCertificateRevocation = _sslConfiguration.CheckCertificateRevocation
        _client.Credentials = credentials
        Try
            _client.Connect()
        Catch
            ' A refused certificate or login must not leave a half-open session behind.
            Try
                _client.Disconnect()
            Catch
            End Try
            Throw
        End Try
    End Sub

    ' FluentFTP's certificate check: the caller's handlers decide, from the real policy errors.
    Private Sub OnValidateCertificate(control As FtpClient, e As FtpSslValidationEventArgs)
        Dim args As New ServerCertificateValidateEventArgs(e.PolicyErrors)
        RaiseEvent ServerCertificateValidate(Me, args)
        e.Accept = args.IsValid
    End Sub

End Class
