' Stand-in for the commercial Limilabs FTP client library (Limilabs.FTP.Client): it hands the
' work to FluentFTP. Only the members that GENEVA calls are here.
Imports System.Net.Security

''' <summary>
''' Arguments of <see cref="Ftp.ServerCertificateValidate"/>: the policy errors the TLS layer found
''' in the server certificate, and the verdict. IsValid starts True only when there is no error,
''' and a handler may change it; the connection is kept only when it is True afterwards.
''' </summary>
Public Class ServerCertificateValidateEventArgs
    Inherits EventArgs

    Private ReadOnly _sslPolicyErrors As SslPolicyErrors

    Friend Sub New(policyErrors As SslPolicyErrors)
        _sslPolicyErrors = policyErrors
        IsValid = (policyErrors = SslPolicyErrors.None)
    End Sub

    ''' <summary>The errors found by the standard certificate check (None when there are none).</summary>
    Public ReadOnly Property SslPolicyErrors As SslPolicyErrors
        Get
            Return _sslPolicyErrors
        End Get
    End Property

    ''' <summary>Whether the certificate is accepted.</summary>
    Public Property IsValid As Boolean

End Class
