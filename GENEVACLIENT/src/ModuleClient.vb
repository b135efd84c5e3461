Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Net.NetworkInformation
Imports System.Text
Imports System.Net.Sockets
Imports System.Data.SqlClient
Imports System.Data
Imports System.IO.Ports
Imports Limilabs.FTP.Client
Imports Dart.Ssh
Imports System.Security.Cryptography

#Region "Déclaration XML"
''' <summary>
''' The shape of Parametres.xml. XmlSerializer needs public fields and a parameterless constructor.
''' Every setting, including the "0"/"1" flags, is kept as a string.
''' </summary>
Public Class Parametres
    Public VilleCli As String
    Public CodeCli As String
    Public IpDebut As String
    Public IpFin As String
    Public CleRegistreDem As String
    Public FirtsStart As String
    Public Mois As String
    Public MailCli As String
    Public AutoScan As String
    Public TransfertCrypted As String
    Public ModeAnonyme As String
    Public TypeFTP As String
    Public ProxyActiv As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The parameter order differs from the field order. EnregistrerListeParametres passes values
    ''' in this constructor's order, so the two must stay aligned when fields are added.
    ''' </summary>
    Public Sub New(ByVal CleRegistreDemX As String, ByVal VilleCliX As String, ByVal MoisX As String, ByVal FirtsStartX As String, ByVal CodeCliX As String, ByVal IpDebutX As String, ByVal IpFinX As String, ByVal MailCliX As String, ByVal AutoScanX As String, ByVal TransfertCryptedX As String, ByVal ModeAnonymeX As String, ByVal TypeFTPX As String, ByVal ProxyActivX As String)
        CleRegistreDem = CleRegistreDemX
        VilleCli = VilleCliX
        Mois = MoisX
        FirtsStart = FirtsStartX
        CodeCli = CodeCliX
        IpDebut = IpDebutX
        IpFin = IpFinX
        MailCli = MailCliX
        AutoScan = AutoScanX
        TransfertCrypted = TransfertCryptedX
        ModeAnonyme = ModeAnonymeX
        TypeFTP = TypeFTPX
        ProxyActiv = ProxyActivX
    End Sub
End Class
''' <summary>
''' One device record for XML lists. The constructor copies each argument into the field of the same
''' meaning, with Marque passed last.
''' </summary>
Public Class Machines
    Public Ip As String
    Public Mac As String
    Public modele As String
    Public Localisation As String
    Public communaute As String
    Public Methode As String
    Public DernierContact As String
    Public SnmpType As String
    Public Marque As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal IpMachine As String, ByVal MacMachine As String, ByVal ModeleMachine As String, ByVal LocalisationMachine As String, ByVal CommunauteMachine As String, ByVal MethodeMachine As String, ByVal DernierContactMachine As String, ByVal SnmpTypeMachine As String, ByVal MarqueMachine As String)
        Ip = IpMachine
        Mac = MacMachine
        modele = ModeleMachine
        Localisation = LocalisationMachine
        communaute = CommunauteMachine
        Methode = MethodeMachine
        DernierContact = DernierContactMachine
        SnmpType = SnmpTypeMachine

        Marque = MarqueMachine
    End Sub
