' Tests of the service's jobs, through ModuleService as Service1 joins it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets a new instance, so the constructor rebuilds the Geneva tree and Dispose deletes
''' it around every test. Parallel runs are turned off because all tests share that one folder, the
''' event log and the module-level globals.
''' </summary>
Public Class ServiceTests
    Implements IDisposable

    ''' <summary>
    ''' The tests expect the service under test to read and write under this same root, in its
    ''' Param, ID, MARQUES, Machines, log and temp subfolders.
    ''' </summary>
    Shared ReadOnly Geneva As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Geneva")

    ''' <summary>The service as ServiceBase.Run drives it.</summary>
    Class ServiceSousTest
        Inherits Service1
        ''' <summary>
        ''' OnStart and OnStop are protected, so this subclass exposes them; OnStart gets Nothing in
        ''' place of the start arguments.
        ''' </summary>
        Sub Demarrer()
            OnStart(Nothing)
        End Sub
        Sub Arreter()
            OnStop()
        End Sub
    End Class

    ''' <summary>
    ''' The module-level globals are reset here so that a value left by an earlier test cannot make
    ''' a later assertion pass.
    ''' </summary>
    Public Sub New()
        If Directory.Exists(Geneva) Then Directory.Delete(Geneva, True)
        For Each Dossier In {"Param", "ID", "MARQUES", "Machines", "log"}
            Directory.CreateDirectory(Path.Combine(Geneva, Dossier))
        Next
        ' Journal reads back the messages from this log, and the tests match logged codes against
        ' them.
        EventLog1 = New EventLog("Application", ".", "GENEVA")
        MonHost = Nothing : MonType = Nothing : TABLEAU_MARQUES = Nothing : TABLEAU_MACHINES = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Geneva, True)
    End Sub

    ''' <summary>
    ''' Writes the list with the same List(Of T) XmlSerializer shape that the loaders are expected
    ''' to accept.
    ''' </summary>
    Shared Sub Ecrire(Of T)(Fichier As String, Liste As List(Of T))
        Using Flux = File.Create(Path.Combine(Geneva, Fichier))
            Dim Serialiseur As New XmlSerializer(GetType(List(Of T)))
            Serialiseur.Serialize(Flux, Liste)
        End Using
    End Sub

    Shared Sub EcrireParametres(IpDebut As String, IpFin As String, TypeFTP As String)
        ' The fifth argument is the client code, the sixth and seventh are the scan range bounds,
        ' and the last is the transfer type.
        Ecrire("Param/Parametres.xml", New List(Of Parametres) From {
            New Parametres("True", "PARIS", "1", "False", "CLI42", IpDebut, IpFin, "a@b.fr", "1", "1", "1.0", "5", "1", TypeFTP)})
    End Sub

    ''' <summary>A plain connection file as the server's ID folder holds it, encrypted by the program with the client code.</summary>
    Shared Sub EcrireID(Code As String, Optional MotDePasseSFTP As String = "GenevaTest1")
        ' There is one row per transfer type, and only the SFTP row's password can vary, so a test
        ' can tell which row was picked.
        Ecrire("ID/ID_CLI42.xml", New List(Of ParamConnexion) From {
            New ParamConnexion("127.0.0.1", "2121", "geneva", "GenevaTest1", "FTP"),
            New ParamConnexion("127.0.0.1", "9990", "geneva", "GenevaTest1", "SSL"),
            New ParamConnexion("127.0.0.1", "2121", "geneva", "GenevaTest1", "TLS"),
            New ParamConnexion("127.0.0.1", "2222", "geneva", MotDePasseSFTP, "SFTP")})
        ' After this call the file can only be read back with the same code; the AUTRECODE case
        ' later shows that a different code is rejected.
        Assert.Equal("OK", Crypto.Encrypt("ID_CLI42.xml", Code))
    End Sub

    Shared Function Journal() As String
        Return String.Join(Environment.NewLine, EventLog1.Entries.Cast(Of EventLogEntry).Select(Function(E) E.Message))
    End Function

    <Fact>
    Sub ParametresChargesAvecLaPlageDeScan()
        EcrireParametres("127.0.0.2", "127.0.0.5", "FTP")
        Assert.Equal("OK", RecupListeParametres())
        Assert.Equal("CLI42", ParamCodeCli)
        Assert.Equal("127.0.0.", IpLocale)
        Assert.Equal(2, ChiffreDebutPlageScan)
        Assert.Equal(5, ChiffreFinPlageScan)

        ' An empty start address falls back to 1, and a Nothing transfer type falls back to SFTP.
        EcrireParametres("", "127.0.0.9", Nothing)
        RecupListeParametres()
        Assert.Equal(1, ChiffreDebutPlageScan)
        Assert.Equal(9, ChiffreFinPlageScan)
        Assert.Equal("SFTP", ParamTypeFTP)
    End Sub

    <Fact>
    Sub ParametresManquantsJournalises()
        ' The Param folder exists but is empty, so loading fails and the log names the missing
        ' file.
        Assert.Equal("NG", RecupListeParametres())
        Assert.Contains("Parametres.xml", Journal())
    End Sub

    <Fact>
    Sub FichierIDDecrypteEtLigneChoisieParTypeFTP()
        EcrireParametres("127.0.0.2", "127.0.0.5", "SFTP")
        RecupListeParametres()
        ' The accented password checks that the encrypt and decrypt round trip keeps non-ASCII
        ' characters.
        EcrireID("CLI42", "Mötdepässe")
        Assert.Equal("OK", RecupListeID())
        Assert.Equal("SFTP", MonType)
        Assert.Equal("2222", MonPort)
        Assert.Equal("127.0.0.1", MonHost)
        Assert.Equal("Mötdepässe", MonPassWord)
    End Sub

    <Fact>
    Sub Rapport_CrypteSansPerteNiAccents()
        Dim Rapport = Path.Combine(Geneva, "CLI42.xml")
        ' The bytes are Latin-1, so "é" is a single byte; the test then requires a byte-exact
        ' round trip.
        Dim Contenu = System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes("<Localisation>Réception</Localisation>")
        File.WriteAllBytes(Rapport, Contenu)
        ' Without the temp folder the encrypted copy cannot be written: the report stays.
        Assert.Equal("NG", Crypto.EncryptBlocTxT(Rapport, "CLI42"))
        Assert.Equal(Contenu, File.ReadAllBytes(Rapport))
        Directory.CreateDirectory(Path.Combine(Geneva, "temp"))
        Assert.Equal("OK", Crypto.EncryptBlocTxT(Rapport, "CLI42"))
        Assert.False(File.Exists(Rapport))
        ' The cipher is rebuilt independently here: TripleDES in ECB mode, keyed with
        ' Crypto.MD5Hash of the program's own seed.
        Dim Des As New System.Security.Cryptography.TripleDESCryptoServiceProvider With {.Key = Crypto.MD5Hash(vtfe005.DrawForm1.BitMap05(54)), .Mode = System.Security.Cryptography.CipherMode.ECB}
        ' Single also asserts that exactly one file was written to temp, holding Base64 text.
        Dim Octets = Convert.FromBase64String(File.ReadAllText(Directory.GetFiles(Path.Combine(Geneva, "temp")).Single))
        Assert.Equal(Contenu, Des.CreateDecryptor().TransformFinalBlock(Octets, 0, Octets.Length))
    End Sub

    <Fact>
    Sub FichierIDIndecryptableOuManquantJournalise()
        EcrireParametres("127.0.0.2", "127.0.0.5", "FTP")
        RecupListeParametres()
        ' With no ID file the expected code is x00260; with a file encrypted under another code it
        ' is x00259.
        Assert.Equal("NG", RecupListeID())
        Assert.Contains("x00260", Journal())
        EcrireID("AUTRECODE")
        Assert.Equal("NG", RecupListeID())
        Assert.Contains("x00259", Journal())
    End Sub

    <Fact>
    Sub SeulesLesMarquesActiveesSontChargees()
        ' The XML comment node and the RICOH element marked False must both be skipped.
        File.WriteAllText(Path.Combine(Geneva, "MARQUES", "ConfigMac.xml"),
            "<Marques><!-- liste --><KONICA_MINOLTA Active=""True""/><RICOH Active=""False""/><CANON Active=""True""/></Marques>")
        Assert.Equal("OK", ChargementListeMarque())
        ' Element order is kept, and the underscore in the element name comes back as a space.
        Assert.Equal({"KONICA MINOLTA", "CANON"}, TABLEAU_MARQUES)
    End Sub

    <Fact>
    Sub ListeMachinesChargeeEtEnregistree()
        Assert.Equal("NG", RecupListeMachine())
        Assert.Contains("ListeMachines.xml", Journal())

        Ecrire("Machines/ListeMachines.xml", New List(Of Machines) From {
            New Machines("127.0.0.2", "00-1B-A9-12-34-56", "bizhub C224", "Accueil", "public", "Auto", "01-12-2026", "v2", "KONICA MINOLTA")})
        Assert.Equal("OK", RecupListeMachine())
        ' TABLEAU_MACHINES has one row per machine, with columns in constructor order: 2 is the
        ' model and 8 is the brand.
        Assert.Equal("bizhub C224", TABLEAU_MACHINES(0, 2))
        Assert.Equal("KONICA MINOLTA", TABLEAU_MACHINES(0, 8))
    End Sub

    <Theory>
    <InlineData("FTP")>
    <InlineData("SSL")>
    <InlineData("TLS")>
    <InlineData("SFTP")>
    Sub ConnexionAuServeurJournalisee(TypeFTP As String)
        EcrireParametres("127.0.0.2", "127.0.0.5", TypeFTP)
        Dim Service As New ServiceSousTest
        ' The ID file is written after construction but before Demarrer, so OnStart is what reads
        ' it.
        EcrireID("CLI42")
        Service.Demarrer()
        Assert.Equal(TypeFTP, MonType)
        Assert.Contains("- Connexion au serveur " & TypeFTP & " 127.0.0.1 : OK", Journal())
    End Sub

    <Fact>
    Sub ArretEnregistreMachinesEtParametres()
        EcrireParametres("127.0.0.2", "127.0.0.5", "FTP")
        Ecrire("Machines/ListeMachines.xml", New List(Of Machines) From {
            New Machines("127.0.0.3", "00-1B-A9-12-34-57", "MP C3004", "Compta", "public", "Manuel", "01-12-2026", "v1", "RICOH")})
        Dim Service As New ServiceSousTest
        Service.Demarrer()
        ' Both files are deleted after start, so OnStop must write them from the state it holds in
        ' memory.
        File.Delete(Path.Combine(Geneva, "Machines", "ListeMachines.xml"))
        Directory.Delete(Path.Combine(Geneva, "Param"), True)
        Service.Arreter()
        ' The settings' folder is gone: the failed save is logged.
        Assert.Contains("x950", Journal())
        ' Once the folder is recreated, a second stop must succeed in writing both files.
        Directory.CreateDirectory(Path.Combine(Geneva, "Param"))
        Service.Arreter()

        Assert.Contains("MP C3004", File.ReadAllText(Path.Combine(Geneva, "Machines", "ListeMachines.xml")))
        Dim Relu = CType(New XmlSerializer(GetType(List(Of Parametres))).Deserialize(File.OpenRead(Path.Combine(Geneva, "Param", "Parametres.xml"))), List(Of Parametres))(0)
        Assert.Equal("CLI42", Relu.CodeCli)
        Assert.Equal("127.0.0.5", Relu.IpFin)
        ' The saved version differs from the "1.0" written at setup, so saving replaces that
        ' field.
        Assert.Equal("12.6 (serveur, 64 bits)", Relu.VersionProg)
    End Sub

    Shared Sub Ip(Arguments As String)
        ' This runs the Linux ip tool and waits for it to finish, so the next step sees the
        ' change.
        Process.Start("ip", Arguments).WaitForExit()
    End Sub

    <Fact>
    Sub GetMac_LitLaTableDesVoisins()
        ' Loopback has no neighbour entry, and the expected result for that case is all zeros.
        Assert.Equal("00-00-00-00-00-00", GetMac("127.0.0.1"))
        ' A permanent entry on an interface that stays down: nothing is sent.
        Ip("link add gvtest0 type veth peer name gvtest1")
        Ip("neigh add 10.254.254.2 lladdr 00:1b:a9:12:34:56 dev gvtest0 nud permanent")
        Try
            ' The ip tool takes the address in colon form, but GetMac is expected to return
            ' upper-case hyphenated form.
            Assert.Equal("00-1B-A9-12-34-56", GetMac("10.254.254.2"))
        Finally
            ' Deleting one end of a veth pair removes both ends and the neighbour entry; Finally
            ' runs this even when the assertion fails, so the next run's link add does not hit an
            ' existing interface.
            Ip("link del gvtest0")
        End Try
    End Sub

End Class
