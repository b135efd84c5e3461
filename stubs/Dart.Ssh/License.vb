' Stand-in for the commercial Dart SSH library (Dart.Ssh): it hands the work to SSH.NET
' (Renci.SshNet). Only the members that GENEVA calls are here.

''' <summary>Licence of the library. The stand-in keeps the key and checks nothing.</summary>
Public Class License

    Private _key As String

    ''' <summary>Records the licence key.</summary>
    Public Sub [Set](key As String)
        _key = key
    End Sub

End Class
