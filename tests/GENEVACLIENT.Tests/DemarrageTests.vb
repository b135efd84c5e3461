' The start as Sub Main makes it.
Public Class DemarrageTests

    ''' <summary>
    ''' Passed to Client as its Preparer, so it runs after the settings are written and before
    ''' Program.Main starts; it gives the start a list of two machines and a brand file, and the
    ''' window tests reuse it to get the same two rows.
    ''' </summary>
    Shared Sub PreparerMachinesEtMarques()
        ' Written with Client.Ecrire, the same XmlSerializer shape the client reads back, so entry
        ' order is kept and index 1 in the test below is the second entry.
        Client.Ecrire(Path.Combine(Client.Commun, "Machines", "ListeMachines.xml"), New List(Of Machines) From {
            New Machines("127.0.0.2", "00-00-00-00-00-00", "TASKalfa 3253ci", "Accueil", "public", "Auto", "01-12-2026", "v2", "KYOCERA"),
            New Machines("127.0.0.3", "00-00-00-00-00-00", "KONICA MINOLTA bizhub C258", "Compta", "public", "Manuel", "01-12-2026", "v2", "KONICA MINOLTA")})
        ' Raw XML with one element per brand and an Active attribute; the test expects the brand
        ' names in document order and each node's Checked taken from Active.
        File.WriteAllText(Path.Combine(Client.Geneva, "MARQUES", "ConfigMac.xml"),
            "<Marques><KYOCERA Active=""True""/><RICOH Active=""False""/></Marques>")
    End Sub

    <Fact>
    Sub MachinesEtMarquesChargees()
        Using C As New Client(AddressOf PreparerMachinesEtMarques)
            Dim Tableau = C.Fenetre.TableauImp
            ' Every read of the tree goes through C.Sur because the controls belong to the thread
            ' that runs Program.Main.
            Assert.Equal(2, C.Sur(Function() Tableau.Nodes.Count))
            Assert.Equal("127.0.0.3", C.Sur(Function() Tableau.Nodes(1).Cells.GetByColumnName("IPAdresse").Text))
            Assert.Equal("Compta", C.Sur(Function() Tableau.Nodes(1).Cells.GetByColumnName("Localisation").Text))
            Assert.Equal("KONICA MINOLTA", C.Sur(Function() Tableau.Nodes(1).Cells.GetByColumnName("MarqueUse").Text))
            Dim Marques = C.Fenetre.ListeMarques
            Assert.Equal({"KYOCERA", "RICOH"}, C.Sur(Function() Marques.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(N) N.Text).ToArray))
            Assert.Equal({True, False}, C.Sur(Function() Marques.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(N) N.Checked).ToArray))
            ' The standard connection file is copied and decrypted into the server fields.
            Assert.Equal("127.0.0.1", C.Sur(Function() C.Fenetre.IpServ.Text))
        End Using
    End Sub

    <Fact>
    Sub ListeAbimeeRestaureeDepuisSave()
        Using C As New Client(Sub()
                                  ' The common list holds no machines, and the assertions below
                                  ' expect both the table and this file to be refilled from the
                                  ' copy in the save folder.
                                  File.WriteAllText(Path.Combine(Client.Commun, "Machines", "ListeMachines.xml"), "<ArrayOfMachines/>")
                                  ' A brand file, so that no brand download at start outlives this short test.
                                  File.WriteAllText(Path.Combine(Client.Geneva, "MARQUES", "ConfigMac.xml"), "<Marques/>")
                                  Client.Ecrire(Path.Combine(Client.Geneva, "save", "ListeMachines.xml"), New List(Of Machines) From {
                                      New Machines("127.0.0.4", "00-00-00-00-00-00", "Canon iR-ADV C5535", "Direction", "public", "Manuel", "01-12-2026", "v1", "CANON")})
                              End Sub)
            Assert.Equal("127.0.0.4", C.Sur(Function() C.Fenetre.TableauImp.Nodes(0).Text))
            Assert.Contains("Canon", File.ReadAllText(Path.Combine(Client.Commun, "Machines", "ListeMachines.xml")))
        End Using
    End Sub

End Class
