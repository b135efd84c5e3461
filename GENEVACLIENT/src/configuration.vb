' Part of the config form: it walks a device's SNMP tree and uploads the listing, applies settings
' sent in XML files, and saves the device table. The two walk methods send GetNext requests from a
' start OID. Each returned entry is written as "oid;type;value;" to a .txt file under MibGet, the
' file is uploaded over SFTP or FTP depending on MonType, and the local copy is deleted. The walks
' share the KeepGoing field with TimerSecurite. Timer2 is started before each walk and stopped
' after it, so a tick ends a walk that runs too long. The remote-settings method and the add-row
' handler change TableauImp, and EnregistrerListeMachines serializes it to ListeMachines.xml and
' refreshes the test button.
Imports System.Net.Sockets
Imports SnmpSharpNet
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports System.IO
Imports System.Xml.Serialization
Imports System.Net.Dns
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.AccessControl
Imports SearchOption = Microsoft.VisualBasic.FileIO.SearchOption
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.Net.NetworkInformation
Imports System.Security.Principal
Imports System.Xml
Imports Limilabs.FTP.Client
Imports Dart.Ssh
Imports vtfe005

Partial Public Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Private Sub ThreadEnvoiListMIB(ByVal AdresseIp As Object)
        Dim ObjSnmpVersion As SnmpVersion
        Dim sw2 As StreamWriter
        Try
            Dim AdresseSnmp As String
            Dim VersionSnmp As String

            Dim AdresseIpStr As String = CStr(AdresseIp)
            ' A string without ";" makes GetValue(1) throw. The Catch then logs error x0155 and
            ' resets the state.
            AdresseSnmp = AdresseIpStr.Split(";").GetValue(0).ToString
            VersionSnmp = AdresseIpStr.Split(";").GetValue(1).ToString
            ' "v1", "v2" and "v3" map to their SNMP versions. Any other text, including an empty
            ' string, falls back to Ver2.
            Select Case VersionSnmp
                Case "v2"
                    ObjSnmpVersion = SnmpVersion.Ver2
                Case "v1"
                    ObjSnmpVersion = SnmpVersion.Ver1
                Case "v3"
                    ObjSnmpVersion = SnmpVersion.Ver3
                Case Else
                    ObjSnmpVersion = SnmpVersion.Ver2
            End Select

            Dim ping As System.Net.NetworkInformation.Ping = New System.Net.NetworkInformation.Ping()
            ' Ping.Send waits up to 5000 ms. Any status other than Success skips the walk and the
            ' upload, and only execution is reset below.
            Dim reply As System.Net.NetworkInformation.PingReply = ping.Send(AdresseSnmp, 5000)
            If reply.Status = System.Net.NetworkInformation.IPStatus.Success Then
                'Envoyer un listing des OID
                Dim rnd As New Random
                Dim NbRandom As Integer = 0
                NbRandom = rnd.Next(0, 50)

                Dim NbMibsEnvoyés As Integer = 0

                Dim NomFichierList_MIB As String
                Dim Communaute As String = "public"
                Dim result As Dictionary(Of Oid, AsnType)
                ' OID "1" is both the first GetNext target and the root. The first returned OID
                ' outside the subtree under it ends the walk.
                Dim oid As New Oid("1")

                ' Send request for all values to start with OID 1
                Dim definitelyLastOid As Oid

                ' Holds the last OID received. Each request asks for the successor of this value,
                ' so the walk moves forward one entry per request.
                definitelyLastOid = oid
                ' KeepGoing is shared with TimerSecurite: either the loop below or a Timer2 tick
                ' can set it to False.
                KeepGoing = True

                Dim agent2 As New SimpleSnmp(AdresseSnmp, Communaute)

                ' Returns before the timer starts or the file is created, so there is nothing to
                ' close. execution is cleared here because Exit Sub skips the reset at the end.
                If Not agent2.Valid Then
                    execution = False
                    If Me.WindowState <> FormWindowState.Minimized Then
                        AfficheErreur = "Transmission des données MIB: NG"
                        Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                    End If
                    Exit Sub
                End If
                ' The safety timer starts before the loop, so a device that keeps answering cannot
                ' hold the thread for ever.
                Invoke(New DelegateActivTimer2(AddressOf InvokeActivTimer2))
                ' The name is built from month, day, two-digit year, 24-hour time and the random
                ' number, and ends in .txt.
                NomFichierList_MIB = "List_MIB_" & Date.Now.ToString("M-dd-yy-Hmmss") & NbRandom.ToString & ".txt"
                sw2 = New StreamWriter(CheminAppData & "\ZalbeTra\Geneva\MibGet\" & NomFichierList_MIB)

                ' For each reply, every entry still under the root is counted, written and becomes
                ' the next start point. An entry outside the root, or a null reply, stops the
                ' loop.
                While KeepGoing
                    result = agent2.GetNext(ObjSnmpVersion, New String() {definitelyLastOid.ToString()})
                    If result IsNot Nothing Then
                        For Each kvp As KeyValuePair(Of Oid, AsnType) In result
                            If oid.IsRootOf(kvp.Key) Then
                                NbMibsEnvoyés = NbMibsEnvoyés + 1
                                sw2.WriteLine(kvp.Key.ToString & ";" & SnmpConstants.GetTypeName(kvp.Value.Type) & ";" & kvp.Value.ToString & ";")
                                definitelyLastOid = kvp.Key
                            Else
                                KeepGoing = False
                            End If
                        Next
                    Else
                        KeepGoing = False
                    End If

                    ' The cap is checked once per request, so the walk stops on the first request
                    ' that takes the count past 3700.
                    If NbMibsEnvoyés > 3700 Then
                        KeepGoing = False
                    End If
                End While

                ' The writer is closed before the upload, so the data is flushed and the file is
                ' no longer held open when it is sent.
                sw2.Close()
                Me.Invoke(New DelegateStopTimer2(AddressOf InvokeStopTimer2))
                'Envoyer le fichier par FTP
                If MonType = "SFTP" Then
                    Dim conn As Sftp = MaConnectionSFTP.Connection
                    ' The Using block disposes the object returned by MaConnectionSFTP.Connection
                    ' when the block ends, after the explicit Close.
                    Using conn
                        If conn.State = ConnectionState.Connected Then
                            conn.Put(CheminAppData & "\ZalbeTra\Geneva\MibGet\" & NomFichierList_MIB, "MIB_INCONNUS/" & NomFichierList_MIB, CopyMode.Overwrite)
                            conn.Close()
                            ' AfficheErreur keeps the outcome text until it is shown after the
                            ' local file is deleted.
                            AfficheErreur = "Transmission des données MIB: OK"
                        Else
                            AfficheErreur = "Transmission des données MIB: NG"

                            erreur("- Erreur x0141 connexion sftp impossible " & Date.Now.ToString("dd-MM-yyyy H:mm:ss"))
                        End If
                    End Using
                Else
                    Dim conn As Ftp = MaConnectionFTP.Connexion
                    Using conn
                        If conn.Connected Then
                            conn.Upload("/MIB_INCONNUS/" & NomFichierList_MIB, CheminAppData & "\ZalbeTra\Geneva\MibGet\" & NomFichierList_MIB)
                            conn.Close()
                            AfficheErreur = "Transmission des données MIB: OK"
                        Else
                            AfficheErreur = "Transmission des données MIB: NG"
                            erreur("- Erreur x0142 connexion ftp impossible " & Date.Now.ToString("dd-MM-yyyy H:mm:ss"))
                        End If
                    End Using
                End If
                ' Reached after either branch, so the local listing is deleted whether the upload
                ' happened or not.
                File.Delete(CheminAppData & "\ZalbeTra\Geneva\MibGet\" & NomFichierList_MIB)
                If Me.WindowState <> FormWindowState.Minimized Then
                    Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                End If

            End If
            ' Reset on every path that ends without an exception, including a failed ping.
            execution = False

        Catch ex As Exception

            ' The writer is closed only if it was created. The timer stop is sent even when the
            ' failure happened before the timer started.
            If sw2 IsNot Nothing Then sw2.Close()
            execution = False
            Me.Invoke(New DelegateStopTimer2(AddressOf InvokeStopTimer2))
            If Me.WindowState <> FormWindowState.Minimized Then
                AfficheErreur = "Transmission des données MIB: NG"
                Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
            End If
            ' The error is logged whether or not the window is minimized. Only the on-screen
            ' message depends on the window state.
            erreur("- Erreur x0155 transmission des mib d'une machine qui n'existe pas dans la base " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub
    ''' <summary>
    ''' Applies customer, device and option settings from an XML file. A value of "Null" in any
    ''' attribute means the setting was not supplied. Started on a worker thread, it runs on the
    ''' UI thread, since it changes the window's controls.
    ''' </summary>
    Private Sub ThreadModifNomCliDistance(ByVal file As String)
        ' Invoke blocks until the UI-thread call, with the same file path, has run the body. The
        ' worker's own call then returns at once.
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf ThreadModifNomCliDistance), file)
            Exit Sub
        End If
        Dim xCodeCli, xVilleCli, xmailCli, xParmCrypted, xParamScan, xParamAnonyme, xIpAdressemachine, xlocalisationMachine, xmodelemachine As String
        Try
            ' Each value starts as "Null", the "not supplied" marker, until an element with the
            ' expected shape replaces it.
            xCodeCli = "Null"
            xVilleCli = "Null"
            xmailCli = "Null"
            xParmCrypted = "Null"
            xParamScan = "Null"
            xParamAnonyme = "Null"
            xIpAdressemachine = "Null"
            xlocalisationMachine = "Null"
            xmodelemachine = "Null"
            Dim fileInfo As New FileInfo(file)

            ' The length test is on the file passed in, not on myfile. It runs only when temp3
            ' holds at least one .xml file. An empty passed file is then deleted without being
            ' parsed.
            For Each myfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp3", SearchOption.SearchTopLevelOnly, "*.xml")
                If fileInfo.Length = 0 Then
                    My.Computer.FileSystem.DeleteFile(file, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                    Exit Sub
                End If
            Next

            Dim doc As New XmlDocument
            ' Malformed XML throws here. The Catch logs x01552, and the file stays in place
            ' because the delete at the end is never reached.
            doc.Load(file)

            ' Only a single Client element with exactly three attributes is used. Attributes are
            ' read by position (code, city, mail), so their order matters, not their names.
            Dim elemList As XmlNodeList = doc.DocumentElement.GetElementsByTagName("Client")
            If elemList.Count = 1 Then
                If elemList.Item(0).Attributes.Count = 3 Then
                    xCodeCli = elemList.Item(0).Attributes.Item(0).Value
                    xVilleCli = elemList.Item(0).Attributes.Item(1).Value
                    xmailCli = elemList.Item(0).Attributes.Item(2).Value

                    'Traitement ville cli
                    If CleanText(xVilleCli) <> ParamVilleCli And xVilleCli <> "Null" And xVilleCli <> "" Then
                        ParamVilleCli = CleanText(xVilleCli)
                        VilleCli.Text = ParamVilleCli
                        VilleCliChange = ParamVilleCli
                        VilleCli.Tag = ParamVilleCli
                    End If

                    'Traitement Mail
                    If xmailCli <> ParamMailCli And xmailCli <> "Null" Then
                        ParamMailCli = xmailCli
                        MailClient.Text = ParamMailCli
                        MailCliChange = ParamMailCli
                        MailClient.Tag = ParamMailCli
                    End If

                    'Traitement code client
                    If CleanText(xCodeCli) <> ParamCodeCli And xCodeCli <> "Null" And xCodeCli <> "" Then
                        ParamCodeCli = CleanText(xCodeCli)
                        CodeCli.Text = ParamCodeCli
                        CodeCliChange = ParamCodeCli
                        CodeCli.Tag = ParamCodeCli
                        ' A new client code is also written through Crypto.DirectEncrypt to the
                        ' file that SearchFileName finds in the ID folder.
                        Crypto.DirectEncrypt(SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True), ParamCodeCli)
                    End If
                End If
            End If


            ' A single Machine element with three positional attributes (IP, location, model)
            ' updates the TableauImp row whose IPAdresse cell equals the IP.
            elemList = doc.DocumentElement.GetElementsByTagName("Machine")
            If elemList.Count = 1 Then
                If elemList.Item(0).Attributes.Count = 3 Then
                    xIpAdressemachine = elemList.Item(0).Attributes.Item(0).Value
                    xlocalisationMachine = elemList.Item(0).Attributes.Item(1).Value
                    xmodelemachine = elemList.Item(0).Attributes.Item(2).Value

                    'Traitement de la localisation
                    If xIpAdressemachine <> "Null" And xIpAdressemachine <> "" Then
                        If xIpAdressemachine.Contains(".") Then
                            For Each X As Node In TableauImp.Nodes
                                If X.Cells.GetByColumnName("IPAdresse").Text = xIpAdressemachine Then
                                    ' An empty location is accepted and clears the cell. An empty
                                    ' model is rejected, so the model cell keeps its value.
                                    If CleanText(xlocalisationMachine) <> X.Cells.GetByColumnName("Localisation").Text And xlocalisationMachine <> "Null" Then
                                        X.Cells.GetByColumnName("Localisation").Text = CleanText(xlocalisationMachine)
                                    End If
                                    If xmodelemachine <> X.Cells.GetByColumnName("Modele").Text And xmodelemachine <> "Null" And xmodelemachine <> "" Then
                                        X.Cells.GetByColumnName("Modele").Text = xmodelemachine
                                    End If
                                End If
                            Next

                            ' The device list is saved after any IP that contains a ".", even when
                            ' no row matched.
                            EnregistrerListeMachines()
                        End If
                    End If
                End If
            End If


            ' A single Parametre element gives three positional flags: encryption, auto scan,
            ' anonymous mode. Each must be numeric. "1" turns the option on, and any other number
            ' such as "0" or "2" turns it off.
            elemList = doc.DocumentElement.GetElementsByTagName("Parametre")
            If elemList.Count = 1 Then
                If elemList.Item(0).Attributes.Count = 3 Then
                    xParmCrypted = elemList.Item(0).Attributes.Item(0).Value
                    xParamScan = elemList.Item(0).Attributes.Item(1).Value
                    xParamAnonyme = elemList.Item(0).Attributes.Item(2).Value


                    'Traitement du cryptage
                    If xParmCrypted <> ParamCrypted And xParmCrypted <> "Null" Then
                        If IsNumeric(xParmCrypted) Then
                            ' The handler is detached while the value is set, so applying a
                            ' received value does not run CheckCrypt_ValueChanged.
                            RemoveHandler CheckCrypt.ValueChanged, AddressOf CheckCrypt_ValueChanged
                            ParamCrypted = xParmCrypted
                            If ParamCrypted = 1 Then
                                CheckCrypt.Value = True
                            Else
                                CheckCrypt.Value = False
                            End If
                            AddHandler CheckCrypt.ValueChanged, AddressOf CheckCrypt_ValueChanged
                        End If
                    End If

                    'Traitement du scan automatique
                    If xParamScan <> ParamAutoScan And xParamScan <> "Null" Then
                        ' Unlike the two other flags, no handler is detached around this
                        ' assignment.
                        If IsNumeric(xParamScan) Then
                            ParamAutoScan = xParamScan
                            If ParamAutoScan = 1 Then
                                AutoScanCkeck.CheckState = CheckState.Checked
                            Else
                                AutoScanCkeck.CheckState = CheckState.Unchecked
                            End If
                        End If
                    End If

                    'Traitement Anonyme

                    If xParamAnonyme <> ParamAnonyme And xParamAnonyme <> "Null" Then
                        If IsNumeric(xParamAnonyme) Then
                            RemoveHandler MdeAnonyme.ValueChanged, AddressOf MdeAnonyme_ValueChanged
                            ParamAnonyme = xParamAnonyme
                            If ParamAnonyme = 1 Then
                                MdeAnonyme.Value = True
                            Else
                                MdeAnonyme.Value = False
                            End If
                            AddHandler MdeAnonyme.ValueChanged, AddressOf MdeAnonyme_ValueChanged

                        End If
                    End If
                End If
            End If

            ' Parameters are saved and the XML deleted whether or not any element matched, so each
            ' file is applied at most once.
            EnregistrerListeParametres()
            My.Computer.FileSystem.DeleteFile(file, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)

        Catch ex As Exception
            erreur("- Erreur x01552 modification a distance du nom du client [" & ex.Message & "] " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub
    ''' <summary>
    ''' Reads a request XML, walks the device it names and uploads the listing to MIB_RECUP_MANUEL.
    ''' Every rejected request deletes the file, so it is not retried.
    ''' </summary>
    Private Sub ThreadEnvoiListMIBManuel(ByVal fileToRecupMib As String)
        Dim sw2 As StreamWriter
        Try
            Dim AdresseSnmp As String = "Null"
            Dim VersionSnmp As String = "v2"
            Dim CommunauteSnmp As String = "public"
            Dim OidDepart As String = "1"

            Dim fileInfo As New FileInfo(fileToRecupMib)
            ' Old .xml files in MibGet are removed first. The listings use .txt, so they are not
            ' affected.
            For Each myfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\MibGet", SearchOption.SearchTopLevelOnly, "*.xml")
                My.Computer.FileSystem.DeleteFile(myfile, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
            Next

            For Each myfile As String In My.Computer.FileSystem.GetFiles(CheminAppData & "\ZalbeTra\Geneva\temp2", SearchOption.SearchTopLevelOnly, "*.xml")
                ' As in the remote-settings method, the length test is on the request file. It
                ' only runs when temp2 contains an .xml file.
                If fileInfo.Length = 0 Then
                    My.Computer.FileSystem.DeleteFile(fileToRecupMib, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                    Exit Sub
                End If
            Next
            Dim doc As New XmlDocument
            doc.Load(fileToRecupMib)
            Dim elemList As XmlNodeList = doc.DocumentElement.GetElementsByTagName("Machine")
            If elemList.Count <> 1 Then
                My.Computer.FileSystem.DeleteFile(fileToRecupMib, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                Exit Sub
            Else
                ' Exactly five attributes are required. Position 0 is the address, 2 the start
                ' OID, 3 the version and 4 the community. Position 1 is not read.
                If elemList.Item(0).Attributes.Count = 5 Then
                    AdresseSnmp = elemList.Item(0).Attributes.Item(0).Value
                    OidDepart = elemList.Item(0).Attributes.Item(2).Value
                    VersionSnmp = elemList.Item(0).Attributes.Item(3).Value
                    CommunauteSnmp = elemList.Item(0).Attributes.Item(4).Value
                Else
                    My.Computer.FileSystem.DeleteFile(fileToRecupMib, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                    Exit Sub
                End If
            End If
            ' For a String, "= Nothing" matches the empty string too. An address of "0" is also
            ' rejected.
            If AdresseSnmp = "" Or AdresseSnmp = "0" Or AdresseSnmp = Nothing Then
                My.Computer.FileSystem.DeleteFile(fileToRecupMib, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                Exit Sub
            End If

            ' An address without a "." is treated as invalid and the request is dropped.
            If AdresseSnmp.Contains(".") = False Then
                My.Computer.FileSystem.DeleteFile(fileToRecupMib, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                Exit Sub
            End If

            ' The keyword "default" stands for the same values the automatic walk uses: OID 1,
            ' community "public", version v2.
            If OidDepart = "default" Then
                OidDepart = "1"
            End If
            If CommunauteSnmp = "default" Then
                CommunauteSnmp = "public"
            End If

            Dim ObjSnmpVersion As SnmpVersion = SnmpVersion.Ver2

            If VersionSnmp = "default" Then
                ObjSnmpVersion = SnmpVersion.Ver2
            Else
                Select Case VersionSnmp
                    Case "v2"
                        ObjSnmpVersion = SnmpVersion.Ver2
                    Case "v1"
                        ObjSnmpVersion = SnmpVersion.Ver1
                    Case "v3"
                        ObjSnmpVersion = SnmpVersion.Ver3
                    Case Else
                        ObjSnmpVersion = SnmpVersion.Ver2
                End Select
            End If


            Dim ping As System.Net.NetworkInformation.Ping = New System.Net.NetworkInformation.Ping()
            Dim reply As System.Net.NetworkInformation.PingReply = ping.Send(AdresseSnmp, 5000)
            If reply.Status = System.Net.NetworkInformation.IPStatus.Success Then

                'Envoyer un listing des OID
                Dim NbMibsEnvoyés As Integer = 0

                Dim Nomfichier As String
                Dim result As Dictionary(Of Oid, AsnType)
                ' The start OID is also the root. For a start of "1.3.6", the walk ends at the
                ' first returned OID that does not begin with 1.3.6. A subtree with no entries
                ' still produces an empty file, which is uploaded.
                Dim oid As New Oid(OidDepart)
                Dim StartNext As Oid = oid

                KeepGoing = True

                Dim agent2 As New SimpleSnmp(AdresseSnmp, CommunauteSnmp)
                ' Returns before the timer starts or a listing file is created. Only the request
                ' file is deleted.
                If Not agent2.Valid Then
                    My.Computer.FileSystem.DeleteFile(fileToRecupMib, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
                    Exit Sub
                End If

                Invoke(New DelegateActivTimer2(AddressOf InvokeActivTimer2))
                ' Unlike the automatic walk, no random number is added, so two manual walks in the
                ' same second produce the same name.
                Nomfichier = "List_MIB_" & Date.Now.ToString("M-dd-yy-Hmmss") & ".txt"
                sw2 = New StreamWriter(CheminAppData & "\ZalbeTra\Geneva\MibGet\" & Nomfichier)

                While KeepGoing
                    result = agent2.GetNext(ObjSnmpVersion, New String() {StartNext.ToString()})
                    If result IsNot Nothing Then
                        For Each kvp As KeyValuePair(Of Oid, AsnType) In result
                            If oid.IsRootOf(kvp.Key) Then
                                NbMibsEnvoyés = NbMibsEnvoyés + 1
                                sw2.WriteLine(kvp.Key.ToString & ";" & SnmpConstants.GetTypeName(kvp.Value.Type) & ";" & kvp.Value.ToString & ";")
                                StartNext = kvp.Key
                            Else
                                KeepGoing = False
                            End If
                        Next
                    Else
                        KeepGoing = False
                    End If

                    ' The manual walk stops past 3500 entries, a lower cap than the automatic
                    ' walk's 3700.
                    If NbMibsEnvoyés > 3500 Then
                        KeepGoing = False
                    End If
                End While

                sw2.Close()
                Me.Invoke(New DelegateStopTimer2(AddressOf InvokeStopTimer2))
                'Envoyer le fichier par FTP
                If MonType = "SFTP" Then
                    Dim conn As Sftp = MaConnectionSFTP.Connection
                    Using conn
                        ' No on-screen message is set on this path. A failed connection is only
                        ' logged.
                        If conn.State = ConnectionState.Connected Then
                            conn.Put(CheminAppData & "\ZalbeTra\Geneva\MibGet\" & Nomfichier, "MIB_RECUP_MANUEL/" & Nomfichier, CopyMode.Overwrite)
                            conn.Close()
                        Else
                            erreur("- Erreur x0141 connexion sftp impossible " & Date.Now.ToString("dd-MM-yyyy H:mm:ss"))
                        End If
                    End Using
                Else
                    Dim conn As Ftp = MaConnectionFTP.Connexion
                    Using conn
                        If conn.Connected Then
                            conn.Upload("/MIB_RECUP_MANUEL/" & Nomfichier, CheminAppData & "\ZalbeTra\Geneva\MibGet\" & Nomfichier)
                            conn.Close()
                        Else
                            erreur("- Erreur x0142 connexion ftp impossible " & Date.Now.ToString("dd-MM-yyyy H:mm:ss"))
                        End If
                    End Using
                End If
                ' The listing and the request are both removed after the upload attempt. A failed
                ' ping below removes only the request, since no listing exists.
                File.Delete(CheminAppData & "\ZalbeTra\Geneva\MibGet\" & Nomfichier)
                My.Computer.FileSystem.DeleteFile(fileToRecupMib, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
            Else
                My.Computer.FileSystem.DeleteFile(fileToRecupMib, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently, FileIO.UICancelOption.DoNothing)
            End If
        Catch ex As Exception
            ' The request file is not deleted here, so it stays in temp2 after an exception. The
            ' execution flag is not touched on this path.
            If sw2 IsNot Nothing Then sw2.Close()
            Me.Invoke(New DelegateStopTimer2(AddressOf InvokeStopTimer2))
            erreur("- Erreur x01551 transmission a distance des mib d'une machine [" & ex.Message & "] " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub
    ''' <summary>
    ''' Setting KeepGoing to False ends a walk only between requests. A GetNext already in progress
    ''' is not interrupted.
    ''' </summary>
    Private Sub TimerSecurite(sender As Object, e As EventArgs) Handles Timer2.Tick
        KeepGoing = False
    End Sub


    'Fonction standard de création de TableauImp
    Private Function StructureTableauImp(ByVal IpX As String, ByVal MacX As String, ByVal ModelX As String, ByVal LocalisationX As String, ByVal CommunauteX As String, ByVal MethodeX As String, ByVal DernierContactX As String, ByVal SnmpTypeX As String, ByVal MarqueX As String) As Node
        ' The node text is the IP. The cells follow in this order: MAC, model, location,
        ' community, method, last contact, SNMP type and brand. The order must match TableauImp's
        ' columns, because other methods read the cells by column name.
        Dim NodeReturn As New Node(IpX)
        NodeReturn.Cells.Add(New Cell(MacX))
        NodeReturn.Cells.Add(New Cell(ModelX))
        NodeReturn.Cells.Add(New Cell(LocalisationX))
        NodeReturn.Cells.Add(New Cell(CommunauteX))
        NodeReturn.Cells.Add(New Cell(MethodeX))
        NodeReturn.Cells.Add(New Cell(DernierContactX))
        NodeReturn.Cells.Add(New Cell(SnmpTypeX))
        NodeReturn.Cells.Add(New Cell(MarqueX))

        Return NodeReturn

    End Function

    'Fonction standard de création d'une ligne du tableau des marques
    Private Function StructureTableauMarques(ByVal MarqueX As String, ByVal Check As String) As Node
        ' Only the exact string "True" checks the box ("true" leaves it unchecked). The Tag keeps
        ' the original string. The row can be neither edited nor selected; only its checkbox is
        ' used.
        Dim NodeReturn As New Node(MarqueX)
        NodeReturn.Editable = False
        NodeReturn.Selectable = False
        NodeReturn.CheckBoxVisible = True
        NodeReturn.Tag = Check
        If Check = "True" Then
            NodeReturn.CheckState = CheckState.Checked
        Else
            NodeReturn.CheckState = CheckState.Unchecked
        End If
        Return NodeReturn
    End Function

    'Procedure pour enregistrer la liste des équipements
    Private Sub EnregistrerListeMachines()
        Try
            ' ExecEnCours stays True while the file is written and is reset on both the success
            ' path and the failure path.
            ExecEnCours = True
            Dim xMachines As New List(Of Machines)

            For Each N As Node In TableauImp.Nodes
                ' Each row becomes a Machines object built from its nine named cells, passed in
                ' the same order as the StructureTableauImp arguments.
                xMachines.Add(New Machines(N.Cells.GetByColumnName("IPAdresse").Text,
                                           N.Cells.GetByColumnName("MacAdresse").Text,
                                           N.Cells.GetByColumnName("Modele").Text,
                                           N.Cells.GetByColumnName("Localisation").Text,
                                           N.Cells.GetByColumnName("Communaute").Text,
                                           N.Cells.GetByColumnName("MethodeAjout").Text,
                                           N.Cells.GetByColumnName("DateDernierContact").Text,
                                           N.Cells.GetByColumnName("SnmpTypeUse").Text,
                                           N.Cells.GetByColumnName("MarqueUse").Text))
            Next

            ' File.Create replaces any earlier list. A missing Machines folder makes it throw, and
            ' the Catch logs error x0201225.
            Dim file2 As System.IO.FileStream = File.Create(Application.CommonAppDataPath & "\Machines\ListeMachines.xml")
            Dim writer As New XmlSerializer(GetType(List(Of Machines)))
            writer.Serialize(file2, xMachines)
            file2.Close()
            ExecEnCours = False
            ' Invoke is used because this method is also called from the scan and report
            ' threads.
            Invoke(New DelegateActiveBoutonTest(AddressOf InvokeActiveBoutonTest))
        Catch ex As Exception
            ExecEnCours = False
            erreur("- Erreur x0201225 enregistrement de la liste des machines [" & ex.Message & "]" & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    Public Sub InvokeActiveBoutonTest()
        ' The test button is enabled only when the table has at least one row.
        If TableauImp.Nodes.Count > 0 Then
            TestEnvDonnees.Enabled = True
        Else
            TestEnvDonnees.Enabled = False
        End If
    End Sub

    Private Sub AjouterIP_Click(sender As Object, e As EventArgs) Handles AjouterIP.Click
        ' New rows start with an empty IP and location, "###" placeholders, community "public",
        ' method "Manuel", SNMP v2 and brand "Null".
        Dim i As Integer = TableauImp.Nodes.Add(StructureTableauImp("", "###", "###", "", "public", "Manuel", "###", "v2", "Null"))
        TableauImp.Nodes(i).ContextMenu = ClicDroit2
        ' The first column is made editable so the IP can be typed into the new row.
        TableauImp.Columns(0).Editable = True
        ' Add appends the row, so the last node is the one just added, and editing starts on its
        ' first cell.
        TableauImp.Nodes(TableauImp.Nodes.Count - 1).BeginEdit(0, IpLocale)
    End Sub
End Class
