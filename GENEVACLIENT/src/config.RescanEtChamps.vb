' Finds network printers and stores the form's settings. ThreadScanOneIp pings one address and
' reads its MAC. It matches the MAC prefix against the brand XML file in the MARQUES folder to
' pick an SNMP OID, community and version, queries the printer model over SNMP, and adds or
' updates the TableauImp row through Me.Invoke. The per-brand enabled flag that the scan reads
' from that XML file is the same attribute that ListeMarques_PopupClose writes. The other handlers
' ping the listed printers on a worker thread, keep the scan range in step with the two IP inputs,
' restore field text on Ctrl+Z, and save option switches through EnregistrerListeParametres, some
' after a Yes/No confirmation.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.AdvTree

Imports System.Xml
Imports System.Drawing
Imports System.Threading
Imports vtfe005.DrawForm1

Imports umm = vtfe005.UserModeManager

Imports System.Reflection
Imports System.IO
Imports System.Net.NetworkInformation

Imports Ftp
Imports SnmpSharpNet

Partial Public Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm


#Region "Scan Réseau automatique - Récupération des Adresses Mac et Ip"

    ''' <summary>
    ''' Scans a single address given as a string inside an Object. Any change to the tree goes
    ''' through Me.Invoke, so the UI is updated on the form's thread. There are two paths. On the
    ''' known-MAC path, the brand file supplies the OID, the community and the version. On the
    ''' fallback path, the code queries a fixed MIB entry with community "public", first with SNMP
    ''' v2 and then with v1. Any exception ends the scan of this address and is logged as x018 with
    ''' the exception message.
    ''' </summary>
    Private Sub ThreadScanOneIp(ByVal IP As Object)


        Try

            Dim MacFoundandValid As Boolean = False

            Dim MacFound As String = Nothing
            Dim PrefixeMac As String = Nothing
            Dim pingSender As New Ping


            'Recherche dans le fichier xml Mac Adresse
            Dim IpHote As String = Nothing
            Dim OidModele As String = Nothing
            ' These defaults apply only when no Mac element matches. The fallback path passes its
            ' own literal community and version.
            Dim CommunityHote As String = "public"
            Dim VersionHote As String = "v2"
            ' Set to False only when an unchecked brand in ListeMarques appears in the model text.
            ' It is never reset, but it is only read once for each address.
            Dim ConstructeurImpValid As Boolean = True


            ' A Nothing argument ends the thread at once, before any ping.
            If Not IP = Nothing Then
                IpHote = CType(IP, String)
            Else
                Exit Sub
            End If


            'test ping de l'adresse IP concernée
            Dim Reponse As IPStatus = pingSender.Send(IpHote, 3000).Status
            ' The Ping object is released right after the single 3-second probe. Hosts that don't
            ' answer stop here with nothing logged.
            pingSender.Dispose()
            If Reponse = IPStatus.Success Then

                ' Stays Nothing if no SNMP value comes back. In that case no row is inserted on
                ' the known-MAC path.
                Dim Modele As String = Nothing


                'déclaration de la valeur snmpversion
                Dim snmpversion As SnmpVersion = SnmpVersion.Ver2

                'adresse du fichier marques
                Dim adresseMarques As String

                'récupère l'emplacement du dossier Marques
                adresseMarques = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", True)

                'si le fichier xml existent pour la lecture et l'ecriture
                If File.Exists(adresseMarques) Then

                    'déclaration du Fichier XML
                    Dim fichierxml As New XmlDocument
                    ' Turning off the resolver keeps Load from fetching external DTDs or entities
                    ' that the brand file might reference.
                    fichierxml.XmlResolver = Nothing

                    'charge le fichier xml
                    fichierxml.Load(adresseMarques)


                    'Récupère l'adresse Mac de l'adresse IP concernée
                    MacFound = GetMac(IpHote)
                    'sauvegarde du fabricant (optmisation recherche)
                    PrefixeMac = MacFound.Substring(0, 8)

                    'recherche dans le fichier xml "ConfigMac"
                    For Each root As XmlNode In fichierxml.ChildNodes
                        ' PrefixeMac is the first 8 characters of the MAC, for example "00-1B-A9"
                        ' from "00-1B-A9-12-34-56". It must equal a Mac element's text exactly. A
                        ' MAC shorter than 8 characters makes Substring throw, which is logged as
                        ' x018 and adds nothing.
                        For Each parent As XmlNode In root
                            If Not parent.Name = "#comment" Then
                                ' The first attribute of each brand element is its enabled flag,
                                ' which is "True" or "False" as written by
                                ' ListeMarques_PopupClose. Mac prefixes under disabled brands are
                                ' never matched, so those devices go to the fallback path.
                                If parent.Attributes.Item(0).Value = "True" Then
                                    For Each Element As XmlNode In parent.ChildNodes
                                        If Element.LocalName = "Mac" Then
                                            If Element.InnerText = PrefixeMac Then
                                                ' The attribute order is fixed: index 0 holds the
                                                ' model OID, index 1 the SNMP version ("v1", "v2" or
                                                ' "v3") and index 2 the community. A Mac element
                                                ' with fewer than three attributes throws and is
                                                ' logged as x018.
                                                CommunityHote = Element.Attributes.Item(2).Value
                                                VersionHote = Element.Attributes.Item(1).Value
                                                OidModele = Element.Attributes.Item(0).Value
                                                MacFoundandValid = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                                If MacFoundandValid Then
                                    Exit For
                                End If
                            End If
                        Next
                        If MacFoundandValid Then
                            Exit For
                        End If
                    Next

                    ' The known-MAC path runs only when a prefix matched and that element supplied
                    ' an OID. Otherwise the code falls through to the generic MIB lookup in the
                    ' Else branch.
                    If MacFoundandValid And OidModele <> vbNullString Then

                        ' From here on the flag means "already listed with the same MAC". If the
                        ' IP is not in TableauImp at all, it stays False and a full SNMP query
                        ' follows.
                        MacFoundandValid = False


                        'on recherche si cette adresse ip est dans la liste des imprimantes
                        For Each Node As DevComponents.AdvTree.Node In TableauImp.Nodes
                            ' The first row with this IP always gets its scan date refreshed. If
                            ' its MAC equals the one just read, the SNMP query is skipped. If the
                            ' MAC differs, the device is queried again and re-inserted with the
                            ' new data.
                            If Node.Cells.GetByColumnName("IPAdresse").Text = IpHote Then
                                Me.Invoke(New DelegateModifDateNode(AddressOf InvokeModifDateNode), Node)
                                'si oui on vérifie les données sont les mêmes sinon on modifie la date de scan
                                If MacFound = Node.Cells.GetByColumnName("MacAdresse").Text Then
                                    'pas d'autre scan nécéssaire
                                    MacFoundandValid = True
                                    Exit For
                                Else
                                    MacFoundandValid = False
                                    Exit For
                                End If
                            End If
                        Next


                        'recherche du modele de l'imprimante et de sa marque
                        If Not MacFoundandValid Then


                            Dim RequeteOid() As String
                            RequeteOid = New String() {OidModele}


                            Dim snmp As New SimpleSnmp(IpHote, CommunityHote)

                            ' An invalid host or community string ends the scan for this address
                            ' with x025. No fallback to the generic lookup is attempted.
                            If Not snmp.Valid Then
                                erreur("- Erreur x025 Invalid hostname/community " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                Exit Sub
                            End If


                            ' Any value other than "v1", "v2" or "v3" keeps the Ver2 default set
                            ' at the declaration.
                            Select Case VersionHote
                                Case "v2"
                                    snmpversion = SnmpVersion.Ver2
                                Case "v1"
                                    snmpversion = SnmpVersion.Ver1
                                Case "v3"
                                    snmpversion = SnmpVersion.Ver3

                            End Select

                            ' Each Get call requests a single OID. Only the first returned pair is
                            ' read, because every path through the loop body ends in Exit For.
                            Dim oids As Dictionary(Of Oid, AsnType)
                            oids = snmp.Get(snmpversion, RequeteOid)

                            If oids IsNot Nothing Then
                                For Each id As KeyValuePair(Of Oid, AsnType) In oids

                                    Modele = id.Value.ToString

                                    ' The model is cut before the first ";", else before the first
                                    ' "/", else before the word "version". For example "LaserJet
                                    ' 400; FW 2.1" gives "LaserJet 400", and "Model X version 3"
                                    ' gives "Model X".
                                    If Modele.Contains(";") Then
                                        Modele = Modele.Split(";"c).GetValue(0).ToString.TrimEnd(" ")
                                        Exit For
                                    Else
                                        If Modele.Contains("/") Then
                                            Modele = Modele.Split("/"c).GetValue(0).ToString.TrimEnd(" ")
                                            Exit For
                                        Else
                                            If Modele.Contains("version") Then
                                                Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" ")
                                                Exit For
                                            End If
                                        End If
                                    End If
                                    ' If the value contains none of ";", "/" or "version", it is
                                    ' kept whole, for example "HP LaserJet M402dn".
                                    Exit For

                                Next


                                'si liste des imprimantes non validés
                                For Each node As DevComponents.AdvTree.Node In ListeMarques.Nodes
                                    ' The brand filter is a case-insensitive substring test. For
                                    ' example, if "Canon" is unchecked and the model is "Canon
                                    ' iR-ADV C5535", nothing is inserted. A checked brand never
                                    ' blocks a model, and a model matching no brand is inserted.
                                    If node.Cells(0).Checked = False And Modele.ToUpper.Contains(node.Cells(0).Text.ToUpper) Then
                                        ConstructeurImpValid = False
                                        Exit For
                                    End If
                                Next


                                'SI IMPRIMANTE VALIDE ALORS ON INSERE
                                If ConstructeurImpValid Then
                                    ' The row is added or updated with the community and version
                                    ' taken from the brand file, so later queries can reuse them.
                                    Me.Invoke(New DelegateModifNode(AddressOf InvokeModifNode), IpHote, MacFound, Modele, CommunityHote, VersionHote, "Null")
                                End If

                            Else

                                oids = snmp.Get(snmpversion, RequeteOid)

                                If oids IsNot Nothing Then
                                    For Each id As KeyValuePair(Of Oid, AsnType) In oids

                                        Modele = id.Value.ToString

                                        If Modele.Contains(";") Then
                                            Modele = Modele.Split(";"c).GetValue(0).ToString.TrimEnd(" ")
                                            Exit For
                                        Else
                                            If Modele.Contains("/") Then
                                                Modele = Modele.Split("/"c).GetValue(0).ToString.TrimEnd(" ")
                                                Exit For
                                            Else
                                                If Modele.Contains("version") Then
                                                    Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" ")
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                        Exit For
                                    Next


                                    'si liste des imprimantes non validés
                                    For Each node As DevComponents.AdvTree.Node In ListeMarques.Nodes
                                        If node.Cells(0).Checked = False And Modele.ToUpper.Contains(node.Cells(0).Text.ToUpper) Then
                                            ConstructeurImpValid = False
                                            Exit For
                                        End If
                                    Next


                                    'SI IMPRIMANTE VALIDE ALORS ON INSERE
                                    If ConstructeurImpValid Then
                                        Me.Invoke(New DelegateModifNode(AddressOf InvokeModifNode), IpHote, MacFound, Modele, CommunityHote, VersionHote, "Null")
                                    End If


                                End If

                            End If

                        End If


                    Else

                        'Si MacAdresse inconnu alors on cherche par Mib (vendor)

                        Dim RequeteOid() As String
                        ' This is the host-resources device description of the first device in the
                        ' device table. It is read with community "public", whatever the brand
                        ' file holds.
                        RequeteOid = New String() {"1.3.6.1.2.1.25.3.2.1.3.1"}


                        Dim snmp As New SimpleSnmp(IpHote, "public")

                        If Not snmp.Valid Then
                            ' The x018A, x018B and x018C codes mark which of the three SimpleSnmp
                            ' constructions on the fallback path rejected the host.
                            erreur("- Erreur x018A adresse IP invalide" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                            Exit Sub
                        End If

                        Dim oids As Dictionary(Of Oid, AsnType)
                        oids = snmp.Get(SnmpVersion.Ver2, RequeteOid)


                        If oids IsNot Nothing Then
                            For Each id As KeyValuePair(Of Oid, AsnType) In oids

                                Modele = id.Value.ToString

                                'si le modele de l'imprimante est inconnu  / le secteur Samsung peut avoir un flux modèle inconnu donc il faut forcer vers 1.3.6.1.2.1.1.1.0 pour avoir l'info
                                If Modele.Contains("Samsung") Or Modele.Contains("KONICA") Or Modele.Contains("DEVELOP") Or Modele.Contains("Lexmark") Or Modele.Contains("Xerox") Or Modele.Contains("Canon") Then
                                    RequeteOid = New String() {"1.3.6.1.2.1.1.1.0"}

                                    snmp = New SimpleSnmp(IpHote, "public")

                                    If Not snmp.Valid Then
                                        erreur("- Erreur x018B adresse IP invalide" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                        Exit Sub
                                    End If

                                    ' If sysDescr returns Nothing, Modele keeps the device
                                    ' description text.
                                    oids = snmp.Get(SnmpVersion.Ver2, RequeteOid)
                                    If oids IsNot Nothing Then
                                        For Each id1 As KeyValuePair(Of Oid, AsnType) In oids
                                            Modele = id1.Value.ToString
                                            Exit For
                                        Next
                                    End If
                                End If


                                ' The cut is the same one used on the known-MAC path, but here it
                                ' runs after the optional re-query, so the shortened text can come
                                ' from either OID.
                                If Modele.Contains(";") Then
                                    Modele = Modele.Split(";"c).GetValue(0).ToString.TrimEnd(" ")
                                Else
                                    If Modele.Contains("/") Then
                                        Modele = Modele.Split("/"c).GetValue(0).ToString.TrimEnd(" ")
                                    Else
                                        If Modele.Contains("version") Then
                                            Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" ")
                                        End If
                                    End If
                                End If


                                ' No ListeMarques filter is applied on this path. Any device that
                                ' answers the v2 query is inserted, with "public" and "v2" stored
                                ' as its settings.
                                Me.Invoke(New DelegateModifNode(AddressOf InvokeModifNode), IpHote, MacFound, Modele, "public", "v2", "Null")

                                Exit For
                            Next

                            ' Each device handled by the fallback lookup is recorded as missing
                            ' from the MIB base, except when GetMac returned the all-zero MAC.
                            If Not MacFound = "00-00-00-00-00-00" Then
                                LogModelManquant("Le modèle [" & Modele & ", mac: " & MacFound & "] n'existe pas dans la base MIB" & Environment.NewLine)
                            End If


                        Else


                            ' This runs when the v2 query returned Nothing. The same request is
                            ' retried on the same SimpleSnmp object using SNMP v1, and a
                            ' successful row is stored with "v1".
                            oids = snmp.Get(SnmpVersion.Ver1, RequeteOid)

                            If oids IsNot Nothing Then
                                For Each id As KeyValuePair(Of Oid, AsnType) In oids

                                    Modele = id.Value.ToString


                                    'si le modele de l'imprimante est inconnu  / le secteur Samsung peut avoir un flux modèle inconnu donc il faut forcer vers 1.3.6.1.2.1.1.1.0 pour avoir l'info
                                    If Modele.Contains("Samsung") Or Modele.Contains("KONICA") Or Modele.Contains("DEVELOP") Or Modele.Contains("Lexmark") Or Modele.Contains("Xerox") Or Modele.Contains("Canon") Then
                                        RequeteOid = New String() {"1.3.6.1.2.1.1.1.0"}

                                        snmp = New SimpleSnmp(IpHote, "public")

                                        If Not snmp.Valid Then
                                            erreur("- Erreur x018C adresse IP invalide" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                            Exit Sub
                                        End If

                                        oids = snmp.Get(SnmpVersion.Ver1, RequeteOid)
                                        If oids IsNot Nothing Then
                                            For Each id1 As KeyValuePair(Of Oid, AsnType) In oids
                                                Modele = id1.Value.ToString
                                                Exit For
                                            Next
                                        End If
                                    End If



                                    If Modele.Contains(";") Then
                                        Modele = Modele.Split(";"c).GetValue(0).ToString.TrimEnd(" ")
                                    Else
                                        If Modele.Contains("/") Then
                                            Modele = Modele.Split("/"c).GetValue(0).ToString.TrimEnd(" ")
                                        Else
                                            If Modele.Contains("version") Then
                                                Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" ")
                                            End If
                                        End If
                                    End If


                                    Me.Invoke(New DelegateModifNode(AddressOf InvokeModifNode), IpHote, MacFound, Modele, "public", "v1", "Null")

                                    Exit For

                                Next

                                If Not MacFound = "00-00-00-00-00-00" Then
                                    LogModelManquant("Le modèle [" & Modele & ", mac: " & MacFound & "] n'existe pas dans la base MIB" & Environment.NewLine)
                                End If

                            Else
                                ' x019D is logged only when both the v2 and the v1 queries
                                ' returned Nothing. A host that answers ping but not SNMP is
                                ' therefore logged but never listed.
                                erreur("- Erreur x019D aucune valeur retournée [IP: " & IpHote & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                Exit Sub
                            End If

                        End If

                    End If

                    ' If GetInputState reports pending input, the thread calls
                    ' Application.DoEvents before it ends.
                    If GetInputState() <> 0 Then
                        Application.DoEvents()
                    End If

                End If

            End If


        Catch ex As Exception
            ' IP is non-null here, because a Nothing argument leaves the sub before the Try block
            ' can fail.
            erreur("- Erreur x018 modification de la liste des machines (automatique) [ip: " & IP.ToString & "] [" & ex.Message & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") + Environment.NewLine)

        End Try

    End Sub


#End Region

    ''' <summary>
    ''' Hiding the found-machines counter whenever the user switches tabs keeps a stale count from
    ''' showing.
    ''' </summary>
    Private Sub MetroTabItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetroTabItem2.Click
        NbMachinesFound.Visible = False
    End Sub

    Private Sub MetroTabItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetroTabItem1.Click
        ' EntBeneficiaire is refilled from BitMap04 entry 54 on every click of this tab, which
        ' overwrites any unsaved edit in that field.
        EntBeneficiaire.Text = BitMap04(54)
        NbMachinesFound.Visible = False
    End Sub


    ''' <summary>
    ''' Shows the wait cursor and hands the pings to a named background thread, so the form stays
    ''' responsive. ThreadPingListe restores the cursor both when it finishes and when it fails. An
    ''' empty list neither changes the cursor nor starts a thread.
    ''' </summary>
    Private Sub PingListe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PingListe.Click


        Try
            If TableauImp.Nodes.Count > 0 Then
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                Dim TestPingListe As New Thread(AddressOf ThreadPingListe)
                TestPingListe.Name = "ThreadPingListe"
                TestPingListe.Start()
            End If

        Catch ex As Exception
            erreur("- Erreur x026 Test de ping sur les imprimantes de la liste " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") + Environment.NewLine)
        End Try


    End Sub


    ''' <summary>
    ''' Pings each listed IP one after another with a 2-second timeout, and marks each row with the
    ''' valid image or the cross image through Me.Invoke. Unreachable printers add up: for example,
    ''' ten of them take about 20 seconds before the cursor comes back.
    ''' </summary>
    Private Sub ThreadPingListe()

        Try

            If TableauImp.Nodes.Count > 0 Then
                Dim pingSender As New Ping

                For Each IpNode As DevComponents.AdvTree.Node In TableauImp.Nodes
                    If pingSender.Send(IpNode.Cells.GetByColumnName("IPAdresse").Text, 2000).Status = IPStatus.Success Then
                        Me.Invoke(New DelegateAffImgValid(AddressOf InvokeAffImgValid), IpNode)
                    Else
                        Me.Invoke(New DelegateAffImgCroix(AddressOf InvokeAffImgCroix), IpNode)
                    End If
                Next

                Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
            End If

        Catch ex As Exception
            ' The cursor is restored on failure too. Without that, an exception would leave the
            ' wait cursor stuck, since the Invoke at the end of the loop is skipped.
            erreur("- Erreur x027 Test de ping sur les imprimantes de la liste " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") + Environment.NewLine)
            Me.Invoke(New DelegateCursor(AddressOf InvokeCursor))
        End Try

    End Sub


    Private Sub TableauImp_NodeDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TableauImp.NodeDoubleClick

        If TableauImp.SelectedNode.Cells.GetByColumnName("IPAdresse").Images.ImageIndex <> 0 And Not TableauImp.SelectedNode.SelectedCell.ColumnHeader.Name = "Localisation" Then
            Process.Start("http://" & TableauImp.SelectedNode.Cells.GetByColumnName("IPAdresse").Text)
        End If

    End Sub


    ''' <summary>
    ''' Unlocks the start address for editing and moves the input focus three fields forward, for
    ''' example from the first octet to the fourth.
    ''' </summary>
    Private Sub ScanIPdebut_ButtonCustomClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanIPdebut.ButtonCustomClick

        ScanIPdebut.IsInputReadOnly = False

        ScanIPdebut.SelectNextInputField()
        ScanIPdebut.SelectNextInputField()
        ScanIPdebut.SelectNextInputField()

    End Sub
    Private Sub ScanIPdebut_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanIPdebut.TextChanged
        ' While an octet is being typed the address may be empty or incomplete: the range keeps
        ' its last whole value.
        If Not System.Text.RegularExpressions.Regex.IsMatch(If(ScanIPdebut.Value, ""), "^\d+\.\d+\.\d+\.\d+$") Then Exit Sub
        ' The regex allows only four groups of digits, so Split always yields four parts and index
        ' 3 is the last octet.
        ChiffreDebutPlageScan = CType(ScanIPdebut.Value.Split("."c).GetValue(3), Integer)
        IpLocale = ScanIPdebut.Value.Split("."c).GetValue(0) & "." & ScanIPdebut.Value.Split("."c).GetValue(1) & "." & ScanIPdebut.Value.Split("."c).GetValue(2) & "."
    End Sub
    Private Sub ScanIPdebut_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanIPdebut.Validated

        If Not ScanIPdebut.Value.EndsWith(".1") Then
            ParamIpDebut = ScanIPdebut.Value
            EnregistrerListeParametres()
        Else
            ParamIpDebut = ""
            EnregistrerListeParametres()
        End If
        ScanIPdebut.IsInputReadOnly = True

    End Sub


    Private Sub ScanIPfin_ButtonCustomClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanIPfin.ButtonCustomClick
        ScanIPfin.IsInputReadOnly = False

        ScanIPfin.SelectNextInputField()
        ScanIPfin.SelectNextInputField()
        ScanIPfin.SelectNextInputField()
    End Sub
    ''' <summary>
    ''' Only the last octet of the end address is kept. Its first three octets are ignored, and the
    ''' prefix comes from ScanIPdebut.
    ''' </summary>
    Private Sub ScanIPfin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanIPfin.TextChanged
        If Not System.Text.RegularExpressions.Regex.IsMatch(If(ScanIPfin.Value, ""), "^\d+\.\d+\.\d+\.\d+$") Then Exit Sub
        ChiffreFinPlageScan = CType(ScanIPfin.Value.Split("."c).GetValue(3), Integer)
    End Sub
    Private Sub ScanIPfin_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanIPfin.Validated

        If Not ScanIPfin.Value.EndsWith("254") Then
            ParamIpFin = ScanIPfin.Value
            EnregistrerListeParametres()
        Else
            ParamIpFin = ""
            EnregistrerListeParametres()
        End If
        ScanIPfin.IsInputReadOnly = True

    End Sub

    Private Sub IpServ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IpServ.KeyDown
        ' Ctrl+Z puts back the text held in the control's Tag. Tag must be set before the key is
        ' pressed, or ToString throws. The next five handlers follow the same rule for their
        ' fields.
        If e.Control And e.KeyCode = Keys.Z Then IpServ.Text = IpServ.Tag.ToString
    End Sub

    Private Sub LoginServ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LoginServ.KeyDown
        If e.Control And e.KeyCode = Keys.Z Then LoginServ.Text = LoginServ.Tag.ToString
    End Sub

    Private Sub MdpServ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MdpServ.KeyDown
        If e.Control And e.KeyCode = Keys.Z Then MdpServ.Text = MdpServ.Tag.ToString
    End Sub

    Private Sub CodeCli_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodeCli.KeyDown
        If e.Control And e.KeyCode = Keys.Z Then CodeCli.Text = CodeCli.Tag.ToString
    End Sub

    Private Sub MailClient_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MailClient.KeyDown
        If e.Control And e.KeyCode = Keys.Z Then MailClient.Text = MailClient.Tag.ToString
    End Sub

    Private Sub VilleCli_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles VilleCli.KeyDown
        If e.Control And e.KeyCode = Keys.Z Then VilleCli.Text = VilleCli.Tag.ToString
    End Sub

    Private Sub ListeMarques_PopupClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeMarques.PopupClose

        Try

            'get adresse du fichier xml
            Dim adresseMarques As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", True)

            If File.Exists(adresseMarques) Then

                'Déclaration du fichier XML qui va servir pour l'enregistrement
                Dim fichierxml As New XmlDocument
                Dim element As XmlNode
                Dim parent As XmlNode
                Dim MarqueTrouvee As Boolean = False
                Dim MarqueModifiee As Boolean = False

                'charge le fichier xml
                fichierxml.XmlResolver = Nothing
                fichierxml.Load(adresseMarques)

                For Each node As DevComponents.AdvTree.Node In ListeMarques.Nodes

                    ' Tag holds the check state last written, as "True" or "False", so unchanged
                    ' brands are skipped. Tag must be non-null for each node.
                    If Not node.Checked.ToString = node.Tag.ToString Then
                        MarqueTrouvee = False

                        For Each parent In fichierxml.ChildNodes
                            For Each element In parent
                                If Not element.Name = "#comment" Then
                                    If element.Name = node.Text Then
                                        ' An indeterminate state leaves the attribute unchanged
                                        ' but still counts as a modification, so the file is still
                                        ' renamed.
                                        If node.CheckState = CheckState.Checked Then
                                            element.Attributes.Item(0).Value = "True"
                                        ElseIf node.CheckState = CheckState.Unchecked Then
                                            element.Attributes.Item(0).Value = "False"
                                        End If

                                        MarqueTrouvee = True
                                        MarqueModifiee = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If MarqueTrouvee Then
                                Exit For
                            End If
                        Next

                        ' Tag is updated even when no XML element matched the brand name, so that
                        ' change is not retried on the next close.
                        node.Tag = node.Checked.ToString

                    End If

                Next

                ' The file is saved whenever it exists, even if no brand changed.
                fichierxml.Save(adresseMarques)

                If MarqueModifiee Then
                    ' RenameFile keeps the file in its folder and gives it a name built from
                    ' CodeCli.Text. It throws, and x052 is logged, if another file already has
                    ' that name.
                    My.Computer.FileSystem.RenameFile(adresseMarques, "ConfigMac_" & CodeCli.Text & ".xml")
                End If

            End If

        Catch ex As Exception
            erreur("- Erreur x052 enregistrement de la liste des marques " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") + Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' Turning anonymous mode on disables MailClient and saves "1" without asking. Turning it off
    ''' needs a Yes on the warning, where No is the default button. If the user answers No, the
    ''' switch is set back on.
    ''' </summary>
    Private Sub MdeAnonyme_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If MdeAnonyme.Value Then
            MailClient.Enabled = False
            ParamAnonyme = "1"
            EnregistrerListeParametres()
        Else
            If MessageBoxEx.Show("Attention en désactivant cette option vous n'êtes plus en accord " & Environment.NewLine & "avec le réglement européen sur la protection des données." & Environment.NewLine & "Voulez-vous vraiment effectuer ce changement ?", "Information de sécurité", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                MailClient.Enabled = True
                ParamAnonyme = "0"
                EnregistrerListeParametres()
            Else
                MdeAnonyme.Value = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Encryption is turned on without a prompt and saved as "1". Turning it off saves "0" only
    ''' after a Yes, and otherwise the switch is set back on.
    ''' </summary>
    Private Sub CheckCrypt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not CheckCrypt.Value Then
            If MessageBoxEx.Show("Attention en désactivant cette option vous n'êtes plus en accord " & Environment.NewLine & "avec le réglement européen sur la protection des données." & Environment.NewLine & "Voulez-vous vraiment effectuer ce changement ?", "Information de sécurité", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ParamCrypted = "0"
                EnregistrerListeParametres()
            Else
                CheckCrypt.Value = True
            End If
        Else
            ParamCrypted = "1"
            EnregistrerListeParametres()
        End If
    End Sub

    ''' <summary>
    ''' State changes are acted on only while MetroTabItem3 is checked. Unchecking saves "0" at
    ''' once. Checking saves "1" only after a Yes on the warning, and otherwise the box is set back
    ''' to unchecked.
    ''' </summary>
    Private Sub AutoScanCkeck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If MetroTabItem3.Checked Then
            If AutoScanCkeck.CheckState = CheckState.Unchecked Then
                ParamAutoScan = "0"
                EnregistrerListeParametres()
            ElseIf AutoScanCkeck.CheckState = CheckState.Checked Then
                If MessageBoxEx.Show("Attention en désactivant cette option vous n'êtes plus en accord " & Environment.NewLine & "avec le réglement européen sur la protection des données." & Environment.NewLine & "Voulez-vous vraiment effectuer ce changement ?", "Information de sécurité", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ParamAutoScan = "1"
                    EnregistrerListeParametres()
                Else
                    AutoScanCkeck.CheckState = CheckState.Unchecked
                End If
            End If
        End If
    End Sub


End Class
