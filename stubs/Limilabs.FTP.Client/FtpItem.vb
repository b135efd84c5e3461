' Stand-in for the commercial Limilabs FTP client library (Limilabs.FTP.Client): it hands the
' work to FluentFTP. Only the members that GENEVA calls are here.

''' <summary>One entry of a remote folder listing, as returned by <see cref="Ftp.GetList"/>.</summary>
Public Class FtpItem

    Private ReadOnly _name As String

    Friend Sub New(name As String)
        _name = name
    End Sub

    ''' <summary>The entry's name, without its folder.</summary>
    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

End Class
