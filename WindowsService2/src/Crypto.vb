Imports System
Imports Microsoft.Win32
Imports System.IO
Imports System.Security
Imports System.Security.AccessControl
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Net.Mail
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports System.ServiceProcess
Imports System.IO.File
Imports System.Collections.Generic
''' <summary>
''' Encrypts and decrypts connection parameters (host, port, login, password and type) with
''' TripleDES in ECB mode, keyed by the MD5 hash of a client code, and keeps each field as Base64
''' text in an XML list of ParamConnexion. Encrypt turns a plain list under Geneva\ID into an
''' encrypted one in place. DirectEncrypt writes the plain column 0 of the shared tables TabFTP,
''' TabSSL, TabTLS and TabSFTP as a new encrypted list, and Decrypt reads such a list back into
''' column 0 of those tables. EncryptBlocTxT instead encrypts a whole file under its own key, writes
''' the result under a name built from NomX and deletes the source. Each method sets the shared
''' provider's key itself, so two calls must not run at the same time. Every method returns "OK" or
''' "NG" and logs failures through erreur.
''' </summary>
Public Class Crypto
    ''' <summary>
    ''' The provider is created once and reused; every method overwrites its Key and Mode before
    ''' encrypting, so nothing of a previous call's key carries over.
    ''' </summary>
    Private Shared DES As New TripleDESCryptoServiceProvider
    Private Shared MD5 As New MD5CryptoServiceProvider
    ''' <summary>
    ''' Hashes the ASCII bytes of the text; a character outside ASCII becomes '?' first, so "é" and
    ''' "?" give the same key. The 16-byte MD5 result is a length TripleDES accepts as a key.
    ''' </summary>
    Public Shared Function MD5Hash(value As String) As Byte()
        Return MD5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(value))
    End Function
    Public Shared Function EncryptBlocTxT(FileXmlToEncrypt As String, NomX As String) As String

        Try
            Dim temp As String = Nothing
            ' Unlike the other methods, the key here does not come from a client code but from
            ' vtfe004.DrawForm1.BitMap05(54).
            DES.Key = MD5Hash(vtfe004.DrawForm1.BitMap05(54))
            ' ECB uses no IV, so the key alone is enough to decrypt. With the default PKCS7
            ' padding, the ciphertext is the input length rounded up to the next multiple of 8: 13
            ' bytes give 16, and 16 bytes give 24.
            DES.Mode = CipherMode.ECB
            Dim Buffer As Byte() = System.IO.File.ReadAllBytes(FileXmlToEncrypt)
            ' The whole file is encrypted in memory in one TransformFinalBlock call, and the
            ' result is kept as Base64 text.
            temp = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
            '---------------------END CRYPTAGE --------------------------
            Dim iMax As Integer
            Dim sVar As String
            Dim iCount, iVar As Integer
            sVar = NomX
            iMax = sVar.Length - 1
            iVar = 0
            ' Sums the character codes of NomX; for "AB" that is 65 + 66 = 131. An empty NomX
            ' skips the loop and then fails on Chars(0) below, giving "NG" with nothing written or
            ' deleted.
            For iCount = 0 To iMax
                iVar = iVar + Asc(sVar.Chars(iCount))
            Next iCount
            ' After the loop iCount equals the length, so Chars(iCount - 1) is the last character.
            ' "AB" gives CryptedXAB131.xml under Geneva\temp in the common application data
            ' folder, which must already exist.
            System.IO.File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\temp\CryptedX" & sVar.Chars(0) & sVar.Chars(iCount - 1) & iVar & ".xml", temp)
            ' The source is deleted only after the write has succeeded; if any earlier step
            ' throws, it stays in place.
            System.IO.File.Delete(FileXmlToEncrypt)

            Return "OK"
        Catch ex As Exception
            ' Every failure ends here and shows only as the "NG" result and this log line.
            erreur("- Erreur x11102 cryptage direct des parametres xml " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            Return "NG"
        End Try
    End Function
    Public Shared Function DirectEncrypt(FileXmlToEncrypt As String, CodeCliX As String) As String

        Dim CodeCliInitial As String = Nothing
        Try
            CodeCliInitial = CodeCliX
            ' An empty code, a single space or Nothing (which VB compares equal to "") falls back
            ' to vtfe004.DrawForm1.BitMap06(54). Other blank strings, such as two spaces, are used
            ' as the key text as they are.
            Select Case CodeCliInitial
                Case "", " "
                    CodeCliInitial = vtfe004.DrawForm1.BitMap06(54)
            End Select

            Dim idxMax As Integer
            Dim idxMin As Integer

            DES.Key = MD5Hash(CodeCliInitial)
            DES.Mode = CipherMode.ECB
            Dim SauvegardeCrypt As New List(Of ParamConnexion)
            ' Rows 0 to 4 of each shared table are host, port, login, password and type, as
            ' Encrypt fills them. Column 0 must hold the plain text of all twenty fields, since a
            ' Nothing field makes GetBytes throw and the call return "NG".
            idxMax = 4
            idxMin = 0
            Dim Buffer As Byte()
            For idxMin = idxMin To idxMax
                ' Each field gets its own encryptor and its own Base64 text, so every field can be
                ' decrypted on its own; column 1 receives the result.
                Buffer = System.Text.Encoding.UTF8.GetBytes(TabFTP(idxMin, 0))
                TabFTP(idxMin, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                Buffer = System.Text.Encoding.UTF8.GetBytes(TabSSL(idxMin, 0))
                TabSSL(idxMin, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                Buffer = System.Text.Encoding.UTF8.GetBytes(TabTLS(idxMin, 0))
                TabTLS(idxMin, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                Buffer = System.Text.Encoding.UTF8.GetBytes(TabSFTP(idxMin, 0))
                TabSFTP(idxMin, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))

            Next idxMin
            ' The output always has four entries in the order FTP, SSL, TLS, SFTP. Even the type
            ' is encrypted, which is why Decrypt decrypts Type before it chooses a table.
            SauvegardeCrypt.Add(New ParamConnexion(TabFTP(0, 1), TabFTP(1, 1), TabFTP(2, 1), TabFTP(3, 1), TabFTP(4, 1)))
            SauvegardeCrypt.Add(New ParamConnexion(TabSSL(0, 1), TabSSL(1, 1), TabSSL(2, 1), TabSSL(3, 1), TabSSL(4, 1)))
            SauvegardeCrypt.Add(New ParamConnexion(TabTLS(0, 1), TabTLS(1, 1), TabTLS(2, 1), TabTLS(3, 1), TabTLS(4, 1)))
            SauvegardeCrypt.Add(New ParamConnexion(TabSFTP(0, 1), TabSFTP(1, 1), TabSFTP(2, 1), TabSFTP(3, 1), TabSFTP(4, 1)))

            '---------------------END CRYPTAGE --------------------------
            Dim xmlWrite As System.IO.FileStream = System.IO.File.Create(FileXmlToEncrypt)
            ' File.Create replaces any existing file at FileXmlToEncrypt; the path is used as
            ' given, while Encrypt puts its file name under Geneva\ID.
            Dim xmlConnexion As New Xml.Serialization.XmlSerializer(GetType(List(Of ParamConnexion)))
            xmlConnexion.Serialize(xmlWrite, SauvegardeCrypt)

            xmlWrite.Close()
            Return "OK"
        Catch ex As Exception
            erreur("- Erreur x1102 cryptage direct des parametres xml " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            Return "NG"
        End Try
    End Function
    Public Shared Function Encrypt(FileXmlToEncrypt As String, CodeCliX As String) As String

        Dim CodeCliInitial As String = Nothing
        Try
            CodeCliInitial = CodeCliX
            Select Case CodeCliInitial
                Case "", " "
                    CodeCliInitial = vtfe004.DrawForm1.BitMap06(54)
            End Select

            Dim idxMax As Integer
            Dim idxMin As Integer
            Dim Buffer As Byte()
            Dim CrypteMemo As New List(Of ParamConnexion)
            Dim xmlConnexion As New Xml.Serialization.XmlSerializer(GetType(List(Of ParamConnexion)))
            ' The file name is taken under Geneva\ID in the common application data folder, and
            ' the file is read as plain-text ParamConnexion entries.
            Using xmlSerializeRead As New StreamReader(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\ID\" & FileXmlToEncrypt, Encoding.UTF8)
                CrypteMemo = CType(xmlConnexion.Deserialize(xmlSerializeRead), List(Of ParamConnexion))
            End Using

            DES.Key = MD5Hash(CodeCliInitial)
            DES.Mode = CipherMode.ECB
            Dim SauvegardeCrypt As New List(Of ParamConnexion)
            For Each p As ParamConnexion In CrypteMemo
                ' Type is matched exactly and is case-sensitive; an entry of any other type is
                ' left out of the rewritten file. Each match also leaves the entry's plain and
                ' encrypted fields in the shared table, so with two entries of one type the table
                ' ends with the last one.
                Select Case p.Type
                    Case "FTP"
                        TabFTP(0, 0) = p.Host
                        TabFTP(1, 0) = p.Port
                        TabFTP(2, 0) = p.Login
                        TabFTP(3, 0) = p.Password
                        TabFTP(4, 0) = p.Type
                        idxMax = 4 : idxMin = 0
                        For idxMin = idxMin To idxMax
                            Buffer = System.Text.Encoding.UTF8.GetBytes(TabFTP(idxMin, 0))
                            TabFTP(idxMin, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                        Next idxMin
                        SauvegardeCrypt.Add(New ParamConnexion(TabFTP(0, 1), TabFTP(1, 1), TabFTP(2, 1), TabFTP(3, 1), TabFTP(4, 1)))
                    Case "SSL"
                        TabSSL(0, 0) = p.Host
                        TabSSL(1, 0) = p.Port
                        TabSSL(2, 0) = p.Login
                        TabSSL(3, 0) = p.Password
                        TabSSL(4, 0) = p.Type
                        idxMax = 4 : idxMin = 0
                        For idxMin = idxMin To idxMax
                            Buffer = System.Text.Encoding.UTF8.GetBytes(TabSSL(idxMin, 0))
                            TabSSL(idxMin, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                        Next idxMin
                        SauvegardeCrypt.Add(New ParamConnexion(TabSSL(0, 1), TabSSL(1, 1), TabSSL(2, 1), TabSSL(3, 1), TabSSL(4, 1)))
                    Case "TLS"
                        TabTLS(0, 0) = p.Host
                        TabTLS(1, 0) = p.Port
                        TabTLS(2, 0) = p.Login
                        TabTLS(3, 0) = p.Password
                        TabTLS(4, 0) = p.Type
                        idxMax = 4 : idxMin = 0
                        For idxMin = idxMin To idxMax
                            Buffer = System.Text.Encoding.UTF8.GetBytes(TabTLS(idxMin, 0))
                            TabTLS(idxMin, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                        Next idxMin
                        SauvegardeCrypt.Add(New ParamConnexion(TabTLS(0, 1), TabTLS(1, 1), TabTLS(2, 1), TabTLS(3, 1), TabTLS(4, 1)))
                    Case "SFTP"
                        TabSFTP(0, 0) = p.Host
                        TabSFTP(1, 0) = p.Port
                        TabSFTP(2, 0) = p.Login
                        TabSFTP(3, 0) = p.Password
                        TabSFTP(4, 0) = p.Type
                        idxMax = 4 : idxMin = 0
                        For idxMin = idxMin To idxMax
                            Buffer = System.Text.Encoding.UTF8.GetBytes(TabSFTP(idxMin, 0))
                            TabSFTP(idxMin, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                        Next idxMin
                        SauvegardeCrypt.Add(New ParamConnexion(TabSFTP(0, 1), TabSFTP(1, 1), TabSFTP(2, 1), TabSFTP(3, 1), TabSFTP(4, 1)))
                End Select
            Next

            '---------------------END CRYPTAGE --------------------------
            Dim xmlWrite As System.IO.FileStream = System.IO.File.Create(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Geneva\ID\" & FileXmlToEncrypt)
            ' The reader was closed by its Using block, which lets File.Create reopen the same
            ' file; the encrypted list replaces the plain one there.
            Dim xmlConnexionWrite As New Xml.Serialization.XmlSerializer(GetType(List(Of ParamConnexion)))
            xmlConnexionWrite.Serialize(xmlWrite, SauvegardeCrypt)

            xmlWrite.Close()
            Return "OK"
        Catch ex As Exception
            erreur("- Erreur x1100 cryptage des parametres xml " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            Return "NG"
        End Try
    End Function
    Public Shared Function Decrypt(FileXmlToDecrypt As String, CodeCliX As String) As String

        Try

            Dim CodeCliInitial As String = CodeCliX
            Select Case CodeCliInitial
                Case "", " "
                    CodeCliInitial = vtfe004.DrawForm1.BitMap06(54)
            End Select
            DES.Key = MD5Hash(CodeCliInitial)
            DES.Mode = CipherMode.ECB
            Dim SecretString As String = Nothing
            Dim Buffer As Byte()
            Dim idxMax As Integer
            Dim idxMin As Integer
            Dim SauvegardeCrypt As New List(Of ParamConnexion)
            Dim xmlConnexion As New Xml.Serialization.XmlSerializer(GetType(List(Of ParamConnexion)))
            ' FileXmlToDecrypt is a full path, not a name under Geneva\ID as in Encrypt.
            Using xmlSerializeRead As New StreamReader(FileXmlToDecrypt, Encoding.UTF8)
                SauvegardeCrypt = CType(xmlConnexion.Deserialize(xmlSerializeRead), List(Of ParamConnexion))
            End Using

            Dim i As Integer
            For Each p As ParamConnexion In SauvegardeCrypt
                ' The encrypted type picks the table. A wrong key most often fails the padding
                ' check and throws, giving "NG"; if it does not, the text matches no case and the
                ' entry is skipped.
                Buffer = Convert.FromBase64String(p.Type)
                SecretString = System.Text.Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                Select Case SecretString
                    Case "FTP"
                        ' Column 1 takes the stored ciphertext and column 0 its plain text, the
                        ' reverse of DirectEncrypt, so a later DirectEncrypt can write the same
                        ' values back.
                        TabFTP(0, 1) = p.Host
                        TabFTP(1, 1) = p.Port
                        TabFTP(2, 1) = p.Login
                        TabFTP(3, 1) = p.Password
                        TabFTP(4, 1) = p.Type
                        idxMax = 4 : idxMin = 0
                        For i = idxMin To idxMax
                            Buffer = Convert.FromBase64String(TabFTP(i, 1))
                            TabFTP(i, 0) = System.Text.Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                        Next
                    Case "SSL"
                        TabSSL(0, 1) = p.Host
                        TabSSL(1, 1) = p.Port
                        TabSSL(2, 1) = p.Login
                        TabSSL(3, 1) = p.Password
                        TabSSL(4, 1) = p.Type
                        idxMax = 4 : idxMin = 0
                        For i = idxMin To idxMax
                            Buffer = Convert.FromBase64String(TabSSL(i, 1))
                            TabSSL(i, 0) = System.Text.Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                        Next
                    Case "TLS"
                        TabTLS(0, 1) = p.Host
                        TabTLS(1, 1) = p.Port
                        TabTLS(2, 1) = p.Login
                        TabTLS(3, 1) = p.Password
                        TabTLS(4, 1) = p.Type
                        idxMax = 4 : idxMin = 0
                        For i = idxMin To idxMax
                            Buffer = Convert.FromBase64String(TabTLS(i, 1))
                            TabTLS(i, 0) = System.Text.Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                        Next
                    Case "SFTP"
                        TabSFTP(0, 1) = p.Host
                        TabSFTP(1, 1) = p.Port
                        TabSFTP(2, 1) = p.Login
                        TabSFTP(3, 1) = p.Password
                        TabSFTP(4, 1) = p.Type
                        idxMax = 4 : idxMin = 0
                        For i = idxMin To idxMax
                            Buffer = Convert.FromBase64String(TabSFTP(i, 1))
                            TabSFTP(i, 0) = System.Text.Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(Buffer, 0, Buffer.Length))
                        Next
                End Select
            Next

            ' The decrypted values are left only in the shared tables; the file itself is not
            ' changed.
            Return "OK"

        Catch ex As Exception
            ' Tables filled before the failure keep their new values.
            erreur("- Erreur x1101 decryptage des parametres xml " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            Return "NG"
        End Try
    End Function

End Class
