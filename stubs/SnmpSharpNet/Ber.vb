' Stand-in for the SnmpSharpNet library: the BER encoding of SNMP v1/v2c messages and the
' decoding of their answers (ITU-T X.690 subset used by SNMP, RFC 1157 / RFC 3416).

Friend Module Ber

    ''' <summary>One tag-length-value.</summary>
    Friend Function Tlv(tag As Byte, content As Byte()) As Byte()
        Dim result As New List(Of Byte)(content.Length + 6)
        result.Add(tag)
        result.AddRange(EncodeLength(content.Length))
        result.AddRange(content)
        Return result.ToArray()
    End Function

    Friend Function Concat(ParamArray pieces As Byte()()) As Byte()
        Dim result As New List(Of Byte)()
        For Each p As Byte() In pieces
            result.AddRange(p)
        Next
        Return result.ToArray()
    End Function

    Private Function EncodeLength(length As Integer) As Byte()
        If length < &H80 Then Return New Byte() {CByte(length)}
        Dim bytes As New List(Of Byte)()
        Dim n As Integer = length
        While n > 0
            bytes.Insert(0, CByte(n And &HFF))
            n >>= 8
        End While
        bytes.Insert(0, CByte(&H80 Or bytes.Count))
        Return bytes.ToArray()
    End Function

    ''' <summary>INTEGER in the fewest two's-complement bytes.</summary>
    Friend Function EncodeInteger(value As Long) As Byte()
        Dim bytes As New List(Of Byte)()
        Dim v As Long = value
        Do
            bytes.Insert(0, CByte(v And &HFFL))
            v >>= 8
        Loop Until (v = 0 AndAlso (bytes(0) And &H80) = 0) OrElse (v = -1 AndAlso (bytes(0) And &H80) <> 0)
        Return Tlv(SnmpConstants.SMI_INTEGER, bytes.ToArray())
    End Function

    Friend Function EncodeOid(parts As UInteger()) As Byte()
        Dim content As New List(Of Byte)()
        Dim first As ULong = CULng(parts(0)) * 40UL
        If parts.Length > 1 Then first += parts(1)
        AddBase128(content, first)
        For i As Integer = 2 To parts.Length - 1
            AddBase128(content, parts(i))
        Next
        Return Tlv(SnmpConstants.SMI_OBJECTID, content.ToArray())
    End Function

    Private Sub AddBase128(target As List(Of Byte), value As ULong)
        Dim bytes As New List(Of Byte)()
        Dim v As ULong = value
        bytes.Add(CByte(v And &H7FUL))
        v >>= 7
        While v > 0
            bytes.Insert(0, CByte((v And &H7FUL) Or &H80UL))
            v >>= 7
        End While
        target.AddRange(bytes)
    End Sub

    ''' <summary>Reads BER from a byte array; any malformation raises FormatException.</summary>
    Friend Class Reader

        Private ReadOnly _data As Byte()
        Private _pos As Integer
        Private ReadOnly _end As Integer

        Friend Sub New(data As Byte(), start As Integer, length As Integer)
            _data = data
            _pos = start
            _end = start + length
        End Sub

        Friend ReadOnly Property AtEnd As Boolean
            Get
                Return _pos >= _end
            End Get
        End Property

        ''' <summary>Reads one TLV: returns its tag, and its content as offset and length.</summary>
        Friend Function ReadTlv(ByRef offset As Integer, ByRef length As Integer) As Byte
            If _pos + 2 > _end Then Throw New FormatException("truncated BER")
            Dim tag As Byte = _data(_pos)
            _pos += 1
            Dim first As Integer = _data(_pos)
            _pos += 1
            If first < &H80 Then
                length = first
            Else
                Dim count As Integer = first And &H7F
                If count = 0 OrElse count > 4 OrElse _pos + count > _end Then Throw New FormatException("bad BER length")
                Dim l As Long = 0
                For i As Integer = 1 To count
                    l = (l << 8) Or _data(_pos)
                    _pos += 1
                Next
                If l > Integer.MaxValue Then Throw New FormatException("bad BER length")
                length = CInt(l)
            End If
            If length < 0 OrElse _pos + length > _end Then Throw New FormatException("truncated BER")
            offset = _pos
            _pos += length
            Return tag
        End Function

        ''' <summary>A constructed TLV with the expected tag, as a reader over its content.</summary>
        Friend Function ReadConstructed(expectedTag As Byte) As Reader
            Dim offset, length As Integer
            Dim tag As Byte = ReadTlv(offset, length)
            If tag <> expectedTag Then Throw New FormatException("unexpected BER tag")
            Return New Reader(_data, offset, length)
        End Function

        Friend Function ReadInteger() As Long
            Dim offset, length As Integer
            If ReadTlv(offset, length) <> SnmpConstants.SMI_INTEGER Then Throw New FormatException("INTEGER expected")
            Return DecodeSigned(_data, offset, length)
        End Function

        Friend Function ReadOctets() As Byte()
            Dim offset, length As Integer
            If ReadTlv(offset, length) <> SnmpConstants.SMI_STRING Then Throw New FormatException("OCTET STRING expected")
            Dim result(length - 1) As Byte
            Array.Copy(_data, offset, result, 0, length)
            Return result
        End Function

        Friend Function ReadOid() As Oid
            Dim offset, length As Integer
            If ReadTlv(offset, length) <> SnmpConstants.SMI_OBJECTID Then Throw New FormatException("OBJECT IDENTIFIER expected")
            Return New Oid(DecodeOid(_data, offset, length))
        End Function

        ''' <summary>Any value of a variable binding.</summary>
        Friend Function ReadValue() As AsnType
            Dim offset, length As Integer
            Dim tag As Byte = ReadTlv(offset, length)
            Return New AsnType(tag, ValueText(tag, _data, offset, length))
        End Function

    End Class

    Private Function DecodeSigned(data As Byte(), offset As Integer, length As Integer) As Long
        If length < 1 OrElse length > 8 Then Throw New FormatException("bad INTEGER")
        Dim v As Long = If((data(offset) And &H80) <> 0, -1L, 0L)
        For i As Integer = 0 To length - 1
            v = (v << 8) Or data(offset + i)
        Next
        Return v
    End Function

    Private Function DecodeUnsigned(data As Byte(), offset As Integer, length As Integer) As ULong
        If length < 1 Then Throw New FormatException("bad unsigned")
        Dim i As Integer = 0
        While i < length - 1 AndAlso data(offset + i) = 0
            i += 1
        End While
        If length - i > 8 Then Throw New FormatException("unsigned too long")
        Dim v As ULong = 0
        For j As Integer = i To length - 1
            v = (v << 8) Or data(offset + j)
        Next
        Return v
    End Function

    Private Function DecodeOid(data As Byte(), offset As Integer, length As Integer) As UInteger()
        If length < 1 Then Throw New FormatException("empty OID")
        Dim subIds As New List(Of ULong)()
        Dim v As ULong = 0
        For i As Integer = 0 To length - 1
            Dim b As Byte = data(offset + i)
            If v > (ULong.MaxValue >> 7) Then Throw New FormatException("OID number too large")
            v = (v << 7) Or CULng(b And &H7F)
            If (b And &H80) = 0 Then
                subIds.Add(v)
                v = 0
            ElseIf i = length - 1 Then
                Throw New FormatException("truncated OID")
            End If
        Next
        Dim parts As New List(Of UInteger)()
        Dim first As ULong = subIds(0)
        If first < 40UL Then
            parts.Add(0UI) : parts.Add(CUInt(first))
        ElseIf first < 80UL Then
            parts.Add(1UI) : parts.Add(CUInt(first - 40UL))
        Else
            If first - 80UL > UInteger.MaxValue Then Throw New FormatException("OID number too large")
            parts.Add(2UI) : parts.Add(CUInt(first - 80UL))
        End If
        For i As Integer = 1 To subIds.Count - 1
            If subIds(i) > UInteger.MaxValue Then Throw New FormatException("OID number too large")
            parts.Add(CUInt(subIds(i)))
        Next
        Return parts.ToArray()
    End Function

    Private Function ValueText(tag As Byte, data As Byte(), offset As Integer, length As Integer) As String
        Select Case tag
            Case SnmpConstants.SMI_INTEGER
                Return DecodeSigned(data, offset, length).ToString(CultureInfo.InvariantCulture)
            Case SnmpConstants.SMI_COUNTER32, SnmpConstants.SMI_GAUGE32, SnmpConstants.SMI_TIMETICKS, SnmpConstants.SMI_COUNTER64
                Return DecodeUnsigned(data, offset, length).ToString(CultureInfo.InvariantCulture)
            Case SnmpConstants.SMI_STRING
                Return OctetText(data, offset, length)
            Case SnmpConstants.SMI_OBJECTID
                Return New Oid(DecodeOid(data, offset, length)).ToString()
            Case SnmpConstants.SMI_IPADDRESS
                If length <> 4 Then Return HexText(data, offset, length)
                Return String.Format(CultureInfo.InvariantCulture, "{0}.{1}.{2}.{3}", data(offset), data(offset + 1), data(offset + 2), data(offset + 3))
            Case SnmpConstants.SMI_NULL, SnmpConstants.SMI_NOSUCHOBJECT, SnmpConstants.SMI_NOSUCHINSTANCE, SnmpConstants.SMI_ENDOFMIBVIEW
                Return SnmpConstants.GetTypeName(tag)
            Case Else
                Return HexText(data, offset, length)
        End Select
    End Function

    ''' <summary>Printable octets as text (UTF-8 when valid, else Latin-1, trailing NULs
    ''' dropped); other octets as hex pairs "00 1B A9".</summary>
    Private Function OctetText(data As Byte(), offset As Integer, length As Integer) As String
        Dim n As Integer = length
        While n > 0 AndAlso data(offset + n - 1) = 0
            n -= 1
        End While
        For i As Integer = 0 To n - 1
            Dim b As Byte = data(offset + i)
            If (b < &H20 AndAlso b <> 9 AndAlso b <> 10 AndAlso b <> 13) OrElse b = &H7F Then
                Return HexText(data, offset, length)
            End If
        Next
        Try
            Return New UTF8Encoding(False, True).GetString(data, offset, n)
        Catch ex As DecoderFallbackException
            Return Encoding.GetEncoding(28591).GetString(data, offset, n)
        End Try
    End Function

    Private Function HexText(data As Byte(), offset As Integer, length As Integer) As String
        Dim sb As New StringBuilder(length * 3)
        For i As Integer = 0 To length - 1
            If i > 0 Then sb.Append(" "c)
            sb.Append(data(offset + i).ToString("X2", CultureInfo.InvariantCulture))
        Next
        Return sb.ToString()
    End Function

End Module
