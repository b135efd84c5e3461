' Stand-in for the SnmpSharpNet library (SnmpSharpNet.SnmpConstants): only what GENEVA calls,
' plus the BER type bytes the stand-in uses itself (Friend).

Public NotInheritable Class SnmpConstants

    Private Sub New()
    End Sub

    Friend Const SMI_INTEGER As Byte = &H2
    Friend Const SMI_STRING As Byte = &H4
    Friend Const SMI_NULL As Byte = &H5
    Friend Const SMI_OBJECTID As Byte = &H6
    Friend Const SMI_SEQUENCE As Byte = &H30
    Friend Const SMI_IPADDRESS As Byte = &H40
    Friend Const SMI_COUNTER32 As Byte = &H41
    Friend Const SMI_GAUGE32 As Byte = &H42
    Friend Const SMI_TIMETICKS As Byte = &H43
    Friend Const SMI_OPAQUE As Byte = &H44
    Friend Const SMI_COUNTER64 As Byte = &H46
    Friend Const SMI_NOSUCHOBJECT As Byte = &H80
    Friend Const SMI_NOSUCHINSTANCE As Byte = &H81
    Friend Const SMI_ENDOFMIBVIEW As Byte = &H82
    Friend Const PDU_GET As Byte = &HA0
    Friend Const PDU_GETNEXT As Byte = &HA1
    Friend Const PDU_RESPONSE As Byte = &HA2

    ''' <summary>Name of a value type, e.g. "OctetString" or "Counter32"; "Unknown" for a type
    ''' byte this stand-in does not know.</summary>
    Public Shared Function GetTypeName(type As Byte) As String
        Select Case type
            Case SMI_INTEGER : Return "Integer32"
            Case SMI_STRING : Return "OctetString"
            Case SMI_NULL : Return "Null"
            Case SMI_OBJECTID : Return "ObjectId"
            Case SMI_IPADDRESS : Return "IPAddress"
            Case SMI_COUNTER32 : Return "Counter32"
            Case SMI_GAUGE32 : Return "Gauge32"
            Case SMI_TIMETICKS : Return "TimeTicks"
            Case SMI_OPAQUE : Return "Opaque"
            Case SMI_COUNTER64 : Return "Counter64"
            Case SMI_NOSUCHOBJECT : Return "NoSuchObject"
            Case SMI_NOSUCHINSTANCE : Return "NoSuchInstance"
            Case SMI_ENDOFMIBVIEW : Return "EndOfMibView"
            Case Else : Return "Unknown"
        End Select
    End Function

End Class
