' Stand-in for the commercial Limilabs FTP client library (Limilabs.FTP.Client): it hands the
' work to FluentFTP. Only the members that GENEVA calls are here.

''' <summary>TLS settings of an <see cref="Ftp"/> connection, read when the session is opened.</summary>
Public Class SSLConfiguration

    Friend Sub New()
    End Sub

    ''' <summary>Whether the server certificate's revocation status is checked. Off unless set.</summary>
    Public Property CheckCertificateRevocation As Boolean = False

End Class
