' The jobs that talk to the local servers: connection test, reports, timers, MIB walks, remote
' requests and the brand download at start.
Imports System.Reflection
Imports System.Security.Cryptography

''' <summary>
''' Each test fills the server folders with Deposer, starts a client with a machine list written by
''' Machines, triggers a job, and then reads the log box through Messages or the server folders
''' through Attendu.
''' </summary>
Public Class ServeurTests

    ''' <summary>
    ''' The report values asserted later for the known model (serial, counter, alert) are read
    ''' through these three OIDs.
    ''' </summary>
    Const Mib As String = "<MIB><_TASKalfa_3253ci type=""Couleur"" marque=""KYOCERA"" reference=""me"" nom=""me"">" &
        "<Serie>1.3.6.1.2.1.43.5.1.1.17.1</Serie><Compteur>1.3.6.1.2.1.43.10.2.1.4.1.1</Compteur>" &
        "<Alerte>1.3.6.1.2.1.43.18.1.1.8</Alerte></_TASKalfa_3253ci></MIB>"
    ''' <summary>
    ''' The attributes here are oid, version and communaute, in lower case.
    ''' Demarrage_TelechargeMarquesEtMib compares the downloaded file with this text exactly.
    ''' </summary>
    Const Marques As String = "<Marques><KYOCERA Active=""True""><Mac oid=""1.3.6.1.2.1.25.3.2.1.3.1"" version=""v2"" communaute=""public"">00-00-00</Mac></KYOCERA></Marques>"

    Shared Function Distant(ParamArray Chemin As String()) As String
        ' Each argument becomes one segment; a segment holding a slash, such as
        ' "MIBV5/MIB512.xml", is kept whole by Path.Combine.
        Return Path.Combine({Client.Serveur}.Concat(Chemin).ToArray)
    End Function

    ''' <summary>Empties the server's folders and puts there the ID, MIB and brand files, then the (path, text) pairs given.</summary>
    Shared Sub Deposer(ParamArray Fichiers As String())
        ' Only files in the server's first-level folders are deleted; the folders stay so later
        ' lookups by name still find them.
        For Each Dossier In Directory.GetDirectories(Client.Serveur)
            For Each F In Directory.GetFiles(Dossier)
                File.Delete(F)
            Next
        Next
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ConfStdPc.xml"), Distant("ID", Client.Code & "_ID.xml"))
        File.WriteAllText(Distant("MIBV5", "MIB512.xml"), Mib)
        File.WriteAllText(Distant("MARQUES", "ConfigMac_" & Client.Code & ".xml"), Marques)
        ' Arguments are read as path and text pairs, so an odd count throws
        ' IndexOutOfRangeException on the last path.
        For i = 0 To Fichiers.Length - 1 Step 2
            File.WriteAllText(Distant(Fichiers(i)), Fichiers(i + 1))
        Next
        ' All deposited files are handed to the geneva account; the request tests expect them to
        ' be removed from the server side.
        Process.Start("sh", "-c 'chown -R geneva:geneva " & Client.Serveur & "/*'").WaitForExit()
    End Sub

    ''' <summary>A known KYOCERA (v2) and an unknown Canon (v1), with a local brand file unless told.</summary>
    Shared Function Machines(Optional Marque As Boolean = True, Optional P As Parametres = Nothing) As Action
        ' An action is returned rather than run, so the Client constructor can run it before the
        ' window loads.
        Return Sub()
                   Client.Ecrire(Path.Combine(Client.Commun, "Machines", "ListeMachines.xml"), New List(Of Machines) From {
                       New Machines("127.0.0.2", "00-00-00-00-00-00", "TASKalfa 3253ci", "Accueil", "public", "Auto", "01-12-2026", "v2", "KYOCERA"),
                       New Machines("127.0.0.4", "00-00-00-00-00-00", "Canon iR-ADV C5535", "Direction", "public", "Manuel", "01-12-2026", "v1", "CANON")})
                   ' The local brand file has one enabled entry and no Mac. Passing Marque False
                   ' leaves it absent, so only the downloaded file exists.
                   If Marque Then File.WriteAllText(Path.Combine(Client.Geneva, "MARQUES", "ConfigMac.xml"), "<Marques><KYOCERA Active=""True""/></Marques>")
                   If P IsNot Nothing Then Client.EcrireParametres(P)
               End Sub
    End Function

    Shared Function Params(TypeFTP As String, Optional Crypte As String = "0", Optional Valide As String = "False", Optional Mois As Integer = 0) As Parametres
        ' The month is shifted by Mois, so -1 gives last month's number, which
        ' TimerMensuelEtTimerCheck uses to make the tick send.
        Return New Parametres(Valide, "PARIS", DateTime.Now.AddMonths(Mois).Month.ToString, "False", Client.Code, "127.0.0.2", "127.0.0.5", "a@b.fr", "0", Crypte, "1", TypeFTP, "0")
    End Function

    ''' <summary>Runs Action on the forms' thread and returns the lines it adds to the log box.</summary>
    Shared Function Messages(C As Client, Action As Action, Optional Fin As String = "", Optional Secondes As Integer = 30) As String
        ' Only text added after this length is returned.
        Dim Avant = C.Sur(Function() C.Fenetre.AffichLogTest.Text.Length)
        C.Sur(Action)
        ' With the default Fin of "", any added text ends the wait. Secondes bounds the wait.
        Client.Attendre(Function() C.Sur(Function() C.Fenetre.AffichLogTest.Text.Length > Avant AndAlso C.Fenetre.AffichLogTest.Text.Substring(Avant).Contains(Fin)), Secondes)
        Return C.Sur(Function() C.Fenetre.AffichLogTest.Text.Substring(Avant))
    End Function

    Shared Function Attendu(ParamArray Chemin As String()) As String
        Dim F As String = Nothing
        Client.Attendre(Function()
                            ' Chemin(1) is a search pattern, so "List_MIB_*.txt" matches any
                            ' timestamped walk file.
                            F = Directory.GetFiles(Distant(Chemin(0)), Chemin(1)).FirstOrDefault
                            Return F IsNot Nothing
                        End Function, 60)
        ' The half-second pause lets an upload that has just created the file finish writing
        ' before it is read.
        Thread.Sleep(500)
        Return File.ReadAllText(F)
    End Function

    ''' <summary>The timer's tick, as its message raises it.</summary>
    Shared Sub Tic(T As Windows.Forms.Timer)
        ' OnTick raises Tick directly, so the timer does not have to be running.
        GetType(Windows.Forms.Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(T, {EventArgs.Empty})
    End Sub

    <Fact>
    Sub TestDeConnexion()
        Deposer()
        Using C As New Client(Machines())
            Dim Attendus = {"FTP: OK", "FTP: OK", "FTP: OK", "SFTP: OK"}
            ' Security indexes 0 to 2 are expected to log FTP and index 3 SFTP.
            For i = 0 To 3
                Dim Type = i
                Assert.Contains(Attendus(i), Messages(C, Sub()
                                                           C.Fenetre.FTPSecurite.SelectedIndex = Type
                                                           C.Fenetre.TestConnexionServ.PerformClick()
                                                       End Sub))
            Next
            Assert.Contains("NG", Messages(C, Sub()
                                                  C.Fenetre.MdpServ.Text = "Faux"
                                                  C.Fenetre.TestConnexionServ.PerformClick()
                                              End Sub))
            ' Empty code: the message box, closed from here.
            C.Sur(Sub() C.Fenetre.CodeCli.Text = "")
            ' The click is posted because the "Information manquante" box is modal. Running it
            ' through Sur would block until the box closed.
            C.Fenetre.BeginInvoke(New Action(Sub() C.Fenetre.TestConnexionServ.PerformClick()))
            Dim Boite As Form = Nothing
            Client.Attendre(Function()
                                Boite = C.Sur(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Text = "Information manquante"))
                                Return Boite IsNot Nothing
                            End Function)
            C.Sur(Sub() Boite.Close())
            C.Sur(Sub() C.Fenetre.CodeCli.Text = Client.Code)
            ' With the local ID files deleted, the test logs the missing-file NG.
            For Each F In Directory.GetFiles(Path.Combine(Client.Geneva, "ID"))
                File.Delete(F)
            Next
            Assert.Contains("NG (fichier manquant)", Messages(C, Sub() C.Fenetre.TestConnexionServ.PerformClick()))
        End Using
    End Sub

    <Fact>
    Sub TesterEtEnvoyerEnFTP()
        Deposer()
        Using C As New Client(Machines())
            ' The wait lasts until step 3/3 is logged, up to 60 seconds.
            Dim Log = Messages(C, Sub() C.Fenetre.TestEnvDonnees.PerformClick(), "3/3", 60)
            Assert.Contains("1/3 - Téléchargement des mises à jour: OK", Log)
            Assert.Contains("2/3 - Création du fichier: OK", Log)
            ' The Canon row has no MIB entry, so the log reports it as missing.
            Assert.Contains("Canon iR-ADV C5535] n'existe pas", Log)
            ' 1/3: the client's ID file, encrypted with the code, its rows shown; MIB and brand files.
            Dim ID = Path.Combine(Client.Geneva, "ID", Client.Code & "_ID.xml")
            ' The ID file is stored encrypted, so the server account name does not appear in plain
            ' text.
            Assert.DoesNotContain("geneva", File.ReadAllText(ID))
            ' Port 2121 comes from the downloaded ID file; the SFTP run reads 2222 instead.
            Assert.Equal("2121", C.Sur(Function() C.Fenetre.PortServ.Text))
            Assert.Contains("MIB512", C.Sur(Function() C.Fenetre.VersionMIB.Text))
            Assert.True(File.Exists(Path.Combine(Client.Geneva, "MARQUES", "ConfigMac_" & Client.Code & ".xml")))
            ' 2/3 and 3/3: one Machine, with the values its MIB entry names, plain on the server.
            Dim Rapport = Attendu("MACHINES", Client.Code & ".xml")
            ' Only the model with a MIB entry produces a Machine element.
            Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(Rapport, "<Machine>").Count)
            Assert.Contains("<Serie>W3R9Z01234</Serie>", Rapport)
            Assert.Contains("<Compteur>184233</Compteur>", Rapport)
            Assert.Contains("<Alerte>Paper jam in cassette 2</Alerte>", Rapport)
            ' The unknown model: logged, and its walk sent.
            Assert.Contains("Canon iR-ADV C5535", File.ReadAllText(Directory.GetFiles(Path.Combine(Client.Geneva, "logModelsManquant")).Single))
            ' Each walk line is OID, type and value separated by semicolons.
            Assert.Contains("1.3.6.1.2.1.1.1.0;OctetString;Canon iR-ADV C5535 version 10.02;", Attendu("MIB_INCONNUS", "List_MIB_*.txt"))
        End Using
    End Sub

    <Fact>
    Sub TesterEtEnvoyerCrypteEnSFTP()
        Deposer()
        Using C As New Client(Machines(P:=Params("SFTP", "1")), "SFTP")
            Dim Log = Messages(C, Sub() C.Fenetre.TestEnvDonnees.PerformClick(), "3/3", 60)
            Assert.Contains("1/3 - Téléchargement des mises à jour: OK", Log)
            Assert.Contains("2/3 - Création du fichier (crypté): OK", Log)
            ' The new connection file keeps the SFTP row.
            Assert.Equal("2222", C.Sur(Function() C.Fenetre.PortServ.Text))
            Assert.Equal("SFTP", MonType)
            ' The report is Base64 of Triple DES in ECB mode, keyed by the MD5 hash of that array
            ' element; ASCII decoding follows decryption.
            Dim Des As New TripleDESCryptoServiceProvider With {.Key = Crypto.MD5Hash(vtfe005.DrawForm1.BitMap05(54)), .Mode = CipherMode.ECB}
            Dim Octets = Convert.FromBase64String(Attendu("MACHINES", "CryptedX*.xml"))
            Assert.Contains("<Serie>W3R9Z01234</Serie>", System.Text.Encoding.ASCII.GetString(Des.CreateDecryptor().TransformFinalBlock(Octets, 0, Octets.Length)))
        End Using
    End Sub

    <Fact>
    Sub EchecsSignalesSansBloquerNiPerdreLeRapport()
        ' The empty MIB file replaces the valid one deposited by default.
        Deposer("MIBV5/MIB512.xml", "")
        Using C As New Client(Machines())
            ' An empty MIB database and none before: no report, and the test can be run again.
            Assert.Contains("1/3 - Téléchargement des mises à jour: NG", Messages(C, Sub() C.Fenetre.TestEnvDonnees.PerformClick(), "1/3"))
            ' A second run is only accepted once the busy flag is cleared and the cursor is back
            ' to default.
            Client.Attendre(Function() Not execution AndAlso C.Sur(Function() C.Fenetre.Cursor.Equals(Cursors.Default)))
            ' The new connection file names a port where no server listens: the report is kept.
            File.WriteAllText(Distant("MIBV5", "MIB512.xml"), Mib)
            ' The ID file is renamed to _ID2 and its port rewritten to 2199. The client then has a
            ' new connection file that names a port where nothing listens.
            File.Move(Distant("ID", Client.Code & "_ID.xml"), Distant("ID", Client.Code & "_ID2.xml"))
            File.WriteAllText(Distant("ID", Client.Code & "_ID2.xml"), File.ReadAllText(Distant("ID", Client.Code & "_ID2.xml")).Replace(">2121<", ">2199<"))
            Assert.Contains("3/3 - Envoi du fichier: NG", Messages(C, Sub() C.Fenetre.TestEnvDonnees.PerformClick(), "3/3", 60))
            ' When sending fails, the report stays in the temp folder under the client code.
            Assert.True(File.Exists(Path.Combine(Client.Geneva, "temp", Client.Code & ".xml")))
        End Using
    End Sub

    <Fact>
    Sub EnvoiDepuisLeMenuSansMessage()
        Deposer()
        Using C As New Client(Machines())
            Dim Avant = C.Sur(Function() C.Fenetre.AffichLogTest.Text)
            C.Sur(Sub() C.Fenetre.EnvoiDonnees.PerformClick())
            Assert.Contains("<Serie>W3R9Z01234</Serie>", Attendu("MACHINES", Client.Code & ".xml"))
            ' The menu send writes nothing to the log box, so its text must be unchanged.
            Assert.Equal(Avant, C.Sur(Function() C.Fenetre.AffichLogTest.Text))
        End Using
    End Sub

    <Fact>
    Sub TimerMensuelEtTimerCheck()
        Deposer()
        ' The name uses last month in the same M-yyyy format as the log file names.
        Dim Mois = DateTime.Now.AddMonths(-1).ToString("M-yyyy")
        Using C As New Client(Sub()
                                  ' The action Machines returns is invoked at once, followed by
                                  ' the two log files for last month.
                                  Machines(P:=Params("FTP", Valide:="True", Mois:=-1))()
                                  File.WriteAllText(Path.Combine(Client.Geneva, "log", "LogFile" & Mois & ".txt"), "log")
                                  File.WriteAllText(Path.Combine(Client.Geneva, "logModelsManquant", "LogFileModel" & Mois & ".txt"), "modeles")
                              End Sub)
            C.Sur(Sub() Tic(C.Fenetre.Timer1))
            ' Uploaded logs gain "_" plus the client code before the extension.
            Assert.Equal("log", Attendu("LOG", "LogFile" & Mois & "_" & Client.Code & ".txt"))
            Assert.Equal("modeles", Attendu("LOG_MODELS", "LogFileModel" & Mois & "_" & Client.Code & ".txt"))
            Assert.Contains("<Serie>W3R9Z01234</Serie>", Attendu("MACHINES", Client.Code & ".xml"))
            ' After sending, the stored month becomes the current one, so a later tick in the same
            ' month finds nothing pending.
            Assert.Equal(DateTime.Now.Month.ToString, Client.Lire(Of Parametres)(Path.Combine(Client.Commun, "Param", "Parametres.xml"))(0).Mois)
            ' TimerCheck restarts Timer1 and clears the busy flag.
            C.Sur(Sub() C.Fenetre.Timer1.Stop())
            execution = True
            ' TimerCheck is private, so it is called by reflection with Nothing as its argument.
            C.Sur(Sub() GetType(config).GetMethod("TimerCheck", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C.Fenetre, {Nothing}))
            Assert.True(C.Sur(Function() C.Fenetre.Timer1.Enabled))
            Assert.False(execution)
        End Using
    End Sub

    <Theory>
    <InlineData("FTP")>
    <InlineData("SFTP")>
    Sub Demarrage_TelechargeMarquesEtMib(TypeFTP As String)
        Deposer()
        ' With no local brand file, the start-up download is the only source of it.
        Using C As New Client(Machines(False), TypeFTP)
            ' The MIB name shown in VersionMIB marks that the download ended; both files must then
            ' equal the server's copies.
            Client.Attendre(Function() C.Sur(Function() C.Fenetre.VersionMIB.Text).Contains("MIB512"))
            Assert.Equal(Mib, File.ReadAllText(Path.Combine(Client.Geneva, "MIBV5", "MIB512.xml")))
            Assert.Equal(Marques, File.ReadAllText(Path.Combine(Client.Geneva, "MARQUES", "ConfigMac_" & Client.Code & ".xml")))
        End Using
    End Sub

    <Fact>
    Sub EnvoiMibParClicDroit()
        Deposer()
        Using C As New Client(Machines())
            C.Sur(Sub()
                      C.Fenetre.TableauImp.Handle.ToString() ' the list as shown, so that it keeps a selection
                      ' Node 1 is the machine with no MIB entry.
                      C.Fenetre.TableauImp.Nodes(1).Selected = True
                      C.Fenetre.ClicDroitMib.PerformClick()
                  End Sub)
            Dim Walk = Attendu("MIB_INCONNUS", "List_MIB_*.txt")
            Assert.StartsWith("1.3.6.1.2.1.1.1.0;OctetString;Canon iR-ADV C5535 version 10.02;", Walk)
            Assert.Contains("1.3.6.1.2.1.43.5.1.1.17.1;OctetString;", Walk)
            ' Timer2 must be disabled once the walk has been sent.
            Assert.False(C.Sur(Function() C.Fenetre.Timer2.Enabled))
        End Using
    End Sub

    <Fact>
    Sub DemandeMibDistante()
        ' The request names the 1.3.6.1.2.1.1 subtree, so the walk must stop before 1.3.6.1.2.1.4.
        Deposer("MIB_RECUP_MANUEL/" & Client.Code & ".xml", "<Demande><Machine ip=""127.0.0.4"" nom=""Canon"" oid=""1.3.6.1.2.1.1"" version=""v1"" communaute=""public""/></Demande>")
        Using C As New Client(Machines())
            C.Sur(Sub() C.Fenetre.EnvoiDonnees.PerformClick())
            Dim Walk = Attendu("MIB_RECUP_MANUEL", "List_MIB_*.txt")
            Assert.StartsWith("1.3.6.1.2.1.1.1.0;OctetString;Canon iR-ADV C5535 version 10.02;", Walk)
            Assert.DoesNotContain("1.3.6.1.2.1.4", Walk)
            ' The processed request is removed from the server.
            Assert.False(File.Exists(Distant("MIB_RECUP_MANUEL", Client.Code & ".xml")))
        End Using
    End Sub

    <Fact>
    Sub DemandeMalFormeeSupprimeeSansTraitement()
        ' The request lacks the name, OID, version and community attributes. It is deleted, no
        ' walk is produced, and the report is still sent.
        Deposer("MIB_RECUP_MANUEL/" & Client.Code & ".xml", "<Demande><Machine ip=""127.0.0.4""/></Demande>")
        Using C As New Client(Machines())
            C.Sur(Sub() C.Fenetre.EnvoiDonnees.PerformClick())
            Attendu("MACHINES", Client.Code & ".xml")
            ' The temp2 copy of the request must also go.
            Client.Attendre(Function() Not File.Exists(Path.Combine(Client.Geneva, "temp2", Client.Code & ".xml")))
            Assert.Empty(Directory.GetFiles(Distant("MIB_RECUP_MANUEL")))
        End Using
    End Sub

    <Fact>
    Sub ModificationDistante()
        ' The location "Hall" is stored in upper case, as a typed location is in the cell editor.
        Deposer("MODIFICATION/" & Client.Code & ".xml", "<Modif><Client code=""CLI43"" ville=""LYON"" mail=""x@y.fr""/>" &
                "<Machine ip=""127.0.0.2"" loc=""Hall"" modele=""TASKalfa 3253ci""/><Parametre crypt=""1"" scan=""1"" anonyme=""0""/></Modif>")
        Using C As New Client(Machines())
            C.Sur(Sub() C.Fenetre.EnvoiDonnees.PerformClick())
            ' Both files are written again by the report's thread: read them until the changes show.
            Dim Attendus = {"<CodeCli>CLI43</CodeCli>", "<VilleCli>LYON</VilleCli>", "<MailCli>x@y.fr</MailCli>", "<TransfertCrypted>1</TransfertCrypted>", "<AutoScan>1</AutoScan>", "<ModeAnonyme>0</ModeAnonyme>", "<Localisation>HALL</Localisation>"}
            Client.Attendre(Function()
                                Dim Lu = File.ReadAllText(Path.Combine(Client.Commun, "Param", "Parametres.xml")) & File.ReadAllText(Path.Combine(Client.Commun, "Machines", "ListeMachines.xml"))
                                Return Attendus.All(Function(A) Lu.Contains(A))
                            End Function)
            ' The processed modification request is removed from the server.
            Assert.False(File.Exists(Distant("MODIFICATION", Client.Code & ".xml")))
        End Using
    End Sub

End Class