End Class
''' <summary>
''' A triple of label, MIB number and Espace, serialized as-is.
''' </summary>
Public Class MIB
    Public Intitule As String
    Public NumeroMIB As String
    Public Espace As String


    Public Sub New()
    End Sub

    Public Sub New(ByVal Intitule As String, ByVal NumeroMIB As String, ByVal Espace As String)
        Me.Intitule = Intitule
        Me.NumeroMIB = NumeroMIB
        Me.Espace = Espace

    End Sub
End Class
#End Region

''' <summary>
''' Holds the process-wide state shared by the loading, connection and logging routines.
''' CheminAppData roots the ZalbeTra\Geneva folders, the Param* strings mirror the settings files,
''' and TabFTP/TabSSL/TabTLS/TabSFTP with the Mon* fields carry the connection parameters between
''' Crypto and the FTP/SFTP classes.
''' </summary>
Module ModuleClient

''' <summary>
''' Must be set before erreur, SearchFileName, RecupListeID or Crypto run. If it is Nothing, the
''' concatenated paths start with "\ZalbeTra" and resolve against the current drive's root.
''' </summary>
Public CheminAppData As String
Public execution As Boolean


''' <summary>
''' These mirror the Parametres fields. ChargParamAppli fills them, and EnregistrerListeParametres
''' writes them back.
''' </summary>
Public ParamVilleCli As String
Public ParamCodeCli As String
Public ParamIpDebut As String
Public ParamIpFin As String
Public ParamCleRegistreDem As String
Public ParamFirtsStart As String
Public ParamMois As String
Public ParamMailCli As String
Public ParamAutoScan As String
Public ParamCrypted As String
Public ParamAnonyme As String
Public ParamTypeFTP As String
''' <summary>
''' The proxy login and password start empty and the port starts at "80" until ChargParamProxy
''' replaces them.
''' </summary>
Public ParamProxyId As String = ""
Public ParamProxyMdp As String = ""
Public ParamProxyAdr As String
Public ParamProxyPort As String = "80"
Public ParamProxyType As String
Public ParamProxyActiv As String


#Region "Chargement paramètres"
''' <summary>
''' Loads the first Parametres entry of Parametres.xml into the Param* globals. If the file does not
''' exist or the list is empty, the method returns "OK" and leaves the globals unchanged.
''' </summary>
Public Function ChargParamAppli() As String
    Try
        Dim lstParam As List(Of Parametres)
        If File.Exists(Application.CommonAppDataPath & "\Param\Parametres.xml") Then
            lstParam = New List(Of Parametres)
            Dim deserializer As New XmlSerializer(GetType(List(Of Parametres)))
            Using textReader As New StreamReader(Application.CommonAppDataPath & "\Param\Parametres.xml", System.Text.Encoding.UTF8)
                lstParam = deserializer.Deserialize(textReader)
            End Using
            For Each Param As Parametres In lstParam

                ParamVilleCli = Param.VilleCli
                ParamCodeCli = Param.CodeCli
                ParamIpDebut = Param.IpDebut
                ParamIpFin = Param.IpFin
                ParamCleRegistreDem = Param.CleRegistreDem
                ParamFirtsStart = Param.FirtsStart
                ParamMois = Param.Mois
                ParamMailCli = Param.MailCli
                ParamAutoScan = Param.AutoScan
                ParamCrypted = Param.TransfertCrypted
                ' Files written before these fields existed deserialize them as Nothing. In that
                ' case the defaults are anonymous mode "1", transfer type "SFTP" and proxy off
                ' "0".
                If Not IsNothing(Param.ModeAnonyme) Then
                    ParamAnonyme = Param.ModeAnonyme
                Else
                    ParamAnonyme = "1"
                End If

                If Not IsNothing(Param.TypeFTP) Then
                    ParamTypeFTP = Param.TypeFTP
                Else
                    ParamTypeFTP = "SFTP"
                End If

                If Not IsNothing(Param.ProxyActiv) Then
                    ParamProxyActiv = Param.ProxyActiv
                Else
                    ParamProxyActiv = "0"
                End If
                ' Only the first entry is used, which matches EnregistrerListeParametres writing
                ' exactly one.
                Exit For
            Next

        End If
        Return "OK"
    Catch ex As Exception
        erreur("- Erreur x0011143 chargement paramètres appli [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H: mm:ss") & Environment.NewLine)
        Return "NG"
    End Try
End Function
''' <summary>
''' Decrypts each field of ParamProxy.xml with the BitMap05(54) key, the same key EnregistrerProxy
''' encrypts with, and stores the results in the ParamProxy* globals. If there are several entries,
''' the last one wins. A missing field makes Convert.FromBase64String throw, which returns "NG" with
''' the earlier fields already assigned.
''' </summary>
Public Function ChargParamProxy() As String
    Try
        If File.Exists(Application.CommonAppDataPath & "\Proxy\ParamProxy.xml") Then
            ' This overwrites the shared Crypto.DES key. Any Crypto method called later sets its
            ' own key again.
            Crypto.DES.Key = Crypto.MD5Hash(vtfe005.DrawForm1.BitMap05(54))
            Crypto.DES.Mode = CipherMode.ECB

            Dim FromBase64String() As Byte = Nothing
            Dim strPort As String
            Dim lstParamProxy As List(Of ParamProxy)
            lstParamProxy = New List(Of ParamProxy)
            Dim deserializer As New XmlSerializer(GetType(List(Of ParamProxy)))
            Using textReader As New StreamReader(Application.CommonAppDataPath & "\Proxy\ParamProxy.xml", System.Text.Encoding.UTF8)
                lstParamProxy = deserializer.Deserialize(textReader)
            End Using
            For Each Param As ParamProxy In lstParamProxy
                FromBase64String = Convert.FromBase64String(Param.HostProxy)
                ParamProxyAdr = Encoding.UTF8.GetString(Crypto.DES.CreateDecryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))

                FromBase64String = Convert.FromBase64String(Param.LoginProxy)
                ParamProxyId = Encoding.UTF8.GetString(Crypto.DES.CreateDecryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))

                FromBase64String = Convert.FromBase64String(Param.PasswordProxy)
                ParamProxyMdp = Encoding.UTF8.GetString(Crypto.DES.CreateDecryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))

                FromBase64String = Convert.FromBase64String(Param.PortProxy)
                strPort = Encoding.UTF8.GetString(Crypto.DES.CreateDecryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))
                If Not IsNothing(strPort) Then
                    ParamProxyPort = strPort
                Else
                    ParamProxyPort = "80"
                End If

                FromBase64String = Convert.FromBase64String(Param.TypeProxy)
                ParamProxyType = Encoding.UTF8.GetString(Crypto.DES.CreateDecryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))

            Next
        End If
        Return "OK"
    Catch ex As Exception
        erreur("- Erreur x0011144 chargement paramètres proxy [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H: mm:ss") & Environment.NewLine)
        Return "NG"
    End Try
End Function

''' <summary>
''' Each table has five rows (index 0 to 4) holding host, port, login, password and type, and two
''' columns: 0 for clear text and 1 for Base64 ciphertext. Crypto.Decrypt, Encrypt and DirectEncrypt
''' read and write them.
''' </summary>
Public TabFTP(4, 1) As String
Public TabSSL(4, 1) As String
Public TabTLS(4, 1) As String
Public TabSFTP(4, 1) As String
''' <summary>
''' The active connection, copied from the table that matches ParamTypeFTP. MaConnectionFTP and
''' MaConnectionSFTP read these.
''' </summary>
Public MonHost As String = Nothing
Public MonPort As String = Nothing
Public MonLogin As String = Nothing
Public MonPassWord As String = Nothing
Public MonType As String = Nothing
''' <summary>
''' RecupListeID sets this to the last-write time of the ID file it decrypted.
''' </summary>
Public DateModifID As String = Nothing

''' <summary>
''' Copies the clear column of the table named by ParamTypeFTP into the Mon* fields and the config
''' form. The SelectedIndex values 0 to 3 follow the order FTP, SSL, TLS, SFTP. For any other type,
''' the Mon* fields keep their previous values and are still pushed to the form. The tables must
''' already hold decrypted values, or the fields come out Nothing.
''' </summary>
Public Function ChargParamConnexion() As String
    Try
        If ParamTypeFTP = "FTP" Then
            config.FTPSecurite.SelectedIndex = 0
            MonHost = TabFTP(0, 0)
            MonPort = TabFTP(1, 0)
            MonLogin = TabFTP(2, 0)
            MonPassWord = TabFTP(3, 0)
            MonType = TabFTP(4, 0)
        ElseIf ParamTypeFTP = "SSL" Then
            config.FTPSecurite.SelectedIndex = 1
            MonHost = TabSSL(0, 0)
            MonPort = TabSSL(1, 0)
            MonLogin = TabSSL(2, 0)
            MonPassWord = TabSSL(3, 0)
            MonType = TabSSL(4, 0)
        ElseIf ParamTypeFTP = "TLS" Then
            config.FTPSecurite.SelectedIndex = 2
            MonHost = TabTLS(0, 0)
            MonPort = TabTLS(1, 0)
            MonLogin = TabTLS(2, 0)
            MonPassWord = TabTLS(3, 0)
            MonType = TabTLS(4, 0)
        ElseIf ParamTypeFTP = "SFTP" Then
            config.FTPSecurite.SelectedIndex = 3
            MonHost = TabSFTP(0, 0)
            MonPort = TabSFTP(1, 0)
            MonLogin = TabSFTP(2, 0)
            MonPassWord = TabSFTP(3, 0)
            MonType = TabSFTP(4, 0)
        End If

        config.IpServ.Text = MonHost
        config.PortServ.Text = MonPort
        config.LoginServ.Text = MonLogin
        config.MdpServ.Text = MonPassWord

        ' Tag keeps a copy of the loaded host, login and password beside the editable Text. The
        ' port gets no Tag.
        config.IpServ.Tag = MonHost
        config.LoginServ.Tag = MonLogin
        config.MdpServ.Tag = MonPassWord

        Return "OK"
    Catch ex As Exception
        erreur("- Erreur x0011145 chargement paramètres connection [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H: mm:ss") & Environment.NewLine)
        Return "NG"
    End Try
End Function
#End Region

''' <summary>
''' Returns the most recently written *.xml file directly under PathName, prefixed with PathName
''' when CheminComplet is True. PathName must therefore end with a backslash. When no file is found
''' or an error occurs, it returns the name "Fichier introuvable.txt", which callers treat as
''' missing through File.Exists.
''' </summary>
Public Function SearchFileName(ByVal PathName As String, ByVal CheminComplet As Boolean) As String
    Dim FichierRetenu As String = Nothing
    Dim FichierLu As String = Nothing
    Dim FichierPrecedent As String = Nothing
    Dim DateFichierPrecedent As Date
    Dim DatePlusRecente As Date
    Dim DateElemLu As Date
    Dim cpt As Integer = 0

    Try
        Dim dir As New DirectoryInfo(PathName)
        Dim fil As FileInfo
        Dim nbFichiers As Integer = dir.GetFiles("*.xml", System.IO.SearchOption.TopDirectoryOnly).Count

        If nbFichiers = 1 Then
            For Each fil In dir.GetFiles("*.xml", System.IO.SearchOption.TopDirectoryOnly)
                If fil.Name.Contains(".xml") Then
                    If CheminComplet Then
                        FichierRetenu = PathName & fil.Name
                    Else
                        FichierRetenu = fil.Name
                    End If
                Else
                    If CheminComplet Then
                        FichierRetenu = PathName & "Fichier introuvable.txt"
                    Else
                        FichierRetenu = "Fichier introuvable.txt"
                    End If
                End If
            Next

        ElseIf nbFichiers > 1 Then
            ' The first file is only remembered as the previous one. The second is compared with
            ' it, and from the third on a file replaces the result only if it is strictly newer.
            ' For example, with times 10:00, 09:00 and 11:00, the first file is kept after the
            ' second comparison and the third wins. On a tie, the file enumerated earlier stays.
            For Each fil In dir.GetFiles("*.xml", System.IO.SearchOption.TopDirectoryOnly)
                If fil.Name.Contains(".xml") Then
                    cpt += 1
                    If cpt > 1 Then
                        DateElemLu = fil.LastWriteTime

                        If CheminComplet Then
                            FichierLu = PathName & fil.Name
                        Else
                            FichierLu = fil.Name
                        End If

                        If cpt = 2 Then
                            If DateElemLu > DateFichierPrecedent Then
                                FichierRetenu = FichierLu
                                DatePlusRecente = DateElemLu
                            Else
                                FichierRetenu = FichierPrecedent
                                DatePlusRecente = DateFichierPrecedent
                            End If

                        ElseIf cpt > 2 Then
                            If DateElemLu > DatePlusRecente Then
                                DatePlusRecente = DateElemLu
                                FichierRetenu = FichierLu
                            End If
                        End If
                    End If

                    DateFichierPrecedent = fil.LastWriteTime
                    If CheminComplet Then
                        FichierPrecedent = PathName & fil.Name
                    Else
                        FichierPrecedent = fil.Name
                    End If
                Else
                    If CheminComplet Then
                        FichierRetenu = PathName & "Fichier introuvable.txt"
                    Else
                        FichierRetenu = "Fichier introuvable.txt"
                    End If
                End If
            Next

        ElseIf nbFichiers = 0 Then
            If CheminComplet Then
                FichierRetenu = PathName & "Fichier introuvable.txt"
            Else
                FichierRetenu = "Fichier introuvable.txt"
            End If
        End If

        Return FichierRetenu
    Catch ex As Exception
        If CheminComplet Then
            FichierRetenu = PathName & "Fichier introuvable.txt"
        Else
            FichierRetenu = "Fichier introuvable.txt"
        End If
        Return FichierRetenu
    End Try
End Function

''' <summary>
''' Finds the newest ID file, decrypts it with ParamCodeCli, and copies the table for ParamTypeFTP
''' into the Mon* fields. ChargParamAppli must run first so that ParamCodeCli and ParamTypeFTP are
''' set. With no As clause the return type is Object, holding "OK" or "NG".
''' </summary>
Public Function RecupListeID()
    Try
        Dim pathFinID As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True)
        If File.Exists(pathFinID) Then
            If Crypto.Decrypt(pathFinID, ParamCodeCli) = "OK" Then
                If ParamTypeFTP = "FTP" Then
                    MonHost = TabFTP(0, 0)
                    MonPort = TabFTP(1, 0)
                    MonLogin = TabFTP(2, 0)
                    MonPassWord = TabFTP(3, 0)
                    MonType = TabFTP(4, 0)
                ElseIf ParamTypeFTP = "SSL" Then
                    MonHost = TabSSL(0, 0)
                    MonPort = TabSSL(1, 0)
                    MonLogin = TabSSL(2, 0)
                    MonPassWord = TabSSL(3, 0)
                    MonType = TabSSL(4, 0)
                ElseIf ParamTypeFTP = "TLS" Then
                    MonHost = TabTLS(0, 0)
                    MonPort = TabTLS(1, 0)
                    MonLogin = TabTLS(2, 0)
                    MonPassWord = TabTLS(3, 0)
                    MonType = TabTLS(4, 0)
                ElseIf ParamTypeFTP = "SFTP" Then
                    MonHost = TabSFTP(0, 0)
                    MonPort = TabSFTP(1, 0)
                    MonLogin = TabSFTP(2, 0)
                    MonPassWord = TabSFTP(3, 0)
                    MonType = TabSFTP(4, 0)
                End If
                ' And evaluates all three comparisons. A Nothing string compares equal to "", so a
                ' missing client code, city or host fails this check without throwing.
                If ParamCodeCli <> "" And ParamVilleCli <> "" And MonHost <> "" Then
                    DateModifID = File.GetLastWriteTime(pathFinID).ToString
                    Return "OK"
                Else
                    erreur("- x00258 Fichier contenant les paramètres de connexion introuvable [" & pathFinID & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                    Return "NG"
                End If
            Else
                erreur("- x00259 Problème de décryptage du fichier de connexion [" & pathFinID & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                Return "NG"
            End If
        Else
            erreur("- x00260 fichier de connexion introuvable [" & pathFinID & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            Return "NG"
        End If

    Catch ex As Exception
        erreur("- Erreur x903 récupération de la liste des identifiants de connexion [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        Return "NG"
    End Try

End Function

#Region "Gestion FTP"
''' <summary>
''' Opens a Limilabs Ftp session from the Mon* fields, but only if an ID file exists. The instance
''' is returned on every path, even when it is not connected, so callers must check its state. For a
''' MonType other than FTP, TLS or SSL, no Connect call is made.
''' </summary>
Public Class MaConnectionFTP

    Public Shared Function Connexion() As Ftp
        Dim MonFtp As New Ftp

        Try
            If File.Exists(SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True)) Then
                If MonType = "FTP" Then
                    ' FTP connects in plain text, TLS connects in plain text and then upgrades
                    ' with AUTH TLS, and SSL uses ConnectSSL for a connection that is encrypted
                    ' from the start.
                    MonFtp.Connect(MonHost, CInt(MonPort), False)
                ElseIf MonType = "TLS" Then
                    MonFtp.Connect(MonHost, CInt(MonPort), False)
                    MonFtp.AuthTLS()
                ElseIf MonType = "SSL" Then
                    MonFtp.ConnectSSL(MonHost, CInt(MonPort))
                End If
                ' A login or password that is Nothing or the literal "NULL" switches to anonymous
                ' login.
                If MonLogin <> "NULL" And Not IsNothing(MonLogin) And MonPassWord <> "NULL" And Not IsNothing(MonPassWord) Then
                    MonFtp.Login(MonLogin, MonPassWord)
                Else
                    MonFtp.LoginAnonymous()
                End If
                Return MonFtp
            Else
                Return MonFtp
            End If

        Catch ex As Exception
            erreur("- Erreur x103 connexion au serveur FTP [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            Return MonFtp
        End Try

    End Function
End Class
#End Region

#Region "Gestion SFTP"
''' <summary>
''' Opens a Dart SSH SFTP session to MonHost:MonPort and authenticates with MonLogin/MonPassWord.
''' The license is set before the Sftp object is created. As in the FTP class, the instance is
''' returned even when connecting or authenticating failed.
''' </summary>
Public Class MaConnectionSFTP
    Public Shared Function Connection() As Sftp
        Dim lic As New Dart.Ssh.License()
        lic.Set("YOUR-DART-SSH-LICENSE-KEY")

        Dim MonSftp As New Sftp

        Try
            If File.Exists(SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True)) Then
                If ParamProxyActiv = "1" Then
                    ' The proxy is attached only when ParamProxyActiv is "1" and both the port and
                    ' the address are non-empty, since comparing with Nothing treats "" as
                    ' missing. The values come from ChargParamProxy.
                    If ParamProxyPort <> Nothing And ParamProxyAdr <> Nothing Then
                        Dim proxy As New HttpProxyData
                        proxy.HostNameOrAddress = ParamProxyAdr
                        ' A non-numeric port makes CInt throw, so the method logs the error and
                        ' returns an unconnected instance.
                        proxy.Port = CInt(ParamProxyPort)
                        proxy.Username = ParamProxyId
                        proxy.Password = ParamProxyMdp
                        MonSftp.Connection.Proxy = proxy
                    End If
                End If

                MonSftp.Connection.RemoteEndPoint.HostNameOrAddress = MonHost
                MonSftp.Connection.RemoteEndPoint.Port = CInt(MonPort)
                MonSftp.Connect()
                MonSftp.Authenticate(MonLogin, MonPassWord)
                Return MonSftp
            Else
                Return MonSftp
            End If

        Catch ex As Exception
            erreur("- Erreur x105 déconnexion du serveur SFTP [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            Return MonSftp
        End Try

    End Function
End Class
#End Region

#Region "Log"
''' <summary>
''' Appends code, which callers end with a timestamp and newline, to a monthly file whose name is
''' the month number, a dash and the four-digit year. Before appending, it deletes every .txt in the
''' log folder that was created in an earlier calendar year. All errors are swallowed, including a
''' missing log folder, so logging never raises into callers.
''' </summary>
Public Sub erreur(ByVal code As String)
    Try
        For Each fileFromDirectory As String In My.Computer.FileSystem.GetFiles(
           CheminAppData & "\ZalbeTra\Geneva\log\", FileIO.SearchOption.SearchTopLevelOnly, "*.txt")
            If File.GetCreationTime(fileFromDirectory).Year < Date.Now.Year Then
                File.Delete(fileFromDirectory)
            End If
        Next

        System.IO.File.AppendAllText(CheminAppData & "\ZalbeTra\Geneva\log\LogFile" & Date.Now.ToString("M-yyyy") & ".txt", code)
    Catch ex As Exception

    End Try
End Sub
''' <summary>
''' Works like erreur but writes to the logModelsManquant folder with its own monthly file name and
''' the same yearly cleanup.
''' </summary>
Public Sub LogModelManquant(ByVal code As String)
    Try
        For Each fileFromDirectory As String In My.Computer.FileSystem.GetFiles(
           CheminAppData & "\ZalbeTra\Geneva\logModelsManquant\", FileIO.SearchOption.SearchTopLevelOnly, "*.txt")
            If File.GetCreationTime(fileFromDirectory).Year < Date.Now.Year Then
                File.Delete(fileFromDirectory)
            End If
        Next

        System.IO.File.AppendAllText(CheminAppData & "\ZalbeTra\Geneva\logModelsManquant\LogFileModel" & Date.Now.ToString("M-yyyy") & ".txt", code)
    Catch ex As Exception

    End Try
End Sub
#End Region

#Region "Enregistrement paramètres"
''' <summary>
''' Writes the Param* globals as a one-entry list, overwriting Parametres.xml. ChargParamAppli reads
''' back that first entry. File.Create does not create the Param folder, so a missing folder ends in
''' a logged error.
''' </summary>
Public Sub EnregistrerListeParametres()
    Try
        Dim lstParam As New List(Of Parametres)
        lstParam.Add(New Parametres(ParamCleRegistreDem, ParamVilleCli, ParamMois, ParamFirtsStart, ParamCodeCli, ParamIpDebut, ParamIpFin, ParamMailCli, ParamAutoScan, ParamCrypted, ParamAnonyme, ParamTypeFTP, ParamProxyActiv))
        Dim ds As FileStream = File.Create(Application.CommonAppDataPath & "\Param\Parametres.xml")
        Dim serializer = New XmlSerializer(GetType(List(Of Parametres)))
        serializer.Serialize(ds, lstParam)
        ds.Close()
    Catch ex As Exception
        erreur("- Erreur x0011146 enregistrement paramètres appli [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
    End Try
End Sub
''' <summary>
''' Encrypts the five proxy settings with the BitMap05(54) key and overwrites ParamProxy.xml, which
''' ChargParamProxy reverses. If ParamProxyAdr is Nothing, GetBytes throws before the file is
''' touched.
''' </summary>
Public Sub EnregistrerProxy()
    Try
        Dim HostProxyCrypt As String
        Dim PortProxyCrypt As String
        Dim LoginProxyCrypt As String
        Dim PasswordProxyCrypt As String
        Dim TypeProxyCrypt As String

        Dim FromBase64String() As Byte = Nothing

        Crypto.DES.Key = Crypto.MD5Hash(vtfe005.DrawForm1.BitMap05(54))
        Crypto.DES.Mode = CipherMode.ECB

        FromBase64String = Encoding.UTF8.GetBytes(ParamProxyAdr)
        HostProxyCrypt = Convert.ToBase64String(Crypto.DES.CreateEncryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))

        FromBase64String = Encoding.UTF8.GetBytes(ParamProxyPort)
        PortProxyCrypt = Convert.ToBase64String(Crypto.DES.CreateEncryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))

        FromBase64String = Encoding.UTF8.GetBytes(ParamProxyId)
        LoginProxyCrypt = Convert.ToBase64String(Crypto.DES.CreateEncryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))

        FromBase64String = Encoding.UTF8.GetBytes(ParamProxyMdp)
        PasswordProxyCrypt = Convert.ToBase64String(Crypto.DES.CreateEncryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))

        ' A missing proxy type is set to "HTTP" in the global itself, not only in the saved file.
        If IsNothing(ParamProxyType) Then
            ParamProxyType = "HTTP"
        End If
        FromBase64String = Encoding.UTF8.GetBytes(ParamProxyType)
        TypeProxyCrypt = Convert.ToBase64String(Crypto.DES.CreateEncryptor().TransformFinalBlock(FromBase64String, 0, FromBase64String.Length))

        Dim lstProxy As New List(Of ParamProxy)
        lstProxy.Add(New ParamProxy(HostProxyCrypt, PortProxyCrypt, LoginProxyCrypt, PasswordProxyCrypt, TypeProxyCrypt))
        Dim ds As FileStream = File.Create(Application.CommonAppDataPath & "\Proxy\ParamProxy.xml")
        Dim serializer = New XmlSerializer(GetType(List(Of ParamProxy)))
        serializer.Serialize(ds, lstProxy)
        ds.Close()
    Catch ex As Exception
        erreur("- Erreur x1022 cryptage des parametres proxy [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
    End Try
End Sub
#End Region

End Module

''' <summary>
''' One connection entry. Depending on the stage its fields hold clear text or Base64 ciphertext,
''' and Type also selects which shared table the entry fills.
''' </summary>
Public Class ParamConnexion
    Public Host As String
    Public Port As String
    Public Login As String
    Public Password As String
    Public Type As String


    Public Sub New()
    End Sub

    Public Sub New(ByVal xmlHost As String, ByVal xmlPort As String, ByVal xmlLogin As String, ByVal xmlPassword As String, ByVal xmlType As String)
        Host = xmlHost
        Port = xmlPort
        Login = xmlLogin
        Password = xmlPassword
        Type = xmlType
    End Sub
End Class
''' <summary>
''' The stored form of the proxy settings, in which every field holds Base64 TripleDES ciphertext.
''' </summary>
Public Class ParamProxy
    Public HostProxy As String
    Public PortProxy As String
    Public LoginProxy As String
    Public PasswordProxy As String
    Public TypeProxy As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal xmlHost As String, ByVal xmlPort As String, ByVal xmlLogin As String, ByVal xmlPassword As String, ByVal xmlType As String)
        HostProxy = xmlHost
        PortProxy = xmlPort
        LoginProxy = xmlLogin
        PasswordProxy = xmlPassword
        TypeProxy = xmlType
    End Sub
End Class
