Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml.Serialization
Imports vtfe005


''' <summary>
''' Shared helpers that encrypt and decrypt connection parameters with one TripleDES instance and
''' one MD5 instance. Every method sets DES.Key and DES.Mode itself right before transforming. The
''' proxy routines in ModuleClient also set DES.Key and DES.Mode. So a call only sees its own key if
''' nothing else changes the shared instance between its key assignment and its transforms.
''' </summary>
Public Class Crypto

    ''' <summary>
    ''' Holds the key set by the last caller, whether in this class or in ChargParamProxy or
    ''' EnregistrerProxy. The padding mode is left at the provider default, PKCS7, so every
    ''' ciphertext is a multiple of 8 bytes.
    ''' </summary>
    Public Shared DES As New TripleDESCryptoServiceProvider
    Public Shared MD5 As New MD5CryptoServiceProvider

    ''' <summary>
    ''' Returns the 16-byte MD5 digest of the ASCII bytes of value, and the callers use it directly
    ''' as a two-key TripleDES key. The ASCII encoder turns each non-ASCII character into '?', so
    ''' strings that differ only in such characters produce the same key.
    ''' </summary>
    Public Shared Function MD5Hash(value As String) As Byte()
        Return MD5.ComputeHash(ASCIIEncoding.ASCII.GetBytes(value))
    End Function

    ''' <summary>
    ''' Encrypts a whole file into Base64 text in the temp folder, deletes the source, and returns
    ''' "OK" or "NG". The key comes from DrawForm1.BitMap05(54), not from a client code, so output
    ''' written here can only be read back with that same key.
    ''' </summary>
    Public Shared Function EncryptBlocTxT(ByVal FileXmlToEncrypt As String, ByVal NomX As String) As String
        Dim resultat As String
        Try

            Dim i As Integer

            Dim sEncryptFile As String = Nothing
            Dim byteIn As Byte() = Nothing

            DES.Key = MD5Hash(DrawForm1.BitMap05(54))
            ' ECB with PKCS7 padding encrypts each 8-byte block on its own. For example, a 20-byte
            ' file pads to 24 bytes, which Base64 encodes as 32 characters.
            DES.Mode = CipherMode.ECB


            Dim MyString As String
            byteIn = System.IO.File.ReadAllBytes(FileXmlToEncrypt)
            ' The whole file goes through a single TransformFinalBlock call, so the plain and
            ' encrypted copies are both in memory at once.
            sEncryptFile = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(byteIn, 0, byteIn.Length))
            MyString = NomX
            Dim s_base As Integer = Nothing
            ' s_base adds up the character codes of NomX. For NomX = "AB": 65 + 66 = 131. The For
            ' loop leaves i equal to the length (2), so MyString(i - 1) is the last character and
            ' the file becomes "CryptedXAB131.xml". An empty NomX skips the loop, and then
            ' MyString(0) throws, so the method returns "NG".
            For i = 0 To MyString.Length - 1
                s_base = s_base + Asc(MyString(i))
            Next
            System.IO.File.WriteAllText(CheminAppData & "\ZalbeTra\Geneva\temp\CryptedX" & MyString(0) & MyString(i - 1) & s_base & ".xml", sEncryptFile)
            ' The source is deleted only after the encrypted file has been written, so a failed
            ' write leaves the original in place.
            File.Delete(FileXmlToEncrypt)

            resultat = "OK"
        Catch ex As Exception
            ' Unlike Encrypt and Decrypt, this message does not include ex.Message, so the log
            ' shows only that the step failed.
            erreur("- Erreur x102 cryptage en bloc des parametres xml " & System.DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            resultat = "NG"
        End Try
        Return resultat

    End Function


    ''' <summary>
    ''' Encrypts the clear values already held in column 0 of the four shared tables and serializes
    ''' them to FileXmlToEncrypt. The entries are written in the order FTP, SSL, TLS, SFTP. Column 0
    ''' of every row must be filled first: UTF8.GetBytes on Nothing throws, and the method then
    ''' returns "NG" without writing the file.
    ''' </summary>
    Public Shared Function DirectEncrypt(ByVal FileXmlToEncrypt As String, ByVal CodeCliX As String) As String
        Dim resultat As String
        Try


            Dim CodeCli As String
            CodeCli = CodeCliX
            Select Case CodeCli
                ' An empty, single-space or null client code falls back to DrawForm1.BitMap06(54).
                ' Encrypt and Decrypt apply the same fallback, so files written with no client
                ' code read back with no client code.
                Case "", " ", vbNullString
                    CodeCli = DrawForm1.BitMap06(54)
            End Select
            Dim cpt As Integer = 0
            Dim byteIn As Byte() = Nothing
            ' The key is the MD5 of CodeCli. Decrypt must later be given the same CodeCli, or the
            ' fallback, to recover the values.
            DES.Key = MD5Hash(CodeCli)
            DES.Mode = CipherMode.ECB
            Dim myParaX As New List(Of ParamConnexion)

            '--------cryptage
            For cpt = 0 To 4

                byteIn = UTF8Encoding.UTF8.GetBytes(TabFTP(cpt, 0))
                ' Column 1 receives the Base64 ciphertext while column 0 keeps the clear text, so
                ' after the loop each table holds both forms of all five rows.
                TabFTP(cpt, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(byteIn, 0, byteIn.Length))

                byteIn = UTF8Encoding.UTF8.GetBytes(TabSSL(cpt, 0))
                TabSSL(cpt, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(byteIn, 0, byteIn.Length))

                byteIn = UTF8Encoding.UTF8.GetBytes(TabTLS(cpt, 0))
                TabTLS(cpt, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(byteIn, 0, byteIn.Length))

                byteIn = UTF8Encoding.UTF8.GetBytes(TabSFTP(cpt, 0))
                TabSFTP(cpt, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(byteIn, 0, byteIn.Length))
            Next

            'ecriture
            myParaX.Add(New ParamConnexion(TabFTP(0, 1), TabFTP(1, 1), TabFTP(2, 1), TabFTP(3, 1), TabFTP(4, 1)))
            myParaX.Add(New ParamConnexion(TabSSL(0, 1), TabSSL(1, 1), TabSSL(2, 1), TabSSL(3, 1), TabSSL(4, 1)))
            myParaX.Add(New ParamConnexion(TabTLS(0, 1), TabTLS(1, 1), TabTLS(2, 1), TabTLS(3, 1), TabTLS(4, 1)))
            myParaX.Add(New ParamConnexion(TabSFTP(0, 1), TabSFTP(1, 1), TabSFTP(2, 1), TabSFTP(3, 1), TabSFTP(4, 1)))

            Dim file As System.IO.FileStream
            ' File.Create truncates any existing file at this path. Row 4 holds the Type and is
            ' encrypted like the other rows, which is why Decrypt has to decrypt Type before it
            ' can choose a table.
            file = System.IO.File.Create(FileXmlToEncrypt)
            Dim writer As XmlSerializer
            writer = New XmlSerializer(GetType(List(Of ParamConnexion)))
            writer.Serialize(file, myParaX)
            file.Close()
            resultat = "OK"

        Catch ex As Exception
            erreur("- Erreur x102 cryptage direct des parametres xml " & System.DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            resultat = "NG"
        End Try
        Return resultat

    End Function


    ''' <summary>
    ''' Reads a clear-text connection list from the ID folder, encrypts every entry whose Type is
    ''' FTP, SSL, TLS or SFTP, and overwrites the same file with the encrypted list.
    ''' FileXmlToEncrypt is a file name relative to CheminAppData\ZalbeTra\Geneva\ID\, unlike
    ''' DirectEncrypt, which takes a full path.
    ''' </summary>
    Public Shared Function Encrypt(ByVal FileXmlToEncrypt As String, ByVal CodeCliX As String) As String
        Dim resultat As String
        Try
            Dim CodeCli As String
            CodeCli = CodeCliX
            Select Case CodeCli
                Case "", " ", vbNullString
                    CodeCli = DrawForm1.BitMap06(54)
            End Select
            Dim cpt As Integer = 0
            Dim byteIn As Byte() = Nothing
            Dim myPara As New List(Of ParamConnexion)

            Dim reader As XmlSerializer

            reader = New XmlSerializer(GetType(List(Of ParamConnexion)))

            ' The reader is disposed at End Using, which releases the file before File.Create
            ' reopens the same path for writing.
            Using file As New System.IO.StreamReader(CheminAppData & "\ZalbeTra\Geneva\ID\" & FileXmlToEncrypt, System.Text.Encoding.UTF8)
                myPara = CType(reader.Deserialize(file), List(Of ParamConnexion))
            End Using

            DES.Key = MD5Hash(CodeCli)
            DES.Mode = CipherMode.ECB
            Dim myParaX As New List(Of ParamConnexion)

            '--------cryptage
            For Each value In myPara

                ' Type is matched exactly and case-sensitively. Entries with any other Type are
                ' not copied into myParaX, so they are gone from the rewritten file. If a Type
                ' appears twice, both entries are written, and the shared table keeps the values
                ' of the last one.
                Select Case value.Type
                    Case "FTP"
                        TabFTP(0, 0) = value.Host
                        TabFTP(1, 0) = value.Port
                        TabFTP(2, 0) = value.Login
                        TabFTP(3, 0) = value.Password
                        ' The clear Type is stored in row 4 and encrypted with the other rows, so
                        ' the rewritten record carries an encrypted Type.
                        TabFTP(4, 0) = value.Type

                        For cpt = 0 To 4
                            byteIn = UTF8Encoding.UTF8.GetBytes(TabFTP(cpt, 0))
                            TabFTP(cpt, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(byteIn, 0, byteIn.Length))
                        Next
                        myParaX.Add(New ParamConnexion(TabFTP(0, 1), TabFTP(1, 1), TabFTP(2, 1), TabFTP(3, 1), TabFTP(4, 1)))
                    Case "SSL"
                        TabSSL(0, 0) = value.Host
                        TabSSL(1, 0) = value.Port
                        TabSSL(2, 0) = value.Login
                        TabSSL(3, 0) = value.Password
                        TabSSL(4, 0) = value.Type

                        For cpt = 0 To 4
                            byteIn = UTF8Encoding.UTF8.GetBytes(TabSSL(cpt, 0))
                            TabSSL(cpt, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(byteIn, 0, byteIn.Length))
                        Next
                        myParaX.Add(New ParamConnexion(TabSSL(0, 1), TabSSL(1, 1), TabSSL(2, 1), TabSSL(3, 1), TabSSL(4, 1)))
                    Case "TLS"
                        TabTLS(0, 0) = value.Host
                        TabTLS(1, 0) = value.Port
                        TabTLS(2, 0) = value.Login
                        TabTLS(3, 0) = value.Password
                        TabTLS(4, 0) = value.Type

                        For cpt = 0 To 4
                            byteIn = UTF8Encoding.UTF8.GetBytes(TabTLS(cpt, 0))
                            TabTLS(cpt, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(byteIn, 0, byteIn.Length))
                        Next
                        myParaX.Add(New ParamConnexion(TabTLS(0, 1), TabTLS(1, 1), TabTLS(2, 1), TabTLS(3, 1), TabTLS(4, 1)))
                    Case "SFTP"
                        TabSFTP(0, 0) = value.Host
                        TabSFTP(1, 0) = value.Port
                        TabSFTP(2, 0) = value.Login
                        TabSFTP(3, 0) = value.Password
                        TabSFTP(4, 0) = value.Type

                        For cpt = 0 To 4
                            byteIn = UTF8Encoding.UTF8.GetBytes(TabSFTP(cpt, 0))
                            TabSFTP(cpt, 1) = Convert.ToBase64String(DES.CreateEncryptor().TransformFinalBlock(byteIn, 0, byteIn.Length))
                        Next
                        myParaX.Add(New ParamConnexion(TabSFTP(0, 1), TabSFTP(1, 1), TabSFTP(2, 1), TabSFTP(3, 1), TabSFTP(4, 1)))
                End Select
            Next

            'ecriture
            Dim fichier As System.IO.FileStream
            ' Overwrites the source file, so after success the ID file contains only encrypted
            ' entries of the four known types.
            fichier = System.IO.File.Create(CheminAppData & "\ZalbeTra\Geneva\ID\" & FileXmlToEncrypt)
            Dim writer As XmlSerializer
            writer = New XmlSerializer(GetType(List(Of ParamConnexion)))
            writer.Serialize(fichier, myParaX)
            fichier.Close()
            resultat = "OK"
        Catch ex As Exception
            erreur("- Erreur x100 cryptage des parametres xml [" & ex.Message & "] " & System.DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            resultat = "NG"
        End Try
        Return resultat
    End Function


    ''' <summary>
    ''' Reads an encrypted connection list and fills the shared tables, putting ciphertext in column
    ''' 1 and clear text in column 0. It writes no file. Tables whose type does not appear in the
    ''' file keep whatever values they held before the call.
    ''' </summary>
    Public Shared Function Decrypt(ByVal FileXmlToDecrypt As String, ByVal CodeCliX As String) As String
        Dim resultat As String
        Try
            Dim CodeCli As String
            CodeCli = CodeCliX
            Select Case CodeCli
                ' An empty or single-space client code uses the same BitMap06(54) fallback key as
                ' Encrypt and DirectEncrypt.
                Case "", " "
                    CodeCli = DrawForm1.BitMap06(54)
            End Select
            DES.Key = MD5Hash(CodeCli)
            DES.Mode = CipherMode.ECB

            'variable decryptage
            Dim TypeConnexion As String = Nothing
            Dim byteOut As Byte() = Nothing
            Dim cpt As Integer = 0
            Dim myPara As New List(Of ParamConnexion)
            Dim reader As XmlSerializer

            'lecture
            reader = New XmlSerializer(GetType(List(Of ParamConnexion)))
            Using file As New System.IO.StreamReader(FileXmlToDecrypt, System.Text.Encoding.UTF8)
                myPara = CType(reader.Deserialize(file), List(Of ParamConnexion))
            End Using

            'decryptage
            For Each value In myPara
                ' The Type is decrypted first because it selects the target table. If the key
                ' differs from the one used to encrypt, this either throws, giving "NG", or yields
                ' text that matches no case, so the entry is skipped.
                byteOut = Convert.FromBase64String(value.Type)

                TypeConnexion = UTF8Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(byteOut, 0, byteOut.Length))
                Select Case TypeConnexion
                    Case "FTP"
                        TabFTP(0, 1) = value.Host
                        TabFTP(1, 1) = value.Port
                        TabFTP(2, 1) = value.Login
                        TabFTP(3, 1) = value.Password
                        ' All five ciphertexts are copied into column 1 before the loop decrypts
                        ' each into column 0, so on success both columns describe the same entry.
                        TabFTP(4, 1) = value.Type

                        For cpt = 0 To 4
                            byteOut = Convert.FromBase64String(TabFTP(cpt, 1))
                            TabFTP(cpt, 0) = UTF8Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(byteOut, 0, byteOut.Length))
                        Next
                    Case "SSL"
                        TabSSL(0, 1) = value.Host
                        TabSSL(1, 1) = value.Port
                        TabSSL(2, 1) = value.Login
                        TabSSL(3, 1) = value.Password
                        TabSSL(4, 1) = value.Type

                        For cpt = 0 To 4
                            byteOut = Convert.FromBase64String(TabSSL(cpt, 1))
                            TabSSL(cpt, 0) = UTF8Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(byteOut, 0, byteOut.Length))
                        Next
                    Case "TLS"
                        TabTLS(0, 1) = value.Host
                        TabTLS(1, 1) = value.Port
                        TabTLS(2, 1) = value.Login
                        TabTLS(3, 1) = value.Password
                        TabTLS(4, 1) = value.Type

                        For cpt = 0 To 4
                            byteOut = Convert.FromBase64String(TabTLS(cpt, 1))
                            TabTLS(cpt, 0) = UTF8Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(byteOut, 0, byteOut.Length))
                        Next
                    Case "SFTP"
                        TabSFTP(0, 1) = value.Host
                        TabSFTP(1, 1) = value.Port
                        TabSFTP(2, 1) = value.Login
                        TabSFTP(3, 1) = value.Password
                        TabSFTP(4, 1) = value.Type

                        For cpt = 0 To 4
                            byteOut = Convert.FromBase64String(TabSFTP(cpt, 1))
                            TabSFTP(cpt, 0) = UTF8Encoding.UTF8.GetString(DES.CreateDecryptor().TransformFinalBlock(byteOut, 0, byteOut.Length))
                        Next
                End Select
            Next
            ' "OK" means every entry was read without error. It does not guarantee that any
            ' particular type was present; RecupListeID makes that check afterwards by testing
            ' MonHost.
            resultat = "OK"
        Catch ex As Exception
            erreur("- Erreur x1101 decryptage des parametres xml [" & ex.Message & "]" & System.DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            resultat = "NG"
        End Try
        Return resultat
    End Function

End Class
