' Stand-in for the SnmpSharpNet library (SnmpSharpNet.AsnType): only what GENEVA calls.
' One class holds any value decoded from an answer: its BER type byte and its text.

''' <summary>A value from an SNMP answer.</summary>
Public Class AsnType

    Private ReadOnly _type As Byte
    Private ReadOnly _text As String

    Friend Sub New(type As Byte, text As String)
        _type = type
        _text = text
    End Sub

    ''' <summary>The BER type byte (see SnmpConstants.GetTypeName).</summary>
    Public ReadOnly Property Type As Byte
        Get
            Return _type
        End Get
    End Property

    ''' <summary>Text of an octet string (hex bytes "00 1B A9" when not printable), the number for
    ''' integers, counters, gauges and timeticks, the dotted form of an OID or IP address, and
    ''' the type name for noSuchObject, noSuchInstance, endOfMibView and Null.</summary>
    Public Overrides Function ToString() As String
        Return _text
    End Function

End Class
