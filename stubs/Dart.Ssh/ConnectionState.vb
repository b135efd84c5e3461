' Stand-in for the commercial Dart SSH library (Dart.Ssh): it hands the work to SSH.NET
' (Renci.SshNet). Only the members that GENEVA calls are here.

''' <summary>
''' State of an <see cref="Sftp"/> session. GENEVA tests "connected and authenticated" under four
''' names and as the number 3, so Connected, Ready, Open and Running are one value, 3, reached only
''' once Authenticate has succeeded; the states before it have other values.
''' </summary>
Public Enum ConnectionState
    ''' <summary>No session.</summary>
    Closed = 0
    ''' <summary>Connect was called; the session is opened by Authenticate.</summary>
    Connecting = 1
    ''' <summary>Connected and authenticated.</summary>
    Connected = 3
    ''' <summary>Same as Connected.</summary>
    Ready = 3
    ''' <summary>Same as Connected.</summary>
    Open = 3
    ''' <summary>Same as Connected.</summary>
    Running = 3
End Enum
