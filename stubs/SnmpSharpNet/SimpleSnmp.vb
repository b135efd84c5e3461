' Stand-in for the SnmpSharpNet library (SnmpSharpNet.SimpleSnmp): only what GENEVA calls.
' Requests are real SNMP v1/v2c messages (BER, random request id) sent over UDP to port 161 of
' the host; every value returned comes from the agent's answer.
'
' SAFETY: this stand-in only ever sends to loopback addresses 127.0.0.x. For any other address
' Get and GetNext send nothing and return Nothing, as for a device that does not answer.

Imports System.Threading

''' <summary>Get and GetNext requests to one agent with one community.</summary>
Public Class SimpleSnmp

    ''' <summary>UDP port of the agent.</summary>
    Private Const AgentPort As Integer = 161
    ''' <summary>Milliseconds to wait for an answer to each send.</summary>
    Private Const TimeoutMs As Integer = 2000
    ''' <summary>Sends after the first when no answer came in time.</summary>
    Private Const Retries As Integer = 1

    Private Shared _lastRequestId As Integer = New Random().Next(1, &H3FFFFFFF)

    Private ReadOnly _address As IPAddress
    Private ReadOnly _community As String

    ''' <summary>An agent at <paramref name="host"/> (IPv4 address or host name) read with
    ''' <paramref name="community"/>. Nothing is sent until Get or GetNext.</summary>
    Public Sub New(host As String, community As String)
        _address = Resolve(host)
        _community = community
    End Sub

    ''' <summary>True when the host resolved to an IPv4 address and the community is not
    ''' empty.</summary>
    Public ReadOnly Property Valid As Boolean
        Get
            Return _address IsNot Nothing AndAlso Not String.IsNullOrEmpty(_community)
        End Get
    End Property

    ''' <summary>GetRequest for <paramref name="oids"/>: the answer's variable bindings in their
    ''' order, or Nothing when the agent does not answer in time, answers with an error status,
    ''' or the request cannot be made (Ver3, no valid OID, invalid host or community).</summary>
    Public Function [Get](version As SnmpVersion, oids As String()) As Dictionary(Of Oid, AsnType)
        Return Request(SnmpConstants.PDU_GET, version, oids)
    End Function

    ''' <summary>GetNextRequest for <paramref name="oids"/>: the next variable bindings in the
    ''' answer's order, or Nothing as for Get. With v2c, endOfMibView comes back as a value.</summary>
    Public Function GetNext(version As SnmpVersion, oids As String()) As Dictionary(Of Oid, AsnType)
        Return Request(SnmpConstants.PDU_GETNEXT, version, oids)
    End Function

    Private Function Request(pduType As Byte, version As SnmpVersion, oids As String()) As Dictionary(Of Oid, AsnType)
        If Not Valid OrElse oids Is Nothing Then Return Nothing
        If version <> SnmpVersion.Ver1 AndAlso version <> SnmpVersion.Ver2 Then Return Nothing
        If Not IsAllowed(_address) Then Return Nothing

        ' Empty slots of the array are skipped; any other text that is not an OID means no request.
        Dim names As New List(Of UInteger())()
        For Each text As String In oids
            If String.IsNullOrEmpty(text) Then Continue For
            Dim parts As UInteger() = Oid.Parse(text)
            If parts Is Nothing Then Return Nothing
            names.Add(parts)
        Next
        If names.Count = 0 Then Return Nothing

        Dim requestId As Integer = NextRequestId()
        Dim community As Byte() = Encoding.UTF8.GetBytes(_community)
        Dim message As Byte() = EncodeMessage(CInt(version), community, pduType, requestId, names)

        Try
            Using socket As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
                socket.Connect(New IPEndPoint(_address, AgentPort))
                Dim buffer(65535) As Byte
                For attempt As Integer = 0 To Retries
                    socket.Send(message)
                    Dim deadline As DateTime = DateTime.UtcNow.AddMilliseconds(TimeoutMs)
                    Do
                        Dim remaining As Double = (deadline - DateTime.UtcNow).TotalMilliseconds
                        If remaining <= 0 Then Exit Do
                        If Not socket.Poll(CInt(remaining * 1000), SelectMode.SelectRead) Then Exit Do
                        Dim received As Integer = socket.Receive(buffer)
                        Dim answered As Boolean
                        Dim result As Dictionary(Of Oid, AsnType) = DecodeResponse(buffer, received, CInt(version), community, requestId, answered)
                        ' An answer to another request, or a malformed packet, is ignored.
                        If answered Then Return result
                    Loop
                Next
            End Using
        Catch ex As SocketException
            ' Nothing listening there (ICMP port unreachable) or no route: no answer.
        End Try
        Return Nothing
    End Function

    Private Shared Function EncodeMessage(version As Integer, community As Byte(), pduType As Byte, requestId As Integer, names As List(Of UInteger())) As Byte()
        Dim bindings As New List(Of Byte())()
        For Each parts As UInteger() In names
            bindings.Add(Ber.Tlv(SnmpConstants.SMI_SEQUENCE, Ber.Concat(Ber.EncodeOid(parts), Ber.Tlv(SnmpConstants.SMI_NULL, New Byte() {}))))
        Next
        Dim pdu As Byte() = Ber.Tlv(pduType, Ber.Concat(
            Ber.EncodeInteger(requestId),
            Ber.EncodeInteger(0),
            Ber.EncodeInteger(0),
            Ber.Tlv(SnmpConstants.SMI_SEQUENCE, Ber.Concat(bindings.ToArray()))))
        Return Ber.Tlv(SnmpConstants.SMI_SEQUENCE, Ber.Concat(
            Ber.EncodeInteger(version),
            Ber.Tlv(SnmpConstants.SMI_STRING, community),
            pdu))
    End Function

    ''' <summary>Decodes a Response. <paramref name="answered"/> is False when the packet is not the
    ''' answer to this request (other version, community or request id, or malformed). For an
    ''' answer, the result is Nothing when its error status is not 0.</summary>
    Private Shared Function DecodeResponse(data As Byte(), length As Integer, version As Integer, community As Byte(), requestId As Integer, ByRef answered As Boolean) As Dictionary(Of Oid, AsnType)
        answered = False
        Try
            Dim message As Ber.Reader = New Ber.Reader(data, 0, length).ReadConstructed(SnmpConstants.SMI_SEQUENCE)
            If message.ReadInteger() <> version Then Return Nothing
            Dim answerCommunity As Byte() = message.ReadOctets()
            If answerCommunity.Length <> community.Length Then Return Nothing
            For i As Integer = 0 To community.Length - 1
                If answerCommunity(i) <> community(i) Then Return Nothing
            Next
            Dim pdu As Ber.Reader = message.ReadConstructed(SnmpConstants.PDU_RESPONSE)
            If pdu.ReadInteger() <> requestId Then Return Nothing
            Dim errorStatus As Long = pdu.ReadInteger()
            pdu.ReadInteger() ' error index
            Dim bindings As Ber.Reader = pdu.ReadConstructed(SnmpConstants.SMI_SEQUENCE)
            Dim result As New Dictionary(Of Oid, AsnType)()
            While Not bindings.AtEnd
                Dim binding As Ber.Reader = bindings.ReadConstructed(SnmpConstants.SMI_SEQUENCE)
                Dim name As Oid = binding.ReadOid()
                Dim value As AsnType = binding.ReadValue()
                ' The same OID asked twice keeps its first value and place.
                If Not result.ContainsKey(name) Then result.Add(name, value)
            End While
            answered = True
            If errorStatus <> 0 Then Return Nothing
            Return result
        Catch ex As FormatException
            answered = False
            Return Nothing
        End Try
    End Function

    Private Shared Function NextRequestId() As Integer
        Dim id As Integer = Interlocked.Increment(_lastRequestId) And &H7FFFFFFF
        If id = 0 Then id = Interlocked.Increment(_lastRequestId) And &H7FFFFFFF
        Return id
    End Function

    Private Shared Function Resolve(host As String) As IPAddress
        If String.IsNullOrWhiteSpace(host) Then Return Nothing
        Dim address As IPAddress = Nothing
        If IPAddress.TryParse(host.Trim(), address) Then
            Return If(address.AddressFamily = AddressFamily.InterNetwork, address, Nothing)
        End If
        Try
            For Each candidate As IPAddress In Dns.GetHostAddresses(host.Trim())
                If candidate.AddressFamily = AddressFamily.InterNetwork Then Return candidate
            Next
        Catch ex As SocketException
        Catch ex As ArgumentException
        End Try
        Return Nothing
    End Function

    ''' <summary>Only 127.0.0.x is ever sent to.</summary>
    Private Shared Function IsAllowed(address As IPAddress) As Boolean
        Dim b As Byte() = address.GetAddressBytes()
        Return b.Length = 4 AndAlso b(0) = 127 AndAlso b(1) = 0 AndAlso b(2) = 0
    End Function

End Class
