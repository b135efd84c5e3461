' Handles the config form's buttons, timers, tray icon and closing, which together save the
' client's connection settings, test the server link and start the background transfers.
' Valider_Click stores the settings, sets ParamCleRegistreDem to "True" and starts the hourly
' Timer1. Each tick then uploads the previous month's log files, may queue an IP scan, and starts
' a MIB retrieval thread. MonType chooses SFTP or FTP in every transfer path. Worker threads
' report back to the form through InvokeErreur via Invoke. The execution flag stops a second
' manual check and ExecEnCours blocks closing; TimerCheck clears both.
Imports System.Text.Encoding
Imports System.Text.ASCIIEncoding
Imports Dart.Ssh
Imports System.Threading
Imports System.Xml
Imports System.IO
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Limilabs.FTP.Client
Imports DevComponents.DotNetBar.Controls
Imports System.ComponentModel
Imports System.Linq
Imports System.Runtime.InteropServices


Partial Public Class config

    Inherits MetroAppForm
    ' déclaration variable globale (plage d'adresse pour le scan auto des adresses ips)

    Public Sub AffichListeMarque() ' procédure pour initialiser la liste des marques de photocopieur afin si besoin de publier ses propres javascript pour les photocopieurs autres que xerox et kyocra
        ' Fills the ListeMarques tree from the brand XML file found by SearchFileName, one node
        ' per brand element, with the element's activation value.
        dim fichierMarques as string
        Dim MarqueActivee as String
        try
            
            fichierMarques = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MARQUES\",True)
            ' Default activation value; it is replaced by each element's first attribute before
            ' any node is added.
            MarqueActivee = "True"
           
            ' When no brand file is found the tree is simply left unchanged.
            If System.IO.File.Exists(fichierMarques) Then
                dim docxml As New XmlDocument
                docxml.Load(fichierMarques)
                        
                        
                ' The document's direct children are the declaration and the root element, so the
                ' inner loop effectively walks the root's children, the brand elements.
                For Each listeMarqueModele As XmlNode In docxml.ChildNodes
                    For Each Marque As XmlNode In listeMarqueModele.ChildNodes
                        ' Comment nodes carry no attributes, so reading Attributes.Item(0) on them
                        ' would fail; they are skipped here.
                        If Marque.Name <> "#comment" Then
                            ' The first attribute, whatever its name, is taken as the activation
                            ' flag; an element with no attribute makes this line throw, ending the
                            ' loop in the Catch with the brands read so far already shown.
                            MarqueActivee = Marque.Attributes.Item(0).Value
                            ListeMarques.Nodes.Add(StructureTableauMarques(Marque.Name, MarqueActivee))
                        End If
                    Next
                Next
                        
                            
            End If
        Catch ex As Exception
            ' Any failure while reading or parsing the file is only logged with code x070; no
            ' message box is shown.
            erreur("- Erreur x070 impossible d'afficher la liste des marques disponible " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' Enables Timer1 if it is off and clears the execution and ExecEnCours flags, so a later
    ''' manual check or a close can proceed; the Object parameter fits a thread-timer callback
    ''' signature.
    ''' </summary>
    Private Sub TimerCheck(ByVal state As Object)
        ' fonction timer pour envoyer les fichiers logs à la fin du mois
        If Timer1.Enabled = False Then
            Timer1.Enabled = True
            ' 3600000 ms is one hour, so Timer1_Tick runs hourly.
            Timer1.Interval = 3600000
            Timer1.Start()
        End If
        If execution = True Then
            execution = False
        End If
        If ExecEnCours = True Then
            ExecEnCours = False
        End If
    End Sub
        
    ''' <summary>
    ''' Runs each hour: once per calendar month it sends last month's log files and may start an IP
    ''' scan; on every tick, once the settings were validated, it starts a MIB retrieval thread in
    ''' "auto" mode.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object,
                            ByVal e As System.EventArgs) _
        Handles Timer1.Tick
        Dim MonFtp As Ftp
        Dim mySftp As Sftp
        Try
            ' ParamMois holds the month number as text; the first tick in a new month sees a
            ' different value, for example "5" stored and month 6 now, and enters the monthly
            ' block.
            If ParamMois <> DateTime.Now.Month.ToString Then ' on envoi les rapports MAC tous les mois auto
                    
                ParamMois = DateTime.Now.Month.ToString
                ' The new month is saved before uploading, so a failure in the upload below still
                ' stops the block from running again on the next tick this month.
                EnregistrerListeParametres()
                Dim logFileIsPresent As Boolean = False
                Dim logFileModelIsPresent As Boolean = False
                ' AddMonths(-1) targets the previous month with its year, so in January the name
                ' uses December of the year before, formatted "M-yyyy" without a leading zero.
                If System.IO.File.Exists(CheminAppData & "\ZalbeTra\Geneva\log\LogFile" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & ".txt") Then
                    logFileIsPresent = True
                End If
                If System.IO.File.Exists(CheminAppData & "\ZalbeTra\Geneva\logModelsManquant\LogFileModel" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & ".txt") Then
                    logFileModelIsPresent = True
                End If
                        
                ' Any MonType other than "SFTP" takes the FTP branch below.
                If MonType = "SFTP" Then
                    mySftp = MaConnectionSFTP.Connection
                    ' The Using block disposes the connection object when it ends, so that object
                    ' cannot be reused after this block.
                    Using mySftp
                        ' Files are sent only when the connection State equals 3; otherwise error
                        ' x0141 is logged and nothing is uploaded.
                        If mySftp.State = 3 Then
                            If logFileIsPresent = True Then
                                ' The remote name gets the client code appended, so each client's
                                ' logs stay apart in the shared /LOG folder.
                                mySftp.Put(CheminAppData & "\ZalbeTra\Geneva\log\LogFile" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & ".txt", "/LOG/LogFile" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & "_" & CodeCli.Text & ".txt")
                            End If
                            If logFileModelIsPresent = True Then
                                mySftp.Put(CheminAppData & "\ZalbeTra\Geneva\logModelsManquant\LogFileModel" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & ".txt", "/LOG_MODELS/LogFileModel" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & "_" & CodeCli.Text & ".txt")
                            End If
                                    
                            ' fermer la connexion pour pas bloqué une licence et s'en resservir
                            mySftp.Close()
                        Else
                            erreur("- Erreur x0141 connexion sftp impossible " & Date.Now.ToString("dd-MM-yyyy H:mm:ss"))
                        End If
                    End Using
                Else
                    MonFtp = MaConnectionFTP.Connexion
                    Using MonFtp
                        If MonFtp.Connected Then
                            If logFileIsPresent = True Then
                                ' Limilabs Upload takes the remote path first and the local file
                                ' second, the reverse of the Dart Put call above.
                                MonFtp.Upload("/LOG/LogFile" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & "_" & CodeCli.Text & ".txt", CheminAppData & "\ZalbeTra\Geneva\log\LogFile" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & ".txt")

                            End If
                            If logFileModelIsPresent = True Then
                                MonFtp.Upload("/LOG_MODELS/LogFileModel" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & "_" & CodeCli.Text & ".txt", CheminAppData & "\ZalbeTra\Geneva\logModelsManquant\LogFileModel" & DateTime.Now.AddMonths(-1).ToString("M-yyyy") & ".txt")

                            End If
                                    
                                    
                            MonFtp.Close()
                        Else
                            erreur("- Erreur x0142 connexion ftp impossible " & Date.Now.ToString("dd-MM-yyyy H:mm:ss"))
                        End If
                    End Using
                End If

                ' Saved a second time after the transfers, with the same month value as before.
                ParamMois = DateTime.Now.Month.ToString
                EnregistrerListeParametres()

                ' The scan runs only in the monthly block, and only when the automatic scan box is
                ' checked.
                If AutoScanCkeck.CheckState = CheckState.Checked Then
                    For i = ChiffreDebutPlageScan To ChiffreFinPlageScan
                        ' Each address number from ChiffreDebutPlageScan to ChiffreFinPlageScan is
                        ' passed as the work item's state, so concurrent scans do not share a
                        ' counter variable.
                        ThreadPool.QueueUserWorkItem(AddressOf ThreadScanIpAuto, i) ' sans transmettre le paramettre en var globale..
                    Next
                End If
            End If
            ' rajout du thread FTP
            If ParamCleRegistreDem = "True" Then
            
                ' Set to "True" only by Valider_Click, so MIB retrieval starts on ticks only after
                ' settings have been saved once in this form.
                If MonType = "SFTP" Then
                    Dim ThreadRecup As New System.Threading.Thread(AddressOf threadRecupNewMibSFTP)
                    ' A new thread is started on every tick, whether or not the previous retrieval
                    ' has finished.
                    ThreadRecup.Start("auto")
                Else 
                    Dim ThreadRecup As New System.Threading.Thread(AddressOf threadRecupNewMibFTP)
                    ThreadRecup.Start("auto")
                End If

            End If

        Catch ex As Exception
            ' One Catch covers the whole tick; an upload failure also skips the scan and the MIB
            ' thread for this tick.
            erreur("- Erreur x001 envoi fichier log mensuel [" & ex.Message & "] " & Date.Now.ToString("dd-MM-yyyy H: mm:ss") & Environment.NewLine)
        End Try

    End Sub
    
    ''' <summary>
    ''' Saves the settings and starts the automatic cycle; client code, city and server address must
    ''' all be filled in first.
    ''' </summary>
    Private Sub Valider_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles Valider.Click


        ' mise en route du client

        ' btn valider pour avoir les infos de connexion
        ' evite desenregistrer un client sans enregistrer le nom de la ville voir si on doit le faire pour le nom du client

        Try
            ' `And` evaluates all three tests; an empty field leads to the information message
            ' below.
            If CodeCli.Text <> "" And VilleCli.Text <> "" And IpServ.Text <> "" Then
                Cursor = Cursors.WaitCursor
                'enregistrement des donnée de connexion dans registre windows

                ' enregistrement les point de paramétrage
                ParamCodeCli = CodeCli.Text
                ParamVilleCli = VilleCli.Text
                ParamCleRegistreDem = "True"

                ' Parameters are saved before the timer starts, because Timer1_Tick reads
                ' ParamCleRegistreDem and ParamMois.
                EnregistrerListeParametres()
                
                ' The proxy is saved only when an address was set.
                If ParamProxyAdr <> vbNullString Then EnregistrerProxy()
                
                Dim myFileName = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MARQUES\" ,False)
                ' The brand file is uploaded only if its name contains the client code; the upload
                ' runs on its own thread so the form does not wait on the network.
                If myFileName.Contains(CodeCli.Text)
                    ' infos sur lutilisation dune tache pour démarré un thread 
                    ' les thread permmettent dêtre "independant" du thread principale
                    Dim ThreadAvX As New System.Threading.Thread(AddressOf ThreadUploadFichierListMac)
                    ThreadAvX.Start(myFileName)
                End If
                
                ' Same start sequence as TimerCheck; an already running timer is left as it is.
                If Timer1.Enabled = False Then
                    Timer1.Enabled = True
                    Timer1.Interval = 3600000
                    Timer1.Start()
                End If

                ' Despite its name, this call removes any "Geneva" value from the user's Run key
                ' and then saves the parameters again.
                AjoutCleRegistreDemarage()

                ' copie du fichier des machines enregisttrer dans une machine deja installer

                If TableauImp.Nodes.Count > 0 Then

                    ' The machine list is copied into the save folder only when the tree holds
                    ' printers and the shared copy exists.
                    If System.IO.File.Exists(Application.CommonAppDataPath & "\Machines\ListeMachines.xml") Then
                        If System.IO.File.Exists(CheminAppData & "\ZalbeTra\Geneva\save\ListeMachines.xml") = True Then
                            ' File.Copy without an overwrite flag throws if the target exists, so
                            ' the old copy is deleted first.
                            System.IO.File.Delete(CheminAppData & "\ZalbeTra\Geneva\save\ListeMachines.xml")
                        End If
                        
                        System.IO.File.Copy(Application.CommonAppDataPath & "\Machines\ListeMachines.xml", CheminAppData & "\ZalbeTra\Geneva\save\ListeMachines.xml")

                    End If

                End If
                erreur("- x002D sauvegarde des paramètres ok " & Date.Now.ToString("dd-MM-yyyy H: mm:ss") & Environment.NewLine)
                AfficheErreur = "Enregistrement des paramètres: OK"
                ' Invoke runs InvokeErreur on the form's thread; called from that thread here, it
                ' runs straight away.
                Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                Cursor = Cursors.Default
            Else
                MessageBoxEx.Show(Me, "Vous devez entrer un nom de client pour enregistrer les paramètres", "Information manquante", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception

            ' en cas derreur lors de lantegistrement des parametres de connexions
            Cursor = Cursors.Default
            ' A failure at any step reports NG, even if some settings were already saved.
            AfficheErreur = "Enregistrement des paramètres: NG"
            Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)

            erreur("- Erreur x002 enregistrement des paramètres de connection [" & ex.Message & "]" & Date.Now.ToString("dd-MM-yyyy H: mm:ss") & Environment.NewLine)

        End Try

    End Sub
    ''' <summary>
    ''' Uploads the custom MAC/brand file named by its argument to the MARQUES folder on the server;
    ''' runs on a worker thread started by Valider_Click.
    ''' </summary>
    Private Sub ThreadUploadFichierListMac(ByVal NomFichierMacX)
        ' enregistrement du fichier machinbe dans le dossier pour le FTP
        Try
            ' Thread.Start passes an Object, so the name is turned back into a string here.
            Dim NomFichierMac As String = CStr(NomFichierMacX)
                    
            Dim MonFtp As Ftp
            Dim mySftp As Sftp
            If MonType = "SFTP" Then
                mySftp = MaConnectionSFTP.Connection
                Using mySftp
                    ' As in Timer1_Tick, the upload happens only when State equals 3.
                    If mySftp.State = 3 Then
                        mySftp.Put(CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & NomFichierMac, "MARQUES/" & NomFichierMac)
                               
                        ' fermer la connexion pour pas bloqué une licence et s'en resservir
                        mySftp.Close()
                    Else
                        erreur("- Erreur x0141 connexion sftp impossible " & Date.Now.ToString("dd-MM-yyyy H:mm:ss"))
                    End If
                End Using
            Else
                MonFtp = MaConnectionFTP.Connexion
                Using MonFtp
                    If MonFtp.Connected Then
                        MonFtp.Upload("/MARQUES/" & NomFichierMac, CheminAppData & "\ZalbeTra\Geneva\MARQUES\" & NomFichierMac)
                        ' fermer la connexion
                        MonFtp.Close()
                    Else
                        erreur("- Erreur x0142 connexion ftp impossible " & Date.Now.ToString("dd-MM-yyyy H:mm:ss"))
                    End If
                End Using
            End If

        Catch
                
            ' The bare Catch logs x003 for any failure, including a failed connection setup.
            erreur("- Erreur x003 Upload fichier contenant la liste des Mac personnalisé " & Date.Now.ToString("dd-MM-yyyy H: mm:ss") & Environment.NewLine)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one line to the log box; worker threads must reach it through Invoke, as it touches
    ''' a control.
    ''' </summary>
    Public Sub InvokeErreur(ByVal ErreurX As String)
        ' invoke thread clean
        AffichLogTest.Text += ErreurX & vbNewLine
    End Sub

    ''' <summary>
    ''' Checks that a client code is entered, then starts the connection test on a worker thread so
    ''' the form stays responsive while it connects.
    ''' </summary>
    Private Sub TestConnexionServ_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) Handles TestConnexionServ.Click

        ' Rejects both an empty code and a single space.
        If CodeCli.Text <> "" And CodeCli.Text <> " " Then
            ' definition des donnée de connexion
            Cursor = Cursors.WaitCursor
            ParamVilleCli = VilleCli.Text
            ' connexion FTP pour les tests uniquement
            If IpServ.Text <> "" Then
                ' la commande estbloqué tant que la connexion est active donc lancé la co dans un thread

                Dim ThreadTestCo As New System.Threading.Thread(AddressOf threadTestConnexionServ)
                ' The wait cursor set above is restored by threadTestConnexionServ through
                ' InvokeCursor.
                ThreadTestCo.Start()
            End If
        Else
            MessageBoxEx.Show(Me, "Vous devez entrer un nom de client pour tester les paramètres", "Information manquante", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Connects with the form's current server, port and login values without saving them, and
    ''' writes OK or NG to the log box.
    ''' </summary>
    Private Sub threadTestConnexionServ
            Try

                ' The test runs only if a file is found in the ID folder; otherwise the result is
                ' NG with "fichier manquant".
                If System.IO.File.Exists(SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\",True)) = True Then
                    If MonType = "SFTP" Then
                        Dim license = New Dart.Ssh.License
                        license.Set("YOUR-DART-SSH-LICENSE-KEY")
                        Using sftpTest = New Sftp
                            sftpTest.Connection.RemoteEndPoint.HostNameOrAddress = IpServ.Text
                            ' The port text is converted implicitly; a non-numeric value throws
                            ' and ends in the Catch.
                            sftpTest.Connection.RemoteEndPoint.Port = PortServ.Text
                            sftpTest.Connect()
                            sftpTest.Authenticate(LoginServ.Text, MdpServ.Text)
                            ' OK is reported only when State equals 3 after authentication.
                            If sftpTest.State = 3 Then
                                AfficheErreur = "- Test de connection SFTP: OK"
                                sftpTest.Close()
                            Else
                                AfficheErreur = "- Test de connection SFTP: NG"
                            End If
                        End Using
                    Else
                        Using ftpTest As New Ftp
                            ' Server certificates are checked by ValidateCertificate during the
                            ' SSL and TLS modes below.
                            AddHandler ftpTest.ServerCertificateValidate, AddressOf ValidateCertificate

                            ' "FTP" connects in clear, "SSL" uses implicit SSL with a revocation
                            ' check, and "TLS" connects in clear and then upgrades with AUTH TLS.
                            If MonType = "FTP" Then
                                ftpTest.Connect(IpServ.Text, PortServ.Text, False)
                            ElseIf MonType = "SSL" Then
                                ' mise en place du parametrage ssl
                                ftpTest.SSLConfiguration.CheckCertificateRevocation = True
                                ftpTest.ConnectSSL(IpServ.Text, PortServ.Text)

                            ElseIf MonType = "TLS" Then
                                ftpTest.Connect(IpServ.Text, PortServ.Text, False)
                                ftpTest.AuthTLS()
                            End If

                            ' A real login is used only when both login and password are non-empty
                            ' and not the text "NULL"; otherwise the client logs in anonymously.
                            If LoginServ.Text <> vbNullString And LoginServ.Text <> "NULL" And MdpServ.Text <> vbNullString And MdpServ.Text <> "NULL" Then
                                ftpTest.Login(LoginServ.Text, MdpServ.Text)
                            Else
                                ftpTest.LoginAnonymous()
                            End If

                            If ftpTest.Connected Then
                                ' message de réussite de connexion
                                AfficheErreur = "- Test de connection FTP: OK"
                                ftpTest.Close()
                            Else
                                ' message derreur de connexion
                                AfficheErreur = "- Test de connection FTP: NG"
                            End If
                        End Using
                    End If
                Else
                    AfficheErreur = "- Test de connection: NG (fichier manquant)"
                End If

                ' Both results go through Invoke because this method runs on a worker thread and
                ' the controls belong to the form's thread.
                Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                Invoke(New DelegateCursor(AddressOf InvokeCursor))
                ' flush les evenement qui s'accumule (verouillage du clavier si double clique intempestif, effet mode cluster)
                If GetInputState() <> 0 Then
                    System.Windows.Forms.Application.DoEvents()
                End If
            Catch ex As Exception

                AfficheErreur = "Test de connection FTP: NG"
                Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                Invoke(New DelegateCursor(AddressOf InvokeCursor))
                ' Any exception, including a refused login or a bad port, is reported as wrong
                ' credentials.
                erreur("- Erreur x003 identifiants incorrect " & Date.Now.ToString("dd-MM-yyyy H: mm:ss") & Environment.NewLine)
            End Try

    End Sub
    ''' <summary>
    ''' Starts a manual MIB retrieval unless one is already flagged as running; TimerCheck clears
    ''' the flag.
    ''' </summary>
    Private Sub TestEnvDonnees_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles TestEnvDonnees.Click

        ' mise en route de la vérification des imprimantes sortir de clase

        If execution = True Then
            'rien
        Else
            If IpServ.Text <> "" And CodeCli.Text <> "" And VilleCli.Text <> "" Then
                Cursor = Cursors.WaitCursor
                ' Set before the thread starts, so a second click is ignored until TimerCheck
                ' resets execution.
                execution = True
                ParamVilleCli = VilleCli.Text
                'recupération des nouvelles mibs
                If MonType = "SFTP" Then
                    Dim ThreadRecup As New System.Threading.Thread(AddressOf threadRecupNewMibSFTP)
                    ' "manuel" tells the retrieval thread the run was started by hand; timer runs
                    ' pass "auto".
                    ThreadRecup.Start("manuel")
                Else 
                    Dim ThreadRecup As New System.Threading.Thread(AddressOf threadRecupNewMibFTP)
                    ThreadRecup.Start("manuel")
                End If
            Else
                MessageBoxEx.Show(Me, "Vous devez entrer un nom de client avec une localisation pour tester les paramètres", "Information(s) manquante(s)", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Sends the fleet data without the model check: the same retrieval threads are started in
    ''' "auto" mode, with no execution flag and no wait cursor.
    ''' </summary>
    Private Sub EnvoiDonnees_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles EnvoiDonnees.Click
        ' envoi des données de parc sans verif des modèles de machines
        If IpServ.Text <> "" And CodeCli.Text <> "" And VilleCli.Text <> "" Then
            ParamVilleCli = VilleCli.Text
            'recupération des nouvelles mibs
            If MonType = "SFTP" Then
                Dim ThreadSimple As New System.Threading.Thread(AddressOf threadRecupNewMibSFTP)
                ThreadSimple.Start("auto")
            Else 
                Dim ThreadSimple As New System.Threading.Thread(AddressOf threadRecupNewMibFTP)
                ThreadSimple.Start("auto")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Closes the application only when this form and the mdp form are both minimized and no
    ''' maintenance task is running.
    ''' </summary>
    Private Sub FermerAppli_Click(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs) Handles FermerAppli.Click

        ' evenement fermeture de l'appli
        ' message derreur a cause de tache de maintenance execution
        If Me.WindowState = FormWindowState.Minimized And mdp.WindowState = FormWindowState.Minimized Then
            If ExecEnCours = False Then
                ' The tray icon is disposed first so it does not remain in the notification area
                ' after the forms close.
                Notification1.Dispose()

                ' Because the form is minimized, config_FormClosing skips its hide branch and,
                ' with ExecEnCours false, lets the close go through.
                Me.Close()
                mdp.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closing from the normal window hides it to the tray instead; only a minimized form with no
    ''' running task really closes.
    ''' </summary>
    Private Sub config_FormClosing(ByVal sender As Object, _
                                  ByVal e As FormClosingEventArgs) Handles Me.FormClosing


        ' evenement fermeture del'appli
        If Me.WindowState = FormWindowState.Normal Then
            ' `Or` means one of the two fields is enough to allow hiding; with both empty, the
            ' close is cancelled with a message.
            If CodeCli.Text <> "" Or VilleCli.Text <> "" Then
                e.Cancel = True
                Me.WindowState = FormWindowState.Minimized
                Me.ShowInTaskbar = False
                Me.Visible = False
                
            Else
                e.Cancel = True
                MessageBoxEx.Show(Me, "Veuillez entrer un nom de client et un nom de ville.", "Information(s) manquante(s)", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            
        End If
        'evenement fermeture del'app . eviter fermeture si le service est en cours de tache de maintenance pour éviter les pb de base de donnée
        If ExecEnCours = True Then
            ' Checked last so it overrides the branches above; a running maintenance task always
            ' cancels the close.
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' A double-click on the tray icon hides the visible form, or, when it is minimized, shows the
    ''' mdp form in front instead of this one.
    ''' </summary>
    Private Sub Notification1_DoubleClick(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) Handles Notification1.DoubleClick

        If Me.WindowState = FormWindowState.Normal Then
            Me.WindowState = FormWindowState.Minimized
            Me.ShowInTaskbar = False
            Me.Visible = False
            
        ElseIf Me.WindowState = FormWindowState.Minimized Then
            ' remettre les fenêtres cachéespour les réafficher par l'icon dans la barre du système
            mdp.Show()
            mdp.WindowState = FormWindowState.Normal 
                                  
            ' TopMost and Activate bring the mdp form above other windows so the password field
            ' gets focus.
            mdp.TopMost = True
            mdp.Activate()
            mdp.MotDePasse.Focus()
    
        End If
                                

    End Sub
    
        
    ''' <summary>
    ''' Launches the support program from the support folder next to the executable, only when that
    ''' file exists.
    ''' </summary>
    Private Sub Teamviewer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Teamviewer.Click
        ' executer teamviewer quicksupport depuis un dossier support sur le serveur
        try
                        
            If System.IO.File.Exists(Application.StartupPath & "\support\Assistance Geneva.exe") = True Then
                System.Diagnostics.Process.Start(Application.StartupPath & "\support\Assistance Geneva.exe")
            End If
        Catch ex As Exception
            erreur("- Erreur X004 erreur exécution teamviewer " & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the "Geneva" value from the current user's Run key if it is there, whatever path it
    ''' holds, then saves the parameters.
    ''' </summary>
    Private Sub AjoutCleRegistreDemarage()
        Try
            ' The first handle is opened read-only, only to list the value names.
            Dim regkey As Microsoft.Win32.RegistryKey
            'Ouverture de la clé 
            regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False)
                
            Const applicationName As String = "Geneva"
                
            If Not regkey Is Nothing Then
                For Each valueName As String In regkey.GetValueNames
                    ' Once the value is found, a second handle is opened with write access to
                    ' delete it, and the loop stops.
                    If valueName = applicationName Then
                            
                        'Ouverture de la clé en écriture  
                        Dim Clesubkey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", RegistryKeyPermissionCheck.ReadWriteSubTree)
                        ' Vérification
                        Clesubkey.DeleteValue(applicationName)
                            
                        ' fermeture de la registry
                        Clesubkey.Close()
                        ' verifie si son existe dans la liste de démarrage (peut importe le chemin)
                        Exit For
                    End If
                Next valueName
            End If
            ' Closes the read-only handle; the write handle was closed inside the loop.
            regkey.Close()
            EnregistrerListeParametres()
            ' fin gestion de cle registre windows 

        Catch ex As Exception
                
            ' Any registry error is logged with code x005 and the parameters are not saved again.
            erreur("- Erreur x005 problème d'ajout/modification de clé registre de démarrage" & Date.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub
   
End Class
