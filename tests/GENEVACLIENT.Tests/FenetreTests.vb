' The window and its settings, each handler reached as its control raises it.
Imports System.Reflection
Imports Microsoft.Win32

Public Class FenetreTests

    ''' <summary>
    ''' Built once from Client.Commun; each Client deletes and recreates that folder, so Lus always
    ''' reads what the current client last saved.
    ''' </summary>
    Shared ReadOnly Param As String = Path.Combine(Client.Commun, "Param", "Parametres.xml")

    ''' <summary>
    ''' The settings file is a serialized list of one element, so index 0 is the whole record.
    ''' </summary>
    Shared Function Lus() As Parametres
        Return Client.Lire(Of Parametres)(Param)(0)
    End Function

    ''' <summary>Raises the protected On(Evenement) of a control, as the control itself does.</summary>
    Shared Sub Lever(Objet As Object, Evenement As String, Optional e As EventArgs = Nothing)
        ' The method is looked up by the exact type of e, so a LinkLabelLinkClickedEventArgs finds
        ' OnLinkClicked while the default finds the EventArgs overload; Invoke runs the handlers
        ' at once on the calling thread, which is why callers wrap Lever in C.Sur.
        Objet.GetType.GetMethod("On" & Evenement, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public,
                                Nothing, {If(e, EventArgs.Empty).GetType}, Nothing).Invoke(Objet, {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' Runs Action on the forms' thread and answers each modal box it opens in turn: a DialogResult
    ''' closes a message box with it, a file name is typed in a file dialog and opened. Returns the first caption.
    ''' </summary>
    Shared Function Repondre(C As Client, Action As Action, ParamArray Reponses As Object()) As String
        ' Queued with BeginInvoke rather than Sur: the action blocks inside each modal box it
        ' opens, so waiting for it here would leave no one to answer.
        Dim Appel = C.Fenetre.BeginInvoke(Action)
        Dim Boite As Form = Nothing, Titre As String = Nothing
        For Each Reponse In Reponses
            ' Avant holds the box just answered, so the next wait skips it while it is still
            ' closing and only stops on a new modal box.
            Dim Avant = Boite
            Client.Attendre(Function()
                                ' OpenForms is read on the forms' thread, where it is changed, and
                                ' the loop polls every 100 ms until a box appears or 30 seconds
                                ' pass.
                                Boite = C.Sur(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(B) B.Modal And B.Visible And B IsNot Avant))
                                Return Boite IsNot Nothing
                            End Function)
            ' Only the first box's caption is kept; later boxes are answered but not reported.
            If Titre Is Nothing Then Titre = C.Sur(Function() Boite.Text)
            C.Sur(Sub()
                      If TypeOf Reponse Is DialogResult Then
                          ' Setting DialogResult on a modal form closes it and makes its
                          ' ShowDialog return that value to the waiting action.
                          Boite.DialogResult = CType(Reponse, DialogResult)
                      Else
                          ' The name box is found as the one whose type is exactly ComboBox and
                          ' whose text is still empty; derived combo boxes and filled ones are
                          ' skipped.
                          Boite.Controls.OfType(Of ComboBox).First(Function(B) B.GetType Is GetType(ComboBox) And B.Text = "").Text = CStr(Reponse)
                          Boite.Controls.OfType(Of Button).First(Function(B) B.Text = "Open").PerformClick()
                      End If
                  End Sub)
        Next
        ' EndInvoke waits until the action has finished after its last box, so the caller sees its
        ' effects, and passes on any exception it raised.
        C.Fenetre.EndInvoke(Appel)
        Return Titre
    End Function

    ''' <summary>
    ''' X11 calls used by ChampsEnregistresEnLesQuittant to hand the input focus to the window
    ''' before SendKeys.
    ''' </summary>
    Declare Function XOpenDisplay Lib "libX11.so.6" (Nom As IntPtr) As IntPtr
    Declare Function XSetInputFocus Lib "libX11.so.6" (Ecran As IntPtr, Fenetre As IntPtr, Retour As Integer, Temps As IntPtr) As Integer
    Declare Function XCloseDisplay Lib "libX11.so.6" (Ecran As IntPtr) As Integer

    ''' <summary>Clicks a tab of the window as the user does.</summary>
    Shared Sub Onglet(Item As DevComponents.DotNetBar.Metro.MetroTabItem)
        ' The tab's private TabButton field is a RadioButton; clicking it takes the same path as a
        ' user click, whereas other tests only set Checked.
        CType(Item.GetType.GetField("TabButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Item), RadioButton).PerformClick()
    End Sub

    <Fact>
    Sub MotDePasseIconeFermeture()
        ' Not a Using block: the test ends the program itself through FermerAppli, and the Finally
        ' disposes the Client only if the window was not disposed.
        Dim C As New Client
        Dim F = C.Fenetre
        Try
            C.Sur(Sub() mdp.MotDePasse.Text = "12345678")
            ' Setting the password text is what shows the window and hides the password form, as
            ' this assertion checks.
            Assert.True(C.Sur(Function() F.Visible And F.WindowState = FormWindowState.Normal And Not mdp.Visible))
            ' The tray icon's double-click hides the shown window, then brings back the password form.
            C.Sur(Sub() Lever(F.Notification1, "DoubleClick"))
            Assert.False(C.Sur(Function() F.Visible))
            ' The second double-click, with the window hidden, shows the password form again in
            ' its normal state.
            C.Sur(Sub() Lever(F.Notification1, "DoubleClick"))
            Assert.True(C.Sur(Function() mdp.Visible And mdp.WindowState = FormWindowState.Normal))
            C.Sur(Sub() mdp.MotDePasse.Text = "12345678")
            ' Closing hides the window; with code and town empty it stays open with a message.
            C.Sur(Sub() F.Close())
            ' Neither hidden nor disposed would fail: Close is turned into a hide while code and
            ' town are filled.
            Assert.False(C.Sur(Function() F.Visible Or F.IsDisposed))
            C.Sur(Sub() mdp.MotDePasse.Text = "12345678")
            C.Sur(Sub()
                      F.CodeCli.Text = ""
                      F.VilleCli.Text = ""
                  End Sub)
            ' With code and town empty, Close shows a box with this caption; OK closes it and the
            ' window stays visible.
            Assert.Equal("Information(s) manquante(s)", Repondre(C, Sub() F.Close(), DialogResult.OK))
            Assert.True(C.Sur(Function() F.Visible))
            ' Fermer ends the program once both forms are minimized.
            C.Sur(Sub()
                      ' Both forms minimized is the state in which Fermer ends the program.
                      F.WindowState = FormWindowState.Minimized
                      mdp.WindowState = FormWindowState.Minimized
                  End Sub)
            ' Fermer does nothing while a save is under way (ExecEnCours): clicked again until it quits.
            Client.Attendre(Function()
                                ' The outer check avoids Invoke on a disposed window; the inner
                                ' one repeats it on the forms' thread, where the window may have
                                ' been disposed meanwhile.
                                If Not F.IsDisposed Then C.Sur(Sub() If Not F.IsDisposed Then F.FermerAppli.PerformClick())
                                ' The test passes only when both forms are disposed, and Attendre
                                ' fails it after 30 seconds.
                                Return F.IsDisposed And mdp.IsDisposed
                            End Function)
        Finally
            If Not F.IsDisposed Then C.Dispose()
        End Try
    End Sub

    <Fact>
    Sub ChampsEnregistresEnLesQuittant()
        Using C As New Client
            Dim F = C.Fenetre
            C.Sur(Sub()
                      ' LostFocus is raised by hand because setting Text does not raise it; the
                      ' expected saved code shows uppercase, the accented letter as plain E and
                      ' spaces as underscores.
                      F.CodeCli.Text = "cli é 7" : Lever(F.CodeCli, "LostFocus")
                      F.VilleCli.Text = "lyon" : Lever(F.VilleCli, "LostFocus")
                      F.MailClient.Text = "x@y.fr" : Lever(F.MailClient, "LostFocus")
                  End Sub)
            Dim P = Lus()
            ' The town is saved in uppercase, the mail as typed.
            Assert.Equal({"CLI_E_7", "LYON", "x@y.fr"}, {P.CodeCli, P.VilleCli, P.MailCli})
            ' The connection file decrypts with the new code.
            TabFTP(0, 0) = ""
            ' Single requires exactly one file in the ID folder; it decrypts with the new code
            ' only if it was rewritten after the code changed.
            Assert.Equal("OK", Crypto.Decrypt(Directory.GetFiles(Path.Combine(Client.Geneva, "ID"), "*.xml").Single, "CLI_E_7"))
            Assert.Equal("127.0.0.1", TabFTP(0, 0))
            ' Unlocked, two letters typed in the town, then Ctrl+Z, through the text box's own key
            ' handling. SendKeys types into the X input focus, which no window manager gives here.
            C.Sur(Sub()
                      mdp.MotDePasse.Text = "12345678"
                      ' A zero name opens the default display; the display is closed right after
                      ' the focus is set.
                      Dim Ecran = XOpenDisplay(IntPtr.Zero)
                      XSetInputFocus(Ecran, F.Handle, 2, IntPtr.Zero)
                      XCloseDisplay(Ecran)
                      F.VilleCli.Focus()
                      SendKeys.SendWait("ab")
                      SendKeys.SendWait("^z")
                  End Sub)
            ' After the letters and the undo, the box is expected to read the town Client wrote in
            ' the settings at start.
            Assert.Equal("PARIS", C.Sur(Function() F.VilleCli.Text))
        End Using
    End Sub

    ''' <summary>
    ''' Runs once per transfer type, which Client writes into the settings before the start.
    ''' </summary>
    <Theory, InlineData("FTP"), InlineData("SFTP")>
    Sub ValiderEnregistreEtEnvoie(TypeFTP As String)
        ' Deleted first, so the wait below proves this run uploaded the file.
        Dim Distant = Path.Combine(Client.Serveur, "MARQUES", "ConfigMac_" & Client.Code & ".xml")
        File.Delete(Distant)
        ' A Run value is created under the current user, so that its removal by Valider can be
        ' checked.
        Dim Run = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
        Run.SetValue("Geneva", "x")
        Using C As New Client(Sub()
                                  DemarrageTests.PreparerMachinesEtMarques()
                                  ' The brand file gets the client code in its name before the
                                  ' start, the same name the upload is awaited under.
                                  File.Move(Path.Combine(Client.Geneva, "MARQUES", "ConfigMac.xml"), Path.Combine(Client.Geneva, "MARQUES", "ConfigMac_" & Client.Code & ".xml"))
                              End Sub, TypeFTP)
            Dim F = C.Fenetre
            ' Stopped before Valider, so that the assertion on Enabled proves Valider restarts it.
            C.Sur(Sub() F.Timer1.Stop())
            C.Sur(Sub() F.Valider.PerformClick())
            Assert.Equal("True", Lus().CleRegistreDem)
            Assert.True(C.Sur(Function() F.Timer1.Enabled))
            ' Valider saves CleRegistreDem as "True" and removes the Run value; both are asserted.
            Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run").GetValue("Geneva"))
            Assert.True(File.Exists(Path.Combine(Client.Geneva, "save", "ListeMachines.xml")))
            ' The upload runs in the background, so the test polls for the remote file.
            Client.Attendre(Function() File.Exists(Distant))
            File.Delete(Distant)
            C.Sur(Sub() F.VilleCli.Text = "")
            ' An empty town makes Valider show a box with the singular caption, unlike Close.
            Assert.Equal("Information manquante", Repondre(C, Sub() F.Valider.PerformClick(), DialogResult.OK))
        End Using
    End Sub

    <Fact>
    Sub TypeDeConnexion()
        Using C As New Client
            Dim F = C.Fenetre
            ' Choosing an index fills the port box; the two pairs below are the only ones checked.
            C.Sur(Sub() F.FTPSecurite.SelectedIndex = 3)
            Assert.Equal("2222", C.Sur(Function() F.PortServ.Text))
            C.Sur(Sub() F.FTPSecurite.SelectedIndex = 1)
            Assert.Equal("9990", C.Sur(Function() F.PortServ.Text))
        End Using
    End Sub

    <Fact>
    Sub PlageDeScan()
        Using C As New Client
            Dim F = C.Fenetre
            Dim Champ = GetType(config).GetField("ChiffreFinPlageScan", BindingFlags.Instance Or BindingFlags.NonPublic)
            ' The control's private _customButton is clicked as the user does, which makes the end
            ' box editable.
            Dim Bouton = CType(F.ScanIPfin.GetType.GetField("_customButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(F.ScanIPfin), Button)
            C.Sur(Sub()
                      mdp.MotDePasse.Text = "12345678"
                      ' The password text shows the window, then the scan tab is selected.
                      F.MetroTabItem3.Checked = True
                  End Sub)
            C.Sur(Sub() Bouton.PerformClick())
            Assert.False(C.Sur(Function() F.ScanIPfin.IsInputReadOnly))
            C.Sur(Sub()
                      ' Value is set and Validated raised by hand; the last number 9 goes into
                      ' ChiffreFinPlageScan and the end address into the settings.
                      F.ScanIPfin.Value = "127.0.0.9"
                      Lever(F.ScanIPfin, "Validated")
                  End Sub)
            Assert.Equal(9, Champ.GetValue(F))
            Assert.Equal("127.0.0.9", Lus().IpFin)
            C.Sur(Sub()
                      ' An end address ending in 254, and below a start ending in 1, each leave
                      ' the saved field empty.
                      F.ScanIPfin.Value = "127.0.0.254"
                      Lever(F.ScanIPfin, "Validated")
                  End Sub)
            Assert.Equal("", Lus().IpFin)
            C.Sur(Sub()
                      F.ScanIPdebut.Value = "127.0.0.1"
                      Lever(F.ScanIPdebut, "Validated")
                  End Sub)
            Assert.Equal("", Lus().IpDebut)
        End Using
    End Sub

    <Fact>
    Sub Interrupteurs()
        Using C As New Client
            Dim F = C.Fenetre
            ' Weakening asks first; No keeps the switch on.
            Repondre(C, Sub() F.MdeAnonyme.Value = False, DialogResult.No)
            Assert.True(C.Sur(Function() F.MdeAnonyme.Value))
            Assert.Equal("1", Lus().ModeAnonyme)
            ' Switching encryption on asks nothing, so plain Sur is enough; switching it off asks,
            ' and Yes accepts.
            C.Sur(Sub() F.CheckCrypt.Value = True)
            Assert.Equal("1", Lus().TransfertCrypted)
            Repondre(C, Sub() F.CheckCrypt.Value = False, DialogResult.Yes)
            Assert.Equal("0", Lus().TransfertCrypted)
            ' The scan tab is shown before the auto-scan box is checked, which then asks for
            ' confirmation.
            C.Sur(Sub() F.MetroTabItem3.Checked = True)
            Repondre(C, Sub() F.AutoScanCkeck.Checked = True, DialogResult.Yes)
            Assert.Equal("1", Lus().AutoScan)
            C.Sur(Sub() F.SwitchBtnProxy.Value = True)
            Assert.True(C.Sur(Function() F.AdresseProxy.Enabled))
            Assert.Equal("1", Lus().ProxyActiv)
        End Using
    End Sub

    <Fact>
    Sub ProxyEnregistreRevientAuRedemarrage()
        ' GetTempFileName creates the file; it lives outside Commun, which the next Client
        ' deletes.
        Dim Copie = Path.GetTempFileName
        Using C As New Client
            Dim F = C.Fenetre
            C.Sur(Sub()
                      F.SwitchBtnProxy.Value = True
                      ' Only the address is entered: port, login and password keep what the boxes show.
                      F.AdresseProxy.Text = "127.0.0.9" : Lever(F.AdresseProxy, "LostFocus")
                      ' Valider writes the proxy file copied below.
                      F.Valider.PerformClick()
                  End Sub)
            File.Copy(Path.Combine(Client.Commun, "Proxy", "ParamProxy.xml"), Copie, True)
        End Using
        Using C As New Client(Sub()
                                  ' Differs from Client's own settings by its third value, an
                                  ' empty mail and a last value of "1".
                                  Dim P = New Parametres("False", "PARIS", "1", "False", Client.Code, "127.0.0.2", "127.0.0.5", "", "0", "0", "1", "FTP", "1")
                                  Client.EcrireParametres(P)
                                  ' No overwrite is needed: the Proxy folder has just been
                                  ' recreated empty.
                                  File.Copy(Copie, Path.Combine(Client.Commun, "Proxy", "ParamProxy.xml"))
                              End Sub)
            Dim F = C.Fenetre
            ' Port and login come back as the boxes showed them in the first run, since only the
            ' address was typed.
            Assert.Equal({"127.0.0.9", "80", "", ""}, C.Sur(Function() {F.AdresseProxy.Text, F.PortProxy.Value.ToString, F.IdProxy.Text, F.MdpProxy.Text}))
        End Using
    End Sub

    <Fact>
    Sub ImportEtExport()
        Dim Bureau = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Dim Copie = Path.Combine(Bureau, "ListeMachines.xml"), Liste = Path.Combine(Client.Commun, "Machines", "ListeMachines.xml")
        ' One file holds a one-machine list, the other XML cut off inside an element, so its
        ' deserialization fails.
        Dim Fichier = Path.Combine(Path.GetTempPath, "import-c23.xml"), Abime = Path.Combine(Path.GetTempPath, "abime-c23.xml")
        Directory.CreateDirectory(Bureau)
        File.Delete(Copie)
        Client.Ecrire(Fichier, New List(Of Machines) From {New Machines("127.0.0.5", "00-00-00-00-00-00", "RICOH MP C3004", "Hall", "public", "Manuel", "01-12-2026", "v2", "RICOH")})
        File.WriteAllText(Abime, "<ArrayOfMachines><Machines>")
        Using C As New Client(AddressOf DemarrageTests.PreparerMachinesEtMarques)
            Dim F = C.Fenetre
            C.Sur(Sub()
                      mdp.MotDePasse.Text = "12345678"
                      Onglet(F.MetroTabItem1)
                  End Sub)
            ' The first export copies the list to the desktop unchanged; the second, with the copy
            ' present, logs NG at the end of the log box.
            C.Sur(Sub() F.ExportMachine.PerformClick())
            Assert.Equal(File.ReadAllText(Liste), File.ReadAllText(Copie))
            C.Sur(Sub() F.ExportMachine.PerformClick())
            Assert.EndsWith("Export des machines: NG", C.Sur(Function() F.AffichLogTest.Text).TrimEnd)
            File.Delete(Copie)
            ' Confirmation, then the chosen file replaces the table and the saved list.
            Repondre(C, Sub() F.ImportMachine.PerformClick(), DialogResult.Yes, Fichier)
            ' Single requires the table to hold exactly the imported machine.
            Assert.Equal("127.0.0.5", C.Sur(Function() F.TableauImp.Nodes.Cast(Of DevComponents.AdvTree.Node).Single.Text))
            Assert.Equal("127.0.0.5", Client.Lire(Of Machines)(Liste).Single.Ip)
            ' A broken file changes neither.
            Repondre(C, Sub() F.ImportMachine.PerformClick(), DialogResult.Yes, Abime)
            Assert.EndsWith("Import des machines: NG", C.Sur(Function() F.AffichLogTest.Text).TrimEnd)
            Assert.Equal("127.0.0.5", C.Sur(Function() F.TableauImp.Nodes.Cast(Of DevComponents.AdvTree.Node).Single.Text))
            Assert.Equal("127.0.0.5", Client.Lire(Of Machines)(Liste).Single.Ip)
        End Using
    End Sub

    <Fact>
    Sub LogEtAssistance()
        ' The trace file collects the path each script is started by; it is deleted first so its
        ' appearance proves a new start.
        Dim Trace = Path.Combine(Path.GetTempPath, "c24-trace.txt")
        Dim Support = Path.Combine(Application.StartupPath, "support")
        File.Delete(Trace)
        Try
            Using C As New Client
                Dim F = C.Fenetre
                Dim Log = Path.Combine(Client.Geneva, "log", "LogFile" & DateTime.Now.ToString("M-yyyy") & ".txt")
                ' This Mono hands a file that is not executable to no opener, so the log and the support
                ' program are scripts that record the path they are started by.
                For Each Programme In {Log, Path.Combine(Directory.CreateDirectory(Support).FullName, "Assistance Geneva.exe")}
                    ' Each script appends its own path to the trace; chmod makes it executable.
                    File.WriteAllText(Programme, "#!/bin/sh" & vbLf & "echo ""$0"" >> " & Trace & vbLf & "exit" & vbLf)
                    Diagnostics.Process.Start("chmod", "+x """ & Programme & """").WaitForExit()
                Next
                C.Sur(Sub()
                          mdp.MotDePasse.Text = "12345678"
                          Onglet(F.MetroTabItem1)
                      End Sub)
                ' The first link opens the current month's log, whose path ends the trace line
                ' once backslashes become slashes.
                C.Sur(Sub() Lever(F.LogDetail, "LinkClicked", New LinkLabelLinkClickedEventArgs(F.LogDetail.Links(0))))
                Client.Attendre(Function() File.Exists(Trace))
                Assert.EndsWith("log/LogFile" & DateTime.Now.ToString("M-yyyy") & ".txt", File.ReadAllText(Trace).Trim.Replace("\", "/"))
                File.Delete(Log)
                ' With the log deleted, the same click shows a box captioned "Info" instead.
                Assert.Equal("Info", Repondre(C, Sub() Lever(F.LogDetail, "LinkClicked", New LinkLabelLinkClickedEventArgs(F.LogDetail.Links(0))), DialogResult.OK))
                ' Deleted again, so the next wait proves the support program was started.
                File.Delete(Trace)
                C.Sur(Sub() F.Teamviewer.PerformClick())
                Client.Attendre(Function() File.Exists(Trace))
                Assert.EndsWith("support/Assistance Geneva.exe", File.ReadAllText(Trace).Trim.Replace("\", "/"))
            End Using
        Finally
            Directory.Delete(Support, True)
        End Try
    End Sub

    <Fact>
    Sub BullesEtLicencie()
        Using C As New Client
            Dim F = C.Fenetre
            ' The private tooltip_window field gives the popup whose Visible shows whether the
            ' balloon is up.
            Dim Fenetre = GetType(ToolTip).GetField("tooltip_window", BindingFlags.Instance Or BindingFlags.NonPublic)
            C.Sur(Sub() mdp.MotDePasse.Text = "12345678")
            ' Each triple is a picture, its balloon and the tab holding it; the tab is clicked
            ' first so that the picture is shown.
            For Each Bulle In {({F.PictureBox2, F.BalloonTip1, F.MetroTabItem2}), ({F.PictureBox3, F.BalloonTip2, F.MetroTabItem3})}
                C.Sur(Sub()
                          Onglet(CType(Bulle(2), DevComponents.DotNetBar.Metro.MetroTabItem))
                          Lever(Bulle(0), "MouseEnter")
                      End Sub)
                Assert.True(C.Sur(Function() CType(Fenetre.GetValue(Bulle(1)), Control).Visible))
                ' MouseLeave must hide the balloon that MouseEnter showed.
                C.Sur(Sub() Lever(Bulle(0), "MouseLeave"))
                Assert.False(C.Sur(Function() CType(Fenetre.GetValue(Bulle(1)), Control).Visible))
            Next
            C.Sur(Sub()
                      ' A text typed in the beneficiary box is expected to be emptied once the
                      ' first tab is clicked.
                      F.EntBeneficiaire.Text = "?"
                      Onglet(F.MetroTabItem1)
                  End Sub)
            Assert.Equal("", C.Sur(Function() F.EntBeneficiaire.Text))
        End Using
    End Sub

End Class
