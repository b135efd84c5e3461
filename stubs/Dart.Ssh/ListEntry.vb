' Stand-in for the commercial Dart SSH library (Dart.Ssh): it hands the work to SSH.NET
' (Renci.SshNet). Only the members that GENEVA calls are here.

''' <summary>One entry of a remote folder, as returned by <see cref="Sftp.List"/>.</summary>
Public Class ListEntry

    Private ReadOnly _fileName As String
    Private ReadOnly _attributes As ListEntryAttributes

    Friend Sub New(fileName As String, isRegularFile As Boolean)
        _fileName = fileName
        _attributes = New ListEntryAttributes(isRegularFile)
    End Sub

    ''' <summary>The entry's name, without its folder.</summary>
    Public ReadOnly Property FileName As String
        Get
            Return _fileName
        End Get
    End Property

    Public ReadOnly Property Attributes As ListEntryAttributes
        Get
            Return _attributes
        End Get
    End Property

End Class

''' <summary>The type of a <see cref="ListEntry"/>.</summary>
Public Class ListEntryAttributes

    Private ReadOnly _isRegularFile As Boolean

    Friend Sub New(isRegularFile As Boolean)
        _isRegularFile = isRegularFile
    End Sub

    ''' <summary>True for a regular file (not a folder, link or device).</summary>
    Public ReadOnly Property IsRegularFile As Boolean
        Get
            Return _isRegularFile
        End Get
    End Property

End Class
