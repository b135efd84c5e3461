' Stand-in for the commercial Dart SSH library (Dart.Ssh): it hands the work to SSH.NET
' (Renci.SshNet). Only the members that GENEVA calls are here.

''' <summary>What <see cref="Sftp.Put"/> does with a remote file that already exists.</summary>
Public Enum CopyMode
    ''' <summary>Replace it.</summary>
    Overwrite = 0
End Enum
