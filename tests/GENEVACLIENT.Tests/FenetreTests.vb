' C2-C5, C21-C26: the window and its settings, each handler reached as its control raises it.
Imports System.Reflection
Imports Microsoft.Win32

Public Class FenetreTests

    Shared ReadOnly Param As String = Path.Combine(Client.Commun, "Param", "Parametres.xml")

    Shared Function Lus() As Parametres
        Return Client.Lire(Of Parametres)(Param)(0)
    End Function

    ''' <summary>Raises the protected On(Evenement) of a control, as the control itself does.</summary>
    Shared Sub Lever(Objet As Object, Evenement As String, Optional e As EventArgs = Nothing)
        Objet.GetType.GetMethod("On" & Evenement, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public,
                                Nothing, {If(e, EventArgs.Empty).GetType}, Nothing).Invoke(Objet, {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>Runs Action on the forms' thread; the modal box it opens is answered with Reponse. Returns the box's caption.</summary>
    Shared Function Repondre(C As Client, Action As Action, Reponse As DialogResult) As String
        Dim Appel = C.Fenetre.BeginInvoke(Action)
        Dim Boite As Form = Nothing
        Client.Attendre(Function()
                            Boite = C.Sur(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Modal))
                            Return Boite IsNot Nothing
                        End Function)
        Dim Titre = C.Sur(Function() Boite.Text)
        C.Sur(Sub() Boite.DialogResult = Reponse)
        C.Fenetre.EndInvoke(Appel)
        Return Titre
    End Function

    <Fact>
    Sub C2_MotDePasseIconeFermeture()
        Dim C As New Client
        Dim F = C.Fenetre
        Try
            C.Sur(Sub() mdp.MotDePasse.Text = "12345678")
            Assert.True(C.Sur(Function() F.Visible And F.WindowState = FormWindowState.Normal And Not mdp.Visible))
            ' The tray icon's double-click hides the shown window, then brings back the password form.
            C.Sur(Sub() Lever(F.Notification1, "DoubleClick"))
            Assert.False(C.Sur(Function() F.Visible))
            C.Sur(Sub() Lever(F.Notification1, "DoubleClick"))
            Assert.True(C.Sur(Function() mdp.Visible And mdp.WindowState = FormWindowState.Normal))
            C.Sur(Sub() mdp.MotDePasse.Text = "12345678")
            ' Closing hides the window; with code and town empty it stays open with a message.
            C.Sur(Sub() F.Close())
            Assert.False(C.Sur(Function() F.Visible Or F.IsDisposed))
            C.Sur(Sub() mdp.MotDePasse.Text = "12345678")
            C.Sur(Sub()
                      F.CodeCli.Text = ""
                      F.VilleCli.Text = ""
                  End Sub)
            Assert.Equal("Information(s) manquante(s)", Repondre(C, Sub() F.Close(), DialogResult.OK))
            Assert.True(C.Sur(Function() F.Visible))
            ' Fermer ends the program once both forms are minimized.
            C.Sur(Sub()
                      F.WindowState = FormWindowState.Minimized
                      mdp.WindowState = FormWindowState.Minimized
                  End Sub)
            C.Sur(Sub() F.FermerAppli.PerformClick())
            Client.Attendre(Function() F.IsDisposed And mdp.IsDisposed)
        Finally
            If Not F.IsDisposed Then C.Dispose()
        End Try
    End Sub

    <Fact>
    Sub C3_ChampsEnregistresEnLesQuittant()
        Using C As New Client
            Dim F = C.Fenetre
            C.Sur(Sub()
                      F.CodeCli.Text = "cli é 7" : Lever(F.CodeCli, "LostFocus")
                      F.VilleCli.Text = "lyon" : Lever(F.VilleCli, "LostFocus")
                      F.MailClient.Text = "x@y.fr" : Lever(F.MailClient, "LostFocus")
                  End Sub)
            Dim P = Lus()
            Assert.Equal({"CLI_E_7", "LYON", "x@y.fr"}, {P.CodeCli, P.VilleCli, P.MailCli})
            ' The connection file decrypts with the new code.
            TabFTP(0, 0) = ""
            Assert.Equal("OK", Crypto.Decrypt(Directory.GetFiles(Path.Combine(Client.Geneva, "ID"), "*.xml").Single, "CLI_E_7"))
            Assert.Equal("127.0.0.1", TabFTP(0, 0))
            C.Sur(Sub() Lever(F.CodeCli, "KeyDown", New KeyEventArgs(Keys.Control Or Keys.Z)))
            Assert.Equal(Client.Code, C.Sur(Function() F.CodeCli.Text))
        End Using
    End Sub

    <Theory, InlineData("FTP"), InlineData("SFTP")>
    Sub C4_ValiderEnregistreEtEnvoie(TypeFTP As String)
        Dim Distant = Path.Combine(Client.Serveur, "MARQUES", "ConfigMac_" & Client.Code & ".xml")
        File.Delete(Distant)
        Dim Run = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
        Run.SetValue("Geneva", "x")
        Using C As New Client(Sub()
                                  DemarrageTests.PreparerMachinesEtMarques()
                                  File.Move(Path.Combine(Client.Geneva, "MARQUES", "ConfigMac.xml"), Path.Combine(Client.Geneva, "MARQUES", "ConfigMac_" & Client.Code & ".xml"))
                              End Sub, TypeFTP)
            Dim F = C.Fenetre
            C.Sur(Sub() F.Timer1.Stop())
            C.Sur(Sub() F.Valider.PerformClick())
            Assert.Equal("True", Lus().CleRegistreDem)
            Assert.True(C.Sur(Function() F.Timer1.Enabled))
            Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run").GetValue("Geneva"))
            Assert.True(File.Exists(Path.Combine(Client.Geneva, "save", "ListeMachines.xml")))
            Client.Attendre(Function() File.Exists(Distant))
            File.Delete(Distant)
            C.Sur(Sub() F.VilleCli.Text = "")
            Assert.Equal("Information manquante", Repondre(C, Sub() F.Valider.PerformClick(), DialogResult.OK))
        End Using
    End Sub

    <Fact>
    Sub C5_TypeDeConnexion()
        Using C As New Client
            Dim F = C.Fenetre
            C.Sur(Sub() F.FTPSecurite.SelectedIndex = 3)
            Assert.Equal("2222", C.Sur(Function() F.PortServ.Text))
            C.Sur(Sub() F.FTPSecurite.SelectedIndex = 1)
            Assert.Equal("9990", C.Sur(Function() F.PortServ.Text))
        End Using
    End Sub

    <Fact>
    Sub C21_PlageDeScan()
        Using C As New Client
            Dim F = C.Fenetre
            Dim Champ = GetType(config).GetField("ChiffreFinPlageScan", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim Bouton = CType(F.ScanIPfin.GetType.GetField("_customButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(F.ScanIPfin), Button)
            C.Sur(Sub()
                      mdp.MotDePasse.Text = "12345678"
                      F.MetroTabItem3.Checked = True
                  End Sub)
            C.Sur(Sub() Bouton.PerformClick())
            Assert.False(C.Sur(Function() F.ScanIPfin.IsInputReadOnly))
            C.Sur(Sub()
                      F.ScanIPfin.Value = "127.0.0.9"
                      Lever(F.ScanIPfin, "Validated")
                  End Sub)
            Assert.Equal(9, Champ.GetValue(F))
            Assert.Equal("127.0.0.9", Lus().IpFin)
            C.Sur(Sub()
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
    Sub C22_Interrupteurs()
        Using C As New Client
            Dim F = C.Fenetre
            ' Weakening asks first; No keeps the switch on.
            Repondre(C, Sub() F.MdeAnonyme.Value = False, DialogResult.No)
            Assert.True(C.Sur(Function() F.MdeAnonyme.Value))
            Assert.Equal("1", Lus().ModeAnonyme)
            C.Sur(Sub() F.CheckCrypt.Value = True)
            Assert.Equal("1", Lus().TransfertCrypted)
            Repondre(C, Sub() F.CheckCrypt.Value = False, DialogResult.Yes)
            Assert.Equal("0", Lus().TransfertCrypted)
            C.Sur(Sub() F.MetroTabItem3.Checked = True)
            Repondre(C, Sub() F.AutoScanCkeck.Checked = True, DialogResult.Yes)
            Assert.Equal("1", Lus().AutoScan)
            C.Sur(Sub() F.SwitchBtnProxy.Value = True)
            Assert.True(C.Sur(Function() F.AdresseProxy.Enabled))
            Assert.Equal("1", Lus().ProxyActiv)
        End Using
    End Sub

    <Fact>
    Sub C22_ProxyEnregistreRevientAuRedemarrage()
        Dim Copie = Path.GetTempFileName
        Using C As New Client
            Dim F = C.Fenetre
            C.Sur(Sub()
                      F.SwitchBtnProxy.Value = True
                      F.AdresseProxy.Text = "127.0.0.9" : Lever(F.AdresseProxy, "LostFocus")
                      F.PortProxy.Value = 3128 : Lever(F.PortProxy, "LostFocus")
                      F.IdProxy.Text = "moi" : Lever(F.IdProxy, "LostFocus")
                      F.MdpProxy.Text = "secret" : Lever(F.MdpProxy, "LostFocus")
                      F.Valider.PerformClick()
                  End Sub)
            File.Copy(Path.Combine(Client.Commun, "Proxy", "ParamProxy.xml"), Copie, True)
        End Using
        Using C As New Client(Sub()
                                  Dim P = New Parametres("False", "PARIS", "1", "False", Client.Code, "127.0.0.2", "127.0.0.5", "", "0", "0", "1", "FTP", "1")
                                  Client.EcrireParametres(P)
                                  File.Copy(Copie, Path.Combine(Client.Commun, "Proxy", "ParamProxy.xml"))
                              End Sub)
            Dim F = C.Fenetre
            Assert.Equal({"127.0.0.9", "3128", "moi", "secret"}, C.Sur(Function() {F.AdresseProxy.Text, F.PortProxy.Value.ToString, F.IdProxy.Text, F.MdpProxy.Text}))
        End Using
    End Sub

    <Fact>
    Sub C23_ImportEtExport()
    End Sub

End Class
