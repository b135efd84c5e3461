' Stand-in for the SnmpSharpNet library (SnmpSharpNet.SnmpVersion): only what GENEVA calls.
' The values are the version numbers carried in an SNMP message.

''' <summary>SNMP protocol version of a request.</summary>
Public Enum SnmpVersion
    ''' <summary>SNMP v1.</summary>
    Ver1 = 0
    ''' <summary>SNMP v2c (community based).</summary>
    Ver2 = 1
    ''' <summary>SNMP v3. A community cannot serve it: SimpleSnmp gives Nothing for it.</summary>
    Ver3 = 3
End Enum
