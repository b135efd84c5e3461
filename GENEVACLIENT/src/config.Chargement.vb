' Loads the configuration form. It reads the saved application settings into the controls,
' restores the saved device list into the TableauImp tree and works out the last-octet range of
' IPv4 addresses to scan. It then checks the client ID file and starts the timers. If the device
' list file is too short, RestaureMachines replaces it with a backup copy. When the brand file is
' missing locally, ThreadTelechargeMarque fetches the brand and MIB files over SFTP or FTP on its
' own thread, refreshes the brand list and, if no device list exists, queues an automatic scan.
' Load sets ChiffreDebutPlageScan and ChiffreFinPlageScan before that thread starts, and the
' thread's scan uses them.
Imports System.Xml.Serialization
Imports System.Threading
Imports Limilabs.FTP.Client
Imports Dart.Ssh
Imports System.Windows.Forms.Application
Imports System.Net
Imports DevComponents.DotNetBar.Metro
Imports vtfe005

Partial Public Class config
    Inherits MetroAppForm

    ''' <summary>
    ''' Stays Nothing unless Load reaches its last step, so it is unset when settings fail to load,
    ''' when the ID check closes the form, or when an exception stops Load early.
    ''' </summary>
    Private tc As Threading.Timer

    ''' <summary>
    ''' Every step sits inside the ChargParamAppli check: when it does not return "OK", only an
    ''' error line is logged and the controls keep their designer values. Any exception logs its
    ''' message and skips the remaining steps, including the event handlers and timer at the end.
    ''' </summary>
    Private Sub config_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Me.ShowInTaskbar = False
            ' CheminAppData is set first because every ID, MIB and MARQUES path below is built
            ' from it.
            CheminAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)


            If ChargParamAppli() = "OK" Then
                CodeCli.Text = ParamCodeCli
                VilleCli.Text = ParamVilleCli
                MailClient.Text = ParamMailCli

                ' The loaded values are copied to the shared *Change variables and to each box's
                ' Tag, so the originals survive edits made in the boxes.
                CodeCliChange = ParamCodeCli
                VilleCliChange = ParamVilleCli
                MailCliChange = ParamMailCli

                CodeCli.Tag = CodeCli.Text
                MailClient.Tag = MailClient.Text
                VilleCli.Tag = VilleCli.Text

                'AutoScan
                If ParamAutoScan = "0" Then
                    AutoScanCkeck.CheckState = CheckState.Unchecked
                Else
                    AutoScanCkeck.CheckState = CheckState.Checked
                End If
                'crypt
                If ParamCrypted = "0" Then
                    CheckCrypt.Value = False
                Else
                    CheckCrypt.Value = True
                End If
                'mode anonyme
                If ParamAnonyme = "0" Then
                    MdeAnonyme.Value = False
                Else
                    MdeAnonyme.Value = True
                End If
                ' As with the three flags above, only "0" means off; any other text, including an
                ' empty string, turns the switch on.
                If ParamProxyActiv = "0" Then
                    SwitchBtnProxy.Value = False
                Else
                    SwitchBtnProxy.Value = True
                    'Active les controlles du proxy si besoin
                    TypeProxy.Enabled = True
                    ' The proxy type is always reset to the first entry; no saved type is read
                    ' here.
                    TypeProxy.SelectedIndex = 0
                    AdresseProxy.Enabled = True
                    PortProxy.Enabled = True
                    IdProxy.Enabled = True
                    MdpProxy.Enabled = True
                    If ChargParamProxy() = "OK" Then
                        AdresseProxy.Text = ParamProxyAdr
                        ' CInt throws on a port that is not numeric, which the outer Catch turns
                        ' into a logged error that ends the whole load.
                        PortProxy.Value = CInt(ParamProxyPort)
                        IdProxy.Text = ParamProxyId
                        MdpProxy.Text = ParamProxyMdp
                    End If
                End If
                ' The version shown is the MIB file name up to its first dot, e.g. "mibv5.xml"
                ' gives "mibv5".
                Dim FichierMib As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MIBV5\", False)
                VersionMIB.Text = "Version de la base de recherche: " & FichierMib.Split(".").First
                'chargement de la liste des machines
                If System.IO.File.Exists(Windows.Forms.Application.CommonAppDataPath & "\Machines\ListeMachines.xml") Then
                    Dim L As List(Of Machines) = New List(Of Machines)
                    Dim x As New XmlSerializer(GetType(List(Of Machines)))
                    ' Two readers are opened on the same file: reader2 only measures its length
                    ' and reader deserializes it.
                    Dim reader As New System.IO.StreamReader(Windows.Forms.Application.CommonAppDataPath & "\Machines\ListeMachines.xml", System.Text.Encoding.UTF8)
                    Dim reader2 As New System.IO.StreamReader(Windows.Forms.Application.CommonAppDataPath & "\Machines\ListeMachines.xml", System.Text.Encoding.UTF8)
                    Dim Compteur As Integer = 0
                    Dim indexNode As Integer
                    ' Counts characters one by one and stops once the count passes 201, so large
                    ' files are not read in full. A 150-character file gives 150 and is treated as
                    ' damaged; one of 200 or more goes on to deserialization.
                    While (reader2.Peek <> -1)
                        reader2.Read()
                        Compteur = Compteur + 1
                        If Compteur > 201 Then
                            Exit While
                        End If
                    End While
                    reader2.Close()
                    If Compteur < 200 Then
                        ' reader is closed first because RestaureMachines deletes this file, and
                        ' an open handle would block the deletion.
                        reader.Close()
                        RestaureMachines()
                    Else
                        ' Using closes reader even when Deserialize throws, releasing the file
                        ' before the outer Catch logs the error.
                        Using reader
                            L = CType(x.Deserialize(reader), List(Of Machines))
                        End Using
                        For Each item In L
                            ' Nodes.Add returns the new node's index, which the next line uses to
                            ' attach the right-click menu.
                            indexNode = TableauImp.Nodes.Add(StructureTableauImp(item.Ip, item.Mac, item.modele, item.Localisation, item.communaute,
                                                                                 item.Methode, item.DernierContact, item.SnmpType, item.Marque))

                            TableauImp.Nodes(indexNode).ContextMenu = ClicDroit2
                        Next
                    End If
                End If

                'Intialisation des IP à scanner
                If ParamIpDebut = "" And ParamIpFin = "" Then
                    'recupère ladresse IP sur windos vista ou suppérieur
                    For Each IpMachine As IPAddress In Dns.GetHostEntry(Dns.GetHostName()).AddressList
                        ' Only the first four-byte address whose text contains a dot is kept, and
                        ' then the loop ends. Each non-IPv4 address met before it writes the
                        ' 192.168.1.x defaults, which the IPv4 address then overwrites. If the
                        ' host has no IPv4 address the defaults stay, and an empty address list
                        ' leaves every value unset.
                        If IpMachine.GetAddressBytes.GetLength(0) = 4 And IpMachine.ToString.Contains(".") Then ' normalement ipv4 = 4
                            LocalIpAddress = IpMachine.ToString()
                            IpLocale = IpMachine.GetAddressBytes.GetValue(0) & "." & IpMachine.GetAddressBytes.GetValue(1) & "." & IpMachine.GetAddressBytes.GetValue(2) & "."
                            ScanIPdebut.Value = IpLocale & "1"
                            ScanIPfin.Value = IpLocale & "254"
                            ChiffreDebutPlageScan = 1
                            ChiffreFinPlageScan = 254
                            Exit For
                        Else
                            IpLocale = "192.168.1."
                            ScanIPdebut.Value = "192.168.1.1"
                            ScanIPfin.Value = "192.168.1.254"
                            ChiffreDebutPlageScan = 1
                            ChiffreFinPlageScan = 254
                        End If
                    Next
                ElseIf ParamIpDebut = "" And ParamIpFin <> "" Then

                    ScanIPfin.Value = ParamIpFin
                    IpLocale = ScanIPfin.Value.Split(".").GetValue(0) & "." & ScanIPfin.Value.Split(".").GetValue(1) & "." & ScanIPfin.Value.Split(".").GetValue(2) & "."
                    ScanIPdebut.Value = IpLocale & 1

                    ChiffreDebutPlageScan = 1
                    ' The octet text is converted to Integer implicitly.
                    ChiffreFinPlageScan = ScanIPfin.Value.Split(".").GetValue(3)
                ElseIf ParamIpDebut <> "" And ParamIpFin = "" Then
                    ScanIPdebut.Value = ParamIpDebut
                    IpLocale = ScanIPdebut.Value.Split(".").GetValue(0) & "." & ScanIPdebut.Value.Split(".").GetValue(1) & "." & ScanIPdebut.Value.Split(".").GetValue(2) & "."
                    ScanIPfin.Value = IpLocale & 254
                    ChiffreDebutPlageScan = ScanIPdebut.Value.Split(".").GetValue(3)

                    ChiffreFinPlageScan = 254
                ElseIf ParamIpDebut <> "" And ParamIpFin <> "" Then
                    ScanIPdebut.Value = ParamIpDebut
                    ScanIPfin.Value = ParamIpFin
                    ' The network prefix comes from the start address alone. Only the last octet
                    ' of the end address is used, so an end on another network still scans the
                    ' start's network.
                    IpLocale = ScanIPdebut.Value.Split(".").GetValue(0) & "." & ScanIPdebut.Value.Split(".").GetValue(1) & "." & ScanIPdebut.Value.Split(".").GetValue(2) & "."
                    ChiffreDebutPlageScan = ScanIPdebut.Value.Split(".").GetValue(3)
                    ChiffreFinPlageScan = ScanIPfin.Value.Split(".").GetValue(3)
                End If

                'AutoScan première fois
                If IO.File.Exists(CheminAppData & "\ZalbeTra\Geneva\ID\NULL") Then
                    ' The NULL marker file is removed so this error is logged once rather than on
                    ' every start.
                    System.IO.File.Delete(CheminAppData & "\ZalbeTra\Geneva\ID\NULL")
                    erreur("- Erreur x000A demarrage du programme [fichier ID NULL] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                End If
                If ParamFirtsStart = "True" Then
                    ' One ThreadScanIpManuel work item is queued per last octet, e.g. 254 items
                    ' for 1 to 254. They run on pool threads while Load carries on without
                    ' waiting.
                    For i As Integer = ChiffreDebutPlageScan To ChiffreFinPlageScan
                        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf ThreadScanIpManuel, i)
                    Next
                    ' The flag is cleared and saved at once so the first-start scan is not queued
                    ' again on the next launch.
                    ParamMois = DateTime.Now.Month.ToString
                    ParamFirtsStart = "False"
                    EnregistrerListeParametres()
                End If
                'Décodage de l'ID Client
                Dim IdClient As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True)
                If Not (System.IO.File.Exists(IdClient)) Then
                    If DrawForm1.BitMap01(54) = "OK" Then 'Si l'ID client est manquant, on le récré avec l'id renseigné dans la BDD (ID en dur)
                        IdClient = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True)
                        ' Only the last segment of the found path, the file name, is passed to
                        ' Encrypt.
                        Crypto.Encrypt(IdClient.Split("\").Last, ParamCodeCli)
                    End If
                End If
                ' The connection settings, the hourly timer and the brand download all depend on
                ' an ID file that exists and decrypts to "OK".
                If System.IO.File.Exists(IdClient) Then
                    If Crypto.Decrypt(IdClient, ParamCodeCli) = "OK" Then
                        ChargParamConnexion()
                    Else 'Si l'ID client est corrompus, on le récré avec l'id renseigné dans la BDD (ID en dur), sinon on bloque le prog
                        ' The ID is recreated and decrypted once more; if that fails again, Load
                        ' stops.
                        erreur("- Erreur x000B demarrage du programme [Décryptage du fichier ID] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                        If DrawForm1.BitMap01(54) = "OK" Then
                            IdClient = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True)
                            Crypto.Encrypt(IdClient.Split("\").Last, ParamCodeCli)
                            If Crypto.Decrypt(IdClient, ParamCodeCli) = "OK" Then
                                ChargParamConnexion()
                            Else
                                ' Close does not leave this method, so Load ends here.
                                Notification1.Dispose()
                                Me.Close()
                                mdp.Close()
                                Exit Sub
                            End If
                        Else
                            ' Same closing path as above, taken when the ID cannot be recreated at
                            ' all.
                            Notification1.Dispose()
                            Me.Close()
                            mdp.Close()
                            Exit Sub
                        End If
                    End If
                    'Désactivation du contrôle si pas de données MAC
                    If TableauImp.Nodes.Count > 0 Then
                        TestEnvDonnees.Enabled = True
                        'Désactivation du timer sans données
                        If CodeCli.Text <> "" And VilleCli.Text <> "" And IpServ.Text <> "" Then
                            ' Timer1 runs every 3 600 000 ms, one hour, and only when the client
                            ' code, town and server IP are all filled in; IpServ is not filled by
                            ' this method.
                            Timer1.Enabled = True
                            Timer1.Interval = 3600000
                            Timer1.Start()
                        End If
                    Else
                        TestEnvDonnees.Enabled = False
                    End If

                    'Téléchargmnt de la liste des marques
                    Dim FichierMarques As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", True)
                    If Not (System.IO.File.Exists(FichierMarques)) Then
                        ' The download runs on a separate thread so network work does not hold up
                        ' Load. A new Thread is a foreground thread by default, so the process
                        ' stays alive until it ends.
                        Dim T As New Thread(AddressOf ThreadTelechargeMarque)
                        T.Start()
                    End If
                End If

                'Creation des icons
                Dim MyImageList As New ImageList()

                ' Image order matters: index 0 is the delete image and index 1 the valid image for
                ' any node that picks an ImageIndex.
                MyImageList.Images.Add(My.Resources.delete)
                MyImageList.Images.Add(My.Resources.valid)
                ' Assign ImageList to the AdvTree control.
                TableauImp.ImageList = MyImageList

                ' The brand list is built here only when the tree is empty, so it is not filled
                ' twice.
                If ListeMarques.Nodes.Count = 0 Then
                    AffichListeMarque()
                End If
                Me.Hide()

                ' Handlers are attached only after the switches were set from the settings, so
                ' loading the values above does not fire them.
                AddHandler MdeAnonyme.ValueChanged, AddressOf MdeAnonyme_ValueChanged
                AddHandler CheckCrypt.ValueChanged, AddressOf CheckCrypt_ValueChanged
                AddHandler AutoScanCkeck.CheckedChanged, AddressOf AutoScanCkeck_CheckedChanged
                AddHandler SwitchBtnProxy.ValueChanged, AddressOf SwitchBtnProxy_ValueChanged
                ' The first tick comes after 60 s, then every 3 500 000 ms (about 58 min). The
                ' callback runs on a thread-pool thread, not the UI thread. The form keeps the
                ' timer, so the garbage collector does not stop it.
                tc = New Threading.Timer(AddressOf TimerCheck, Nothing, 60000, 3500000)
            Else
                ' Reached only when ChargParamAppli fails; the form then keeps its default values
                ' and starts no timers.
                erreur("- Erreur x000 demarrage du programme [chargementParamAppli] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            End If
        Catch ex As Exception
            erreur("- Erreur x000 demarrage du programme [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the device list with the backup copy and loads it into the tree. It also returns
    ''' "OK" when no backup exists, leaving the device list file deleted and the tree empty; any
    ''' exception gives "NG". The call in Load ignores the result.
    ''' </summary>
    Public Function RestaureMachines() As String
        Try
            Dim L As List(Of Machines) = New List(Of Machines)
            Dim x As New XmlSerializer(GetType(List(Of Machines)))
            ' The old file is deleted first because File.Copy without overwrite throws when the
            ' target exists.
            System.IO.File.Delete(Windows.Forms.Application.CommonAppDataPath & "\Machines\ListeMachines.xml")
            If System.IO.File.Exists(CheminAppData & "\ZalbeTra\Geneva\save\ListeMachines.xml") Then
                System.IO.File.Copy(CheminAppData & "\ZalbeTra\Geneva\save\ListeMachines.xml", Windows.Forms.Application.CommonAppDataPath & "\Machines\ListeMachines.xml")

                Dim reader As New System.IO.StreamReader(Windows.Forms.Application.CommonAppDataPath & "\Machines\ListeMachines.xml", System.Text.Encoding.UTF8)
                L = CType(x.Deserialize(reader), List(Of Machines))
                reader.Close()

                Dim indexNode As Integer
                For Each item In L
                    indexNode = TableauImp.Nodes.Add(StructureTableauImp(item.Ip, item.Mac, item.modele, item.Localisation, item.communaute,
                                                                         item.Methode, item.DernierContact, item.SnmpType, item.Marque))
                    TableauImp.Nodes(indexNode).ContextMenu = ClicDroit2
                Next
                ' The recovery is recorded in the same log as errors.
                erreur("demarrage du programme [fichier Machines erroné, récup sauvegarde ok] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            End If
            RestaureMachines = "OK"
        Catch ex As Exception
            erreur("- Erreur x000bn restauration du fichier des machines NG [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            RestaureMachines = "NG"
        End Try
    End Function

    ''' <summary>
    ''' Runs on a worker thread started by Load and needs an existing ID file. MonType "SFTP" picks
    ''' the SFTP branch, and any other value picks the FTP branch. In each branch the brand file and
    ''' the MIB file are fetched only when the chosen name is not already on disk.
    ''' </summary>
    Private Sub ThreadTelechargeMarque()
        Try
            Dim IdClient As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True)
            Dim FichierMarque As String = "NULL1"
            Dim FichierMIBV5 As String = "NULL1"

            If System.IO.File.Exists(IdClient) Then
                If MonType = "SFTP" Then
                    ' Using disposes the connection when the block ends, including the Exit Sub
                    ' taken when the connection is not ready.
                    Dim MonSFTP As Sftp = MaConnectionSFTP.Connection
                    Using MonSFTP
                        If Not (MonSFTP.State = Dart.Ssh.ConnectionState.Ready) Then
                            erreur("- Erreur x006777 impossible de se connecter au serveur SFTP " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                            Exit Sub
                        End If

                        Dim DossierMarques As List(Of Dart.Ssh.ListEntry) = MonSFTP.List("MARQUES")

                        For Each entry As Dart.Ssh.ListEntry In DossierMarques
                            If entry.Attributes.IsRegularFile() Then
                                ' Contains matches ".xml" anywhere in the name and is
                                ' case-sensitive.
                                If entry.FileName.Contains(".xml") Then

                                    ' A client-specific file named ConfigMac_<client code>.xml
                                    ' wins and ends the search; otherwise the last name containing
                                    ' ConfigMacStd is kept. With code A12 and the entries
                                    ' ConfigMacStd.xml then ConfigMac_A12.xml, the result is
                                    ' ConfigMac_A12.xml.
                                    If entry.FileName = "ConfigMac_" & ParamCodeCli & ".xml" Then
                                        FichierMarque = entry.FileName
                                        Exit For
                                    ElseIf entry.FileName.Contains("ConfigMacStd") Then
                                        FichierMarque = entry.FileName
                                    End If
                                End If
                            End If
                        Next
                        If Not (FichierMarque = "NULL1") Then
                            ' Before downloading, every top-level .xml file in the folder is
                            ' deleted, so only the new file remains. If the folder does not exist,
                            ' GetFiles throws and the outer Catch logs it.
                            If Not IO.File.Exists(CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & FichierMarque) Then
                                'supp anciens fichiers avant le téléchargmnt
                                For Each foundFile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")

                                    IO.File.Delete(foundFile)
                                Next
                                MonSFTP.Get("MARQUES/" & FichierMarque, CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & FichierMarque)
                            End If
                        End If
                        'on récupère l'ensemble des mib dispo dans le dossier sftp, 
                        Dim DossierMIBV5 As List(Of Dart.Ssh.ListEntry) = MonSFTP.List("MIBV5")
                        'En théorie il n'y a qu'un seul fichier, mais bon
                        For Each entry As Dart.Ssh.ListEntry In DossierMIBV5
                            If entry.Attributes.IsRegularFile() Then
                                If entry.FileName.Contains(".xml") Then
                                    ' Over SFTP the first .xml entry is taken; the FTP branch
                                    ' below has no Exit For and keeps the last one.
                                    FichierMIBV5 = entry.FileName
                                    Exit For
                                End If
                            End If
                        Next

                        If Not (FichierMIBV5 = "NULL1") Then
                            If Not IO.File.Exists(CheminAppData & "\ZalbeTra\Geneva\MIBV5\" & FichierMIBV5) Then
                                'supp anciens fichiers avant le téléchargmnt
                                For Each foundFile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\MIBV5\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    IO.File.Delete(foundFile)
                                Next
                                MonSFTP.Get("MIBV5/" & FichierMIBV5, CheminAppData & "\ZalbeTra\Geneva\MIBV5\" & FichierMIBV5)
                                ' The label belongs to the UI thread, so Invoke runs
                                ' InvokeModifVersionMib there with the file name up to its first
                                ' dot.
                                Me.Invoke(New DelegateModifVersionMib(AddressOf InvokeModifVersionMib), New Object() {FichierMIBV5.Split(".").GetValue(0).ToString})
                            End If
                        End If
                        MonSFTP.Close()
                    End Using
                Else
                    ' Same steps as the SFTP branch using the FTP client, except that listing
                    ' entries are not filtered to regular files here.
                    Dim MonFTP As Ftp = MaConnectionFTP.Connexion
                    Using MonFTP
                        If MonFTP.Connected = False Then
                            erreur("- Erreur x0067771 impossible de se connecter au serveur FTP " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                            Exit Sub
                        End If
                        Dim ListeMarques As List(Of FtpItem) = MonFTP.GetList("/MARQUES/")
                        For Each item In ListeMarques
                            If item.Name.Contains(".xml") Then
                                ' Same choice as over SFTP: ConfigMac_<client code>.xml first,
                                ' otherwise the last ConfigMacStd name.
                                If item.Name = "ConfigMac_" & ParamCodeCli & ".xml" Then
                                    FichierMarque = item.Name
                                    Exit For
                                ElseIf item.Name.Contains("ConfigMacStd") Then
                                    FichierMarque = item.Name
                                End If
                            End If
                        Next

                        If Not (FichierMarque = "NULL1") Then
                            If Not IO.File.Exists(CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & FichierMarque) Then
                                'supp anciens fichiers avant le téléchargmnt
                                For Each foundFile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    IO.File.Delete(foundFile)
                                Next
                                MonFTP.Download("/MARQUES/" & FichierMarque, CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & FichierMarque)
                            End If
                        End If
                        'on récupère l'ensemble des mib dispo dans le dossier ftp, 
                        Dim ListeMIBV5 As List(Of FtpItem) = MonFTP.GetList("/MIBV5/")
                        'En théorie il n'y a qu'un seul fichier, mais bon
                        For Each item In ListeMIBV5
                            ' There is no Exit For, so when several .xml files are listed the last
                            ' one wins.
                            If item.Name.Contains(".xml") Then
                                FichierMIBV5 = item.Name
                            End If
                        Next
                        If Not (FichierMIBV5 = "NULL1") Then
                            If Not IO.File.Exists(CheminAppData & "\ZalbeTra\Geneva\MIBV5\" & FichierMIBV5) Then
                                'supp anciens fichiers avant le téléchargmnt
                                For Each foundFile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\MIBV5\", FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                                    IO.File.Delete(foundFile)
                                Next
                                MonFTP.Download("/MIBV5/" & FichierMIBV5, CheminAppData & "\ZalbeTra\Geneva\MIBV5\" & FichierMIBV5)
                                Me.Invoke(New DelegateModifVersionMib(AddressOf InvokeModifVersionMib), New Object() {FichierMIBV5.Split(".").GetValue(0).ToString})
                            End If
                        End If
                        MonFTP.Close()
                    End Using

                End If
                'Création de la liste des marques
                AffichListeMarque()
                ' When no device list exists, one ThreadScanIpAuto work item is queued per last
                ' octet, using the range Load computed before starting this thread.
                If Not (System.IO.File.Exists(Application.CommonAppDataPath & "\Machines\ListeMachines.xml")) Then
                    'lance un scan manuel à partir du chiffre de plage d'adresse IP en cours
                    For i As Integer = ChiffreDebutPlageScan To ChiffreFinPlageScan
                        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf ThreadScanIpAuto, i)
                    Next
                End If
                ' Logged whenever this point is reached, including when both files were already
                ' present and nothing was downloaded.
                erreur("- x0101123 suite changement probable de user, telechargement réussi du fichier contenant les adresses MAC et MIB " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            End If
        Catch ex As Exception
            ' Any failure in either branch, whether in connection, listing, deletion or download,
            ' ends here with its message logged.
            erreur("- Erreur x0101100 impossible de ce connecter au serveur FTP pour récupérer le fichier des adresses MAC ou MIB [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

End Class
