' Stand-in for the SnmpSharpNet library (SnmpSharpNet.Oid): only what GENEVA calls, plus
' Equals/GetHashCode so that an Oid can key a Dictionary.

''' <summary>An object identifier such as 1.3.6.1.2.1.1.1.0.</summary>
Public Class Oid

    Private ReadOnly _parts As UInteger()

    ''' <summary>Parses dotted text ("1.3.6.1", a leading dot is allowed). Anything else raises
    ''' an ArgumentException.</summary>
    Public Sub New(value As String)
        _parts = Parse(value)
        If _parts Is Nothing Then Throw New ArgumentException("Not an object identifier: """ & value & """", NameOf(value))
    End Sub

    Friend Sub New(parts As UInteger())
        _parts = parts
    End Sub

    Friend ReadOnly Property Parts As UInteger()
        Get
            Return _parts
        End Get
    End Property

    ''' <summary>Dotted form without a leading dot, e.g. "1.3.6.1.2.1.1.1.0".</summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder()
        For i As Integer = 0 To _parts.Length - 1
            If i > 0 Then sb.Append("."c)
            sb.Append(_parts(i).ToString(CultureInfo.InvariantCulture))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>True when <paramref name="leaf"/> lies under this OID: it is longer and starts with
    ''' all of this OID's numbers. An OID is not the root of itself.</summary>
    Public Function IsRootOf(leaf As Oid) As Boolean
        If leaf Is Nothing OrElse leaf._parts.Length <= _parts.Length Then Return False
        For i As Integer = 0 To _parts.Length - 1
            If leaf._parts(i) <> _parts(i) Then Return False
        Next
        Return True
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other As Oid = TryCast(obj, Oid)
        If other Is Nothing OrElse other._parts.Length <> _parts.Length Then Return False
        For i As Integer = 0 To _parts.Length - 1
            If other._parts(i) <> _parts(i) Then Return False
        Next
        Return True
    End Function

    Public Overrides Function GetHashCode() As Integer
        Dim h As Integer = 17
        For Each p As UInteger In _parts
            h = CInt((CLng(h) * 31 + p) And &H7FFFFFFFL)
        Next
        Return h
    End Function

    ''' <summary>The numbers of dotted text, or Nothing when the text is not an encodable OID
    ''' (first number 0 to 2, second below 40 unless the first is 2).</summary>
    Friend Shared Function Parse(value As String) As UInteger()
        If value Is Nothing Then Return Nothing
        Dim text As String = value.Trim()
        If text.StartsWith(".", StringComparison.Ordinal) Then text = text.Substring(1)
        If text.Length = 0 Then Return Nothing
        Dim pieces As String() = text.Split("."c)
        Dim parts(pieces.Length - 1) As UInteger
        For i As Integer = 0 To pieces.Length - 1
            If pieces(i).Length = 0 Then Return Nothing
            For Each c As Char In pieces(i)
                If c < "0"c OrElse c > "9"c Then Return Nothing
            Next
            If Not UInteger.TryParse(pieces(i), NumberStyles.None, CultureInfo.InvariantCulture, parts(i)) Then Return Nothing
        Next
        If parts(0) > 2UI Then Return Nothing
        If parts.Length > 1 AndAlso parts(0) < 2UI AndAlso parts(1) >= 40UI Then Return Nothing
        Return parts
    End Function

End Class
