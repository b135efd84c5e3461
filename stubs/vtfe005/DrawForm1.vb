' Stand-in for the hidden-string class vtfe005.DrawForm1 (the service names it vtfe004).
' The real class hides strings that are not to be had here: this one decodes nothing and
' gives keys, images and texts of its own.
Public Class DrawForm1

    ''' <summary>Recreates the client's ID file from the standard one that ships beside the client.</summary>
    Public Shared Function BitMap01(n As Integer) As String
        Dim Standard As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ConfStdPc.xml")
        If Not File.Exists(Standard) Then Return "NG"
        Dim DossierID As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ZalbeTra", "Geneva", "ID")
        Directory.CreateDirectory(DossierID)
        File.Copy(Standard, Path.Combine(DossierID, "ConfStdPc.xml"), True)
        Return "OK"
    End Function

    ''' <summary>A blank placeholder image.</summary>
    Public Shared Function BitMap02(n As Integer) As Image
        Return New Bitmap(1, 1)
    End Function

    Public Shared Function BitMap03(n As Integer) As String
        Return ""
    End Function

    Public Shared Function BitMap04(n As Integer) As String
        Return ""
    End Function

    ''' <summary>Stand-in key for the report encryption.</summary>
    Public Shared Function BitMap05(n As Integer) As String
        Return "GENEVA stand-in report key"
    End Function

    ''' <summary>Stand-in key used where the client code is empty.</summary>
    Public Shared Function BitMap06(n As Integer) As String
        Return "GENEVA stand-in default code"
    End Function

End Class
