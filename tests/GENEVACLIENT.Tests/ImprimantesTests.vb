' The printer list against the SNMP agents on 127.0.0.2-5; GetMac of the client.
' Loopback addresses have MAC 00-00-00-00-00-00, so the brand file's enabled KYOCERA carries 00-00-00.
Imports System.Reflection

''' <summary>
''' Each test starts a client from files written before its window loads. It then drives the printer
''' tab on the window's thread through C.Sur and checks the rows shown in TableauImp against the
''' files the window writes.
''' </summary>
Public Class ImprimantesTests

    ''' <summary>
    ''' Brand file read by the client. EcrireMarques rewrites it mid-test, and
    ''' ListeDesMarquesEnregistree expects the window to replace it with a copy renamed after the
    ''' client code.
    ''' </summary>
    Shared ReadOnly Marques As String = Path.Combine(Client.Geneva, "MARQUES", "ConfigMac.xml")
    ''' <summary>
    ''' Machine list file. Tests read it back to check that a change made in the window was saved,
    ''' not only shown.
    ''' </summary>
    Shared ReadOnly Liste As String = Path.Combine(Client.Commun, "Machines", "ListeMachines.xml")

    Shared Sub EcrireMarques(Prefixe As String)
        ' The enabled entry's Mac text is the given prefix, and the disabled entry keeps a fixed
        ' prefix. Passing a prefix that the all-zero loopback MAC does not start with sends a new
        ' address down the path used for prefixes not in the file.
        File.WriteAllText(Marques, "<Marques><!-- marques --><KYOCERA Active=""True""><Mac Oid=""1.3.6.1.2.1.25.3.2.1.3.1"" Snmp=""v2"" Communaute=""public"">" & Prefixe &
                          "</Mac></KYOCERA><RICOH Active=""False""><Mac Oid=""1.3.6.1.2.1.1.1.0"" Snmp=""v2"" Communaute=""public"">00-26-73</Mac></RICOH></Marques>")
    End Sub

    ''' <summary>The client started with the brand file and a list of rows (IP, MAC), unlocked.</summary>
    Shared Function Demarrer(Lignes As String(), Optional IpDebut As String = "127.0.0.2", Optional IpFin As String = "127.0.0.254", Optional Mois As String = Nothing) As Client
        ' The setup action is given to the Client constructor, so parameters, brand file and list
        ' are on disk when the client first reads them.
        Dim C As New Client(Sub()
                                ' With Mois given, the month field takes it and the ninth argument
                                ' becomes "1"; otherwise it is the current month and "0".
                                ' ScanMensuelAutomatique passes "13", which DateTime.Now.Month
                                ' never equals.
                                Client.EcrireParametres(New Parametres("False", "PARIS", If(Mois, DateTime.Now.Month.ToString), "False", Client.Code, IpDebut, IpFin, "a@b.fr", If(Mois Is Nothing, "0", "1"), "0", "1", "FTP", "0"))
                                EcrireMarques("00-00-00")
                                ' Each row is split on a space, the first part being the IP and
                                ' the second the MAC. The other fields are fixed, with the method
                                ' "Manuel". A row without a space throws IndexOutOfRangeException.
                                Client.Ecrire(Liste, Lignes.Select(Function(L) New Machines(L.Split(" "c)(0), L.Split(" "c)(1), "Ancien", "Accueil", "public", "Manuel", "01-12-2026", "v2", "Null")).ToList)
                            End Sub)
        ' The password is typed before the third tab is checked, both on the window's thread.
        C.Sur(Sub()
                  mdp.MotDePasse.Text = "12345678"
                  C.Fenetre.MetroTabItem3.Checked = True
              End Sub)
        Return C
    End Function

    Shared Sub Lever(Objet As Object, Evenement As String, Optional e As EventArgs = Nothing)
        ' GetMethod matches the parameter type exactly, so the runtime type of e picks the
        ' overload, for example KeyEventArgs for OnKeyDown. With no e, a method taking EventArgs
        ' must exist, or GetMethod returns Nothing and the Invoke throws.
        Objet.GetType.GetMethod("On" & Evenement, BindingFlags.Instance Or BindingFlags.NonPublic,
                                Nothing, {If(e, EventArgs.Empty).GetType}, Nothing).Invoke(Objet, {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>Each row as "IP|MAC|model|location|method|image".</summary>
    Shared Function Lignes(C As Client) As String()
        ' Rows come back in tree order, each ending with the first cell's image index. That index
        ' is 1, 0 or -1, and the detection, scan and ping tests check it.
        Return C.Sur(Function() C.Fenetre.TableauImp.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(
            Function(N) String.Join("|", {"IPAdresse", "MacAdresse", "Modele", "Localisation", "MethodeAjout"}.Select(Function(Col) N.Cells.GetByColumnName(Col).Text)) & "|" & N.Cells(0).Images.ImageIndex).ToArray)
    End Function

    ''' <summary>Types Texte in the open cell editor and presses Enter; Boite gets the caption of a message box it opens (closed with OK).</summary>
    Shared Function Saisir(C As Client, Texte As String) As String
        ' The Enter is posted rather than run through Sur because handling it may open a modal box
        ' that holds the window's thread. The test thread has to stay free to find that box and
        ' close it.
        Dim Appel = C.Fenetre.BeginInvoke(Sub()
                                              ' The open cell editor is taken as the last TextBox
                                              ' among the tree parent's controls.
                                              Dim Editeur = C.Fenetre.TableauImp.Parent.Controls.Cast(Of Control).Last(Function(T) T.GetType Is GetType(TextBox))
                                              Editeur.Text = Texte
                                              Lever(Editeur, "KeyDown", New KeyEventArgs(Keys.Enter))
                                          End Sub)
        Dim Boite As Form = Nothing
        ' The loop ends either when the posted call has finished without a box or when a modal
        ' form appears. It polls every 100 ms and has no time limit.
        While Not Appel.IsCompleted And Boite Is Nothing
            Thread.Sleep(100)
            Boite = C.Sur(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Modal))
        End While
        If Boite Is Nothing Then Return Nothing
        Dim Titre = C.Sur(Function() Boite.Text)
        ' Setting DialogResult on a modal form closes it, which lets the posted call return.
        ' EndInvoke then waits for that call and rethrows anything it raised.
        C.Sur(Sub() Boite.DialogResult = DialogResult.OK)
        C.Fenetre.EndInvoke(Appel)
        Return Titre
    End Function

    <Fact>
    Sub DetectionSurLaPlageComplete()
        ' The range starts at the first loopback host and keeps the default end, so 254 addresses
        ' are scanned. The list row lies outside that range and has to survive the scan.
        Using C = Demarrer({"127.0.1.5 00-00-00-00-00-00"}, "127.0.0.1")
            Dim F = C.Fenetre
            C.Sur(Sub() F.DetectionMachine.PerformClick())
            ' Both buttons are disabled as soon as the click is handled; Or evaluates both sides.
            Assert.False(C.Sur(Function() F.DetectionMachine.Enabled Or F.Valider.Enabled))
            ' The bar moves while the 254 addresses are scanned, until the buttons come back.
            Dim Vu = 0, Fin = DateTime.Now.AddSeconds(120)
            While Not C.Sur(Function() F.DetectionMachine.Enabled And F.Valider.Enabled And F.ListeMarques.Enabled)
                Assert.True(DateTime.Now < Fin)
                Vu = Math.Max(Vu, C.Sur(Function() F.ProgressBar.Value))
                Thread.Sleep(20)
            End While
            Assert.True(Vu > 50)
            ' The last address's work item ends the scan without waiting for the others: a mark queued after them.
            Dim Libres, Max, Ports As Integer, Marque As New ManualResetEvent(False)
            ' The marker is queued from the window's thread after the scan's work items, so once
            ' it has run they have at least been started.
            C.Sur(Sub() ThreadPool.QueueUserWorkItem(Sub(Etat) Marque.Set()))
            Client.Attendre(Function()
                                If Not Marque.WaitOne(0) Then Return False
                                ThreadPool.GetAvailableThreads(Libres, Ports)
                                ThreadPool.GetMaxThreads(Max, Ports)
                                ' CInt(True) is -1 in VB, so on a pool thread the check expects
                                ' Max - 1 free workers, the current thread being busy. Elsewhere
                                ' it expects all Max to be free.
                                Return Libres = Max + CInt(Thread.CurrentThread.IsThreadPoolThread)
                            End Function)
            ' Expects three rows: the kept manual row and two found by the scan.
            Client.Attendre(Function() Lignes(C).Length = 3)
            ' 127.0.0.4 answers v1 only, 127.0.0.5 is a RICOH, unchecked in the brand list.
            Assert.Equal({"127.0.1.5|00-00-00-00-00-00|Ancien|Accueil|Manuel|0",
                          "127.0.0.2|00-00-00-00-00-00|TASKalfa 3253ci||Auto|1",
                          "127.0.0.3|00-00-00-00-00-00|KONICA MINOLTA bizhub C258||Auto|1"}, Lignes(C).OrderBy(Function(L) L.Contains("KONICA")).ToArray)
            ' The count restarts when the bar shows its first step, which parallel work items may pass.
            Assert.Matches("^[12] machines? trouvées?$", C.Sur(Function() F.NbMachinesFound.Text))
            ' The list file is written after the rows appear, so the test waits for one detected
            ' model there before asserting the other.
            Client.Attendre(Function() File.ReadAllText(Liste).Contains("KONICA MINOLTA bizhub C258"))
            Assert.Contains("TASKalfa 3253ci", File.ReadAllText(Liste))
        End Using
    End Sub

    <Fact>
    Sub ErreurSurLaDerniereAdresseRendLaDetection()
        ' With the range ending at the fifth loopback host, the last address is reached quickly.
        Using C = Demarrer({"127.0.0.2 00-00-00-00-00-00"}, IpFin:="127.0.0.5")
            ' A brand entry without its OID, version and community: each answering address fails.
            File.WriteAllText(Marques, "<Marques><KYOCERA Active=""True""><Mac>00-00-00</Mac></KYOCERA></Marques>")
            ' With the list file deleted, its reappearance marks that detection has finished
            ' writing.
            File.Delete(Liste)
            C.Sur(Sub() C.Fenetre.DetectionMachine.PerformClick())
            Client.Attendre(Function() C.Sur(Function() C.Fenetre.DetectionMachine.Enabled) And File.Exists(Liste))
            ' The log name uses the current month without zero padding and a four-digit year, and
            ' the log must hold the code x024bis.
            Assert.Contains("x024bis", File.ReadAllText(Path.Combine(Client.Geneva, "log", "LogFile" & DateTime.Now.ToString("M-yyyy") & ".txt")))
        End Using
    End Sub

    <Fact>
    Sub ScanMensuelAutomatique()
        ' Month "13" never matches the current month, so the tick starts the monthly scan.
        Using C = Demarrer({"127.0.0.3 00-1B-A9-12-34-56"}, IpFin:="127.0.0.5", Mois:="13")
            Dim F = C.Fenetre
            C.Sur(Sub() Lever(F.Timer1, "Tick"))
            ' The list row with a non-loopback MAC is gone afterwards. Only the two scanned rows
            ' remain, both marked Auto and with image index -1, unlike the button-started scan.
            Client.Attendre(Function() Lignes(C).Length = 2 AndAlso Lignes(C).All(Function(L) L.Contains("|Auto|")))
            Assert.Equal({"127.0.0.2|00-00-00-00-00-00|TASKalfa 3253ci||Auto|-1",
                          "127.0.0.3|00-00-00-00-00-00|KONICA MINOLTA bizhub C258||Auto|-1"}, Lignes(C).OrderBy(Function(L) L).ToArray)
        End Using
    End Sub

    <Fact>
    Sub AjoutParIP()
        Using C = Demarrer({"127.0.0.2 00-00-00-00-00-00"})
            Dim F = C.Fenetre
            ' Brand file's OID (hrDeviceDescr, v2).
            C.Sur(Sub() F.AjouterIP.PerformClick())
            ' Nothing means no message box opened; the new row is appended as the second node.
            Assert.Null(Saisir(C, "127.0.0.3"))
            Assert.Equal("127.0.0.3|00-00-00-00-00-00|KONICA MINOLTA bizhub C258||Manuel|1", Lignes(C)(1))
            Assert.Contains("KONICA MINOLTA bizhub C258", File.ReadAllText(Liste))
            ' Duplicate, then an address without agent: the new row goes.
            C.Sur(Sub() F.AjouterIP.PerformClick())
            ' Entering an address already in the list opens a box captioned "Erreur".
            Assert.Equal("Erreur", Saisir(C, "127.0.0.2"))
            C.Sur(Sub() F.AjouterIP.PerformClick())
            ' An address with no agent opens no box, and the row count stays at two.
            Assert.Null(Saisir(C, "127.0.0.9"))
            Assert.Equal(2, Lignes(C).Length)
            ' Prefix not in the brand file: generic path, v2 fails, v1 kept, sysDescr for Canon.
            EcrireMarques("00-17-C8")
            C.Sur(Sub() F.AjouterIP.PerformClick())
            Assert.Null(Saisir(C, "127.0.0.4"))
            Assert.Equal("127.0.0.4|00-00-00-00-00-00|Canon iR-ADV C5535||Manuel|1", Lignes(C)(2))
            ' The SnmpTypeUse column records the version that answered.
            Assert.Equal("v1", C.Sur(Function() F.TableauImp.Nodes(2).Cells.GetByColumnName("SnmpTypeUse").Text))
            Assert.Contains("Canon iR-ADV C5535", File.ReadAllText(Liste))
        End Using
    End Sub

    <Fact>
    Sub LocalisationNettoyeeEtEnregistree()
        Using C = Demarrer({"127.0.0.2 00-00-00-00-00-00"})
            ' BeginEdit opens the editor on the cell at index 3 of the first row.
            C.Sur(Sub() C.Fenetre.TableauImp.Nodes(0).BeginEdit(3, ""))
            Assert.Null(Saisir(C, " Salle réunion 2!"))
            ' " Salle réunion 2!" becomes "SALLE_REUNION_2": it is trimmed, uppercased, the accent
            ' is dropped, the space becomes an underscore and the "!" is removed.
            Assert.Equal("SALLE_REUNION_2", C.Sur(Function() C.Fenetre.TableauImp.Nodes(0).Cells.GetByColumnName("Localisation").Text))
            Assert.Contains("SALLE_REUNION_2", File.ReadAllText(Liste))
        End Using
    End Sub

    <Fact>
    Sub SuppressionBoutonEtTouche()
        Using C = Demarrer({"127.0.0.2 00-00-00-00-00-00", "127.0.0.3 00-00-00-00-00-00", "127.0.0.4 00-00-00-00-00-00"})
            Dim F = C.Fenetre
            C.Sur(Sub()
                      F.TableauImp.Nodes(1).Selected = True
                      F.SupprimerIP.PerformClick()
                  End Sub)
            ' The file is read without waiting, so the button must save before PerformClick
            ' returns.
            Assert.DoesNotContain("127.0.0.3", File.ReadAllText(Liste))
            C.Sur(Sub()
                      F.TableauImp.Nodes(0).Selected = True
                      ' After the middle row is removed, node 0 is still the first row. The Delete
                      ' key removes it, leaving only the third address.
                      Lever(F.TableauImp, "KeyDown", New KeyEventArgs(Keys.Delete))
                  End Sub)
            Assert.Equal({"127.0.0.4"}, Client.Lire(Of Machines)(Liste).Select(Function(M) M.Ip).ToArray)
            Assert.Equal(1, Lignes(C).Length)
        End Using
    End Sub

    <Fact>
    Sub PingDeLaListe()
        Using C = Demarrer({"127.0.0.2 00-00-00-00-00-00", "127.0.0.9 00-00-00-00-00-00"})
            C.Sur(Sub() C.Fenetre.PingListe.PerformClick())
            ' Every loopback address answers echo, including one with no SNMP agent, so both rows
            ' get image index 1.
            Client.Attendre(Function() Lignes(C).All(Function(L) L.EndsWith("|1")))
            ' No echo answered: the cross.
            File.WriteAllText("/proc/sys/net/ipv4/icmp_echo_ignore_all", "1")
            Try
                C.Sur(Sub() C.Fenetre.PingListe.PerformClick())
                Client.Attendre(Function() Lignes(C).All(Function(L) L.EndsWith("|0")))
            Finally
                File.WriteAllText("/proc/sys/net/ipv4/icmp_echo_ignore_all", "0")
            End Try
        End Using
    End Sub

    <Fact>
    Sub PageWebSurDoubleClic()
        ' Mono runs a URL found as a program on PATH (its xdg-open fallback never starts): http:/127.0.0.3 there records its call.
        Dim Dossier = Path.Combine(Path.GetTempPath, "geneva-web")
        Dim Recu = Path.Combine(Dossier, "recu")
        Directory.CreateDirectory(Path.Combine(Dossier, "http:"))
        File.Delete(Recu)
        ' The script writes the path it was started as ($0) to the recu file.
        File.WriteAllText(Path.Combine(Dossier, "http:", "127.0.0.3"), "#!/bin/sh" & vbLf & "echo ""$0"" > " & Recu & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(Dossier, "http:", "127.0.0.3")).WaitForExit()
        Dim Chemin = Environment.GetEnvironmentVariable("PATH")
        ' The temporary folder is put first on PATH, and the Finally block restores the saved
        ' value.
        Environment.SetEnvironmentVariable("PATH", Dossier & ":" & Chemin)
        Try
            Using C = Demarrer({"127.0.0.3 00-00-00-00-00-00"})
                Dim T = C.Fenetre.TableauImp
                C.Sur(Sub()
                          ' Image index 1, the value a successful ping gives, is set on the row
                          ' before it is double-clicked.
                          T.Nodes(0).Cells(0).Images.ImageIndex = 1
                          Dim Ligne = T.Nodes(0).Bounds
                          ' The click lands 20 px right of and 3 px below the row's top-left
                          ' corner, inside its first cell.
                          Lever(T, "MouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, Ligne.Left + 20, Ligne.Top + 3, 0))
                      End Sub)
                Client.Attendre(Function() File.Exists(Recu))
                Assert.EndsWith("/http://127.0.0.3", File.ReadAllText(Recu).Trim)
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", Chemin)
        End Try
    End Sub

    <Fact>
    Sub ListeDesMarquesEnregistree()
        Using C = Demarrer({"127.0.0.2 00-00-00-00-00-00"})
            Dim L = C.Fenetre.ListeMarques
            C.Sur(Sub()
                      ' The first Click and the second Click bracket the two check changes; after
                      ' that the file is renamed.
                      Lever(L, "Click")
                      L.Nodes(0).Checked = False
                      L.Nodes(1).Checked = True
                      Lever(L, "Click")
                  End Sub)
            Dim Renomme = Path.Combine(Client.Geneva, "MARQUES", "ConfigMac_" & Client.Code & ".xml")
            Client.Attendre(Function() File.Exists(Renomme))
            ' The original brand file must be gone once the renamed copy exists.
            Assert.False(File.Exists(Marques))
            Dim Xml = File.ReadAllText(Renomme)
            Assert.Contains("<KYOCERA Active=""False"">", Xml)
            Assert.Contains("<RICOH Active=""True"">", Xml)
        End Using
    End Sub

    Shared Sub Ip(Arguments As String)
        ' Runs the ip command and waits for it to exit; adding links and neighbour entries needs
        ' root.
        Process.Start("ip", Arguments).WaitForExit()
    End Sub

    <Fact>
    Sub GetMac_LitLaTableDesVoisins()
        Using C = Demarrer({})
            ' Loopback addresses read back as six zero bytes.
            Assert.Equal("00-00-00-00-00-00", C.Fenetre.GetMac("127.0.0.1"))
            ' A permanent entry on an interface that stays down: nothing is sent.
            Ip("link add gvtest0 type veth peer name gvtest1")
            ' The entry is permanent and sits on an interface that is never brought up. GetMac can
            ' only get this MAC from the neighbour table, where the colon form becomes uppercase
            ' with dashes.
            Ip("neigh add 10.254.254.2 lladdr 00:1b:a9:12:34:56 dev gvtest0 nud permanent")
            Try
                Assert.Equal("00-1B-A9-12-34-56", C.Fenetre.GetMac("10.254.254.2"))
            Finally
                ' Deleting one end of the veth pair also removes its peer.
                Ip("link del gvtest0")
            End Try
        End Using
    End Sub

End Class
