' Keeps the form's machine table (TableauImp) in step with the network and with the saved machine
' list. When a user types an address into a new row, the code cleans it and pings it, then rejects
' duplicates and reads the MAC over ARP. It matches the MAC's first three bytes against the brand
' XML file to choose the SNMP community, version and OID, then asks the device for its model and
' saves the list. Without a match it falls back to community "public", a fixed OID, and SNMP v2
' then v1. Other handlers clean and save client fields when they lose focus, delete rows, and
' queue the range scan. The small Invoke-named methods update rows, the progress bar and the
' found-machine counter.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports DevComponents.DotNetBar
Imports System.Runtime.InteropServices
Imports DevComponents.AdvTree
Imports System.Xml
Imports Microsoft.Win32
Imports System.Threading
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Net.NetworkInformation

Partial Public Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm



    ''' <summary>
    ''' Runs after the user finishes editing a cell. Every failed step of the add sequence removes
    ''' the row being added and sets column 0 back to read-only, so an unresolved row is never left
    ''' in the table or saved.
    ''' </summary>
    Private Sub TableauImp_AfterCellEditComplete(ByVal sender As Object, ByVal e As CellEditEventArgs) Handles TableauImp.AfterCellEditComplete

        ' The Catch below handles anything this sequence throws, such as a host Ping cannot
        ' resolve or a malformed brand file. It removes the edited row, so even a failed
        ' Localisation edit costs the row.
        Try
            'Quand il y a eu un insert de donnée dans le tableau ou que la cellule soit plus utilisé, alors on enregistre le tableau dans le fichier XML
            If Not e.Action = eTreeAction.Code Then

                ' The row that owns the edited cell; every later lookup and removal acts on it.
                Dim nodeAObserver As Node = e.Cell.Parent

                'Gestion du clique sur la colonne de l'IP, en ajouté une nouvelle
                If e.Cell.ColumnHeader.Name = "IPAdresse" Then
                    ' The wait cursor stays until the handler ends, so the reset to Default is
                    ' repeated on every early exit.
                    Cursor = Cursors.WaitCursor

                    ' The row is probed only when an address was typed and its MAC cell still
                    ' holds the "###" marker. Rows already resolved are not pinged again when
                    ' their IP cell is edited.
                    If nodeAObserver.Cells.GetByColumnName("IPAdresse").Text <> "" And nodeAObserver.Cells.GetByColumnName("MacAdresse").Text = "###" Then

                        Dim Ping1Ex As New Ping
                        Dim Reply As PingReply

                        nodeAObserver.Cells.GetByColumnName("IPAdresse").Text = CleanIpText(nodeAObserver.Cells.GetByColumnName("IPAdresse").Text)

                        'Vérification du ping de l'IP rentrée par l'utilisateur
                        Reply = Ping1Ex.Send(nodeAObserver.Cells.GetByColumnName("IPAdresse").Text, 3000)

                        ' The ping waits at most 3000 ms. Any status other than Success sends the
                        ' row to the silent removal at the end.
                        If Reply.Status = IPStatus.Success Then 'ping ok

                            'Vérification si l'adresse IP n'existe pas déjà
                            For Each daNode As Node In TableauImp.Nodes
                                ' The row skips itself by index. The first other row with the same
                                ' cleaned address rejects the new one.
                                If daNode.Index <> nodeAObserver.Index AndAlso daNode.Cells.GetByColumnName("IPAdresse").Text = nodeAObserver.Cells.GetByColumnName("IPAdresse").Text Then
                                    MessageBoxEx.Show("Cette adresse IP existe déjà", "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    nodeAObserver.Remove()
                                    TableauImp.Columns.Item(0).Editable = False 'Passage de la cellule en lecture seule
                                    Cursor = Cursors.Default
                                    Exit Sub
                                End If
                            Next

                            'Affichage d'une image de réussite après avoir pingé l'IP
                            Invoke(New DelegateAffImgValid(AddressOf InvokeAffImgValid), New Object() {nodeAObserver})

                            ' GetMac always returns 17 characters. When ARP got no answer, or the
                            ' text has no dot, the result is "00-00-00-00-00-00".
                            Dim MacAddr As String = GetMac(nodeAObserver.Cells.GetByColumnName("IPAdresse").Text)
                            nodeAObserver.Cells.GetByColumnName("MacAdresse").Text = MacAddr
                            nodeAObserver.Cells.GetByColumnName("DateDernierContact").Text = Date.Now.Date
                            TableauImp.Columns.Item(0).Editable = False 'Passage de la cellule en lecture seule

                            ' These defaults are only used by the matched-brand branch. The
                            ' fallback branch hard-codes "public" and the version for each try.
                            Dim SnmpCom As String = "public" 'On met la chaine de communauté par default
                            Dim SnmpType As String = "v2" 'On met v2 par default
                            Dim Modele As String = Nothing
                            Dim OidModele As String = Nothing
                            Dim MachineFound As Boolean = False
                            Dim Version As SnmpSharpNet.SnmpVersion = SnmpSharpNet.SnmpVersion.Ver2
                            Dim IpMachine As String = Nothing

                            'Recherche du chemin vers le bon fichier xml en fonction 
                            Dim MarquePath As String = SearchFileName(CheminAppData & "\ZalbeTra\Geneva\MARQUES\", True)

                            If File.Exists(MarquePath) Then

                                Dim XmlDoc As XmlDocument = New XmlDocument
                                XmlDoc.Load(MarquePath)

                                ' Keeps the vendor part of the MAC, e.g. "00-1B-A9-12-34-56" gives
                                ' "00-1B-A9". This cannot throw, because GetMac's result is always
                                ' 17 characters long.
                                Dim PrefixeMac As String = MacAddr.Substring(0, 8)

                                ' The loop walks the root, then each non-comment entry, then its
                                ' children. Only "Mac" elements are compared, and the first match
                                ' wins: the flag breaks the two outer loops after the inner Exit
                                ' For.
                                For Each root As XmlNode In XmlDoc.ChildNodes
                                    For Each node1 As XmlNode In root
                                        If node1.Name <> "#comment" Then
                                            For Each node2 As XmlNode In node1.ChildNodes
                                                If node2.LocalName = "Mac" Then
                                                    If node2.InnerText = PrefixeMac Then
                                                        ' Attributes are read by position, not by name.
                                                        ' Index 2 is the community, index 1 the SNMP type
                                                        ' and index 0 the model OID, so reordering
                                                        ' attributes in the XML changes what is read.
                                                        SnmpCom = node2.Attributes.Item(2).Value 'Récupération de la communauté SNMP
                                                        nodeAObserver.Cells.GetByColumnName("Communaute").Text = SnmpCom
                                                        SnmpType = node2.Attributes.Item(1).Value 'Récupération du type de snmp 
                                                        nodeAObserver.Cells.GetByColumnName("SnmpTypeUse").Text = SnmpType
                                                        OidModele = node2.Attributes.Item(0).Value
                                                        MachineFound = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                            If MachineFound Then Exit For
                                        End If
                                    Next
                                    If MachineFound Then Exit For
                                Next

                                'Si on a trouvé la machine dans le fichier XML
                                If MachineFound And OidModele <> Nothing Then
                                    ' A type string other than v1, v2 or v3 keeps the Ver2
                                    ' default.
                                    Select Case SnmpType
                                        Case "v2"
                                            Version = SnmpSharpNet.SnmpVersion.Ver2
                                        Case "v1"
                                            Version = SnmpSharpNet.SnmpVersion.Ver1
                                        Case "v3"
                                            Version = SnmpSharpNet.SnmpVersion.Ver3
                                    End Select

                                    IpMachine = nodeAObserver.Cells.GetByColumnName("IPAdresse").Text
                                    Dim AdressOid() As String = {OidModele}

                                    Dim snmp As New SnmpSharpNet.SimpleSnmp(IpMachine, SnmpCom)

                                    ' A SimpleSnmp that is not Valid ends the add with log entry
                                    ' x018, and the row is removed.
                                    If Not snmp.Valid Then
                                        erreur("- Erreur x018 adresse IP invalide" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                        nodeAObserver.Remove()
                                        TableauImp.Columns.Item(0).Editable = False
                                        Cursor = Cursors.Default
                                        Exit Sub
                                    End If

                                    ' A Nothing result means no usable reply. That is logged as
                                    ' x019 below, and the row is removed.
                                    Dim resul As Dictionary(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) = snmp.Get(Version, AdressOid)

                                    If resul IsNot Nothing Then
                                        ' Only the first returned value is used. The Exit For
                                        ' below stops after it.
                                        For Each kvp As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In resul
                                            Modele = kvp.Value.ToString
                                            ' Only the first separator found is used, in this
                                            ' order. The "version" case cuts before that word, so
                                            ' "KX-100 version 3" gives "KX-100".
                                            If Modele.Contains(";") Then
                                                Modele = Modele.Split(";"c).GetValue(0).ToString.TrimEnd(" "c)
                                            ElseIf Modele.Contains("/") Then
                                                Modele = Modele.Split("/"c).GetValue(0).ToString.TrimEnd(" "c)
                                            ElseIf Modele.Contains("version") Then
                                                Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" "c)
                                            End If
                                            nodeAObserver.Cells.GetByColumnName("Modele").Text = Modele
                                            ' MarqueUse receives the literal text "Null", not an
                                            ' empty cell.
                                            nodeAObserver.Cells.GetByColumnName("MarqueUse").Text = "Null"
                                            Exit For
                                        Next

                                        ' The list is saved only after the model cell is filled,
                                        ' so a saved row always has a model.
                                        EnregistrerListeMachines()
                                    Else
                                        erreur("- Erreur x019 aucune valeur retournée [IP: " & nodeAObserver.Cells.GetByColumnName("IPAdresse").Text & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                        nodeAObserver.Remove()
                                        TableauImp.Columns.Item(0).Editable = False
                                        Cursor = Cursors.Default
                                        Exit Sub
                                    End If

                                Else

                                    'Si on a pas réussis à la trouver alors on 
                                    Dim snmp As SnmpSharpNet.SimpleSnmp

                                    ' Reached when no MAC prefix matched or the matched OID was
                                    ' empty. Community "public" and the fixed OID below are tried
                                    ' with v2 first.
                                    IpMachine = nodeAObserver.Cells.GetByColumnName("IPAdresse").Text
                                    Dim AdressOid() As String = {"1.3.6.1.2.1.25.3.2.1.3.1"}

                                    snmp = New SnmpSharpNet.SimpleSnmp(IpMachine, "public")

                                    If Not snmp.Valid Then
                                        erreur("- Erreur x018bis adresse IP invalide" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                        nodeAObserver.Remove()
                                        TableauImp.Columns.Item(0).Editable = False
                                        Cursor = Cursors.Default
                                        Exit Sub
                                    End If

                                    ' The v2 query goes first; the Else further down retries the
                                    ' same OID with v1 when this returns Nothing.
                                    Dim resul As Dictionary(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) = snmp.Get(SnmpSharpNet.SnmpVersion.Ver2, AdressOid)

                                    If resul IsNot Nothing Then
                                        For Each kvp As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In resul
                                            Modele = kvp.Value.ToString

                                            ' The test is case-sensitive. When the first answer
                                            ' names one of these brands, a second fixed OID is
                                            ' queried and its first value replaces Modele. If that
                                            ' second query returns Nothing, the first answer is
                                            ' kept.
                                            If Modele.Contains("Samsung") Or Modele.Contains("KONICA") Or Modele.Contains("DEVELOP") Or Modele.Contains("Lexmark") Or Modele.Contains("Xerox") Or Modele.Contains("Canon") Then
                                                AdressOid = {"1.3.6.1.2.1.1.1.0"}
                                                snmp = New SnmpSharpNet.SimpleSnmp(IpMachine, "public")

                                                If Not snmp.Valid Then
                                                    erreur("- Erreur x018bis_bis adresse IP invalide" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                                    nodeAObserver.Remove()
                                                    TableauImp.Columns.Item(0).Editable = False
                                                    Cursor = Cursors.Default
                                                    Exit Sub
                                                End If

                                                ' The version matches the outer query, so this
                                                ' branch stays on v2.
                                                resul = snmp.Get(SnmpSharpNet.SnmpVersion.Ver2, AdressOid)

                                                If resul IsNot Nothing Then
                                                    For Each kvp2 As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In resul
                                                        Modele = kvp2.Value.ToString
                                                        Exit For
                                                    Next
                                                End If
                                            End If

                                            ' This is the same first-separator trimming as the
                                            ' matched branch, applied to whichever answer was
                                            ' kept.
                                            If Modele.Contains(";") Then
                                                Modele = Modele.Split(";"c).GetValue(0).ToString.TrimEnd(" "c)
                                            ElseIf Modele.Contains("/") Then
                                                Modele = Modele.Split("/"c).GetValue(0).ToString.TrimEnd(" "c)
                                            ElseIf Modele.Contains("version") Then
                                                Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" "c)
                                            End If
                                            nodeAObserver.Cells.GetByColumnName("Modele").Text = Modele
                                            ' The v2 fallback does not write SnmpTypeUse. Only the
                                            ' v1 fallback below sets that cell.
                                            nodeAObserver.Cells.GetByColumnName("MarqueUse").Text = "Null"
                                            Exit For
                                        Next

                                        ' An all-zero MAC means ARP gave nothing, so there is no
                                        ' vendor prefix to report and nothing is logged.
                                        If MacAddr <> "00-00-00-00-00-00" Then
                                            'Log de toutes les machines non intégré à la base MIB
                                            LogModelManquant("Le modèle [" & Modele & ", mac: " & MacAddr & "] n'existe pas dans la base MIB" & Environment.NewLine)
                                        End If

                                        EnregistrerListeMachines()
                                    Else
                                        ' AdressOid still holds the first fixed OID here, because
                                        ' it is only reassigned inside the success loop above. The
                                        ' v1 retry therefore repeats the same request.
                                        resul = snmp.Get(SnmpSharpNet.SnmpVersion.Ver1, AdressOid)

                                        If resul IsNot Nothing Then
                                            For Each kvp As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In resul
                                                Modele = kvp.Value.ToString

                                                If Modele.Contains("Samsung") Or Modele.Contains("KONICA") Or Modele.Contains("DEVELOP") Or Modele.Contains("Lexmark") Or Modele.Contains("Xerox") Or Modele.Contains("Canon") Then
                                                    AdressOid = {"1.3.6.1.2.1.1.1.0"}
                                                    snmp = New SnmpSharpNet.SimpleSnmp(IpMachine, "public")

                                                    If Not snmp.Valid Then
                                                        erreur("- Erreur x018bis_bis adresse IP invalide" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                                        nodeAObserver.Remove()
                                                        TableauImp.Columns.Item(0).Editable = False
                                                        Cursor = Cursors.Default
                                                        Exit Sub
                                                    End If

                                                    ' The brand-specific second query also uses v1 here,
                                                    ' matching the version that just answered.
                                                    resul = snmp.Get(SnmpSharpNet.SnmpVersion.Ver1, AdressOid)

                                                    If resul IsNot Nothing Then
                                                        For Each kvp3 As KeyValuePair(Of SnmpSharpNet.Oid, SnmpSharpNet.AsnType) In resul
                                                            Modele = kvp3.Value.ToString
                                                            Exit For
                                                        Next
                                                    End If
                                                End If

                                                If Modele.Contains(";") Then
                                                    Modele = Modele.Split(";"c).GetValue(0).ToString.TrimEnd(" "c)
                                                ElseIf Modele.Contains("/") Then
                                                    Modele = Modele.Split("/"c).GetValue(0).ToString.TrimEnd(" "c)
                                                ElseIf Modele.Contains("version") Then
                                                    Modele = Modele.Split({"version"}, StringSplitOptions.None).GetValue(0).ToString.TrimEnd(" "c)
                                                End If
                                                nodeAObserver.Cells.GetByColumnName("Modele").Text = Modele
                                                nodeAObserver.Cells.GetByColumnName("MarqueUse").Text = "Null"
                                                ' Records that this device answered only over v1, so
                                                ' later reads of the row know which version to use.
                                                nodeAObserver.Cells.GetByColumnName("SnmpTypeUse").Text = "v1"
                                                Exit For
                                            Next

                                            If MacAddr <> "00-00-00-00-00-00" Then
                                                'Log de toutes les machines non intégré à la base MIB
                                                LogModelManquant("Le modèle [" & Modele & ", mac: " & MacAddr & "] n'existe pas dans la base MIB" & Environment.NewLine)
                                            End If

                                            EnregistrerListeMachines()
                                        Else
                                            ' Both v2 and v1 returned nothing, so the row is
                                            ' logged as x019bis and dropped.
                                            erreur("- Erreur x019bis aucune valeur retournée [IP: " & nodeAObserver.Cells.GetByColumnName("IPAdresse").Text & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                                            nodeAObserver.Remove()
                                            TableauImp.Columns.Item(0).Editable = False
                                            Cursor = Cursors.Default
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Else
                                ' The brand file was missing; the row is dropped without a log
                                ' entry.
                                nodeAObserver.Remove()
                                TableauImp.Columns.Item(0).Editable = False
                            End If

                        Else
                            'Si pas de ping alors on supprime le noeud 
                            nodeAObserver.Remove()
                            TableauImp.Columns.Item(0).Editable = False 'Passage de la cellule en lecture seule
                        End If
                    End If
                    ' This is the normal end of the IP branch, whether the row was kept or
                    ' silently removed.
                    Cursor = Cursors.Default


                    'Gestion du clique sur le nom de la machine 
                ElseIf e.Cell.ColumnHeader.Name = "Localisation" Then
                    ' The typed location is cleaned before saving, e.g. "Salle é 2 " becomes
                    ' "SALLE_E_2".
                    nodeAObserver.Cells.GetByColumnName("Localisation").Text = CleanText(e.Cell.Text)
                    EnregistrerListeMachines()
                End If
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            TableauImp.Columns.Item(0).Editable = False 'Passage de la cellule en lecture seule
            ' e.Cell.Parent is the same row as nodeAObserver. It may already have been removed
            ' before the exception.
            e.Cell.Parent.Remove()
            erreur("- Erreur x020 ajout manuel nouvelle imprimante [" & ex.Message & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' The loop only checks that some row is selected. It then removes TableauImp.SelectedNode, not
    ''' the loop variable, and leaves at once, so the changed collection is never enumerated
    ''' further.
    ''' </summary>
    Private Sub SupprimerIP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SupprimerIP.Click
        If TableauImp.Nodes.Count > 0 Then
            For Each ANode As Node In TableauImp.Nodes
                If ANode.IsSelected Then
                    ' The removal is saved straight away, so the file never keeps a deleted row.
                    TableauImp.SelectedNode.Remove()
                    EnregistrerListeMachines()
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' This is the keyboard twin of the delete button: the Delete key removes the selected row and
    ''' saves, with the same single-removal loop.
    ''' </summary>
    Private Sub SupprimerIP_Clavier(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TableauImp.KeyDown
        If e.KeyCode = Keys.Delete And TableauImp.Nodes.Count > 0 Then
            For Each ANode As Node In TableauImp.Nodes
                If ANode.IsSelected Then
                    TableauImp.SelectedNode.Remove()
                    EnregistrerListeMachines()
                    Exit For
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' The steps are: é and è become e, the text is uppercased and trimmed, spaces become
    ''' underscores, and anything outside A-Z, 0-9 and _ is stripped. The é replacement runs before
    ''' ToUpper, so an uppercase É is stripped: "Étage 1" becomes "TAGE_1". Other accented letters
    ''' are dropped the same way, e.g. "bâtiment" becomes "BTIMENT". A null input throws a
    ''' NullReferenceException, which reaches the caller.
    ''' </summary>
    Public Function CleanText(ByVal ChaineCaractere As String) As String
        Try
            ChaineCaractere = ChaineCaractere.Replace("é", "e").Replace("è", "e")
            ChaineCaractere = ChaineCaractere.ToUpper
            ChaineCaractere = ChaineCaractere.Trim(" "c)
            ChaineCaractere = ChaineCaractere.Replace(" ", "_")
            ' Only a regex timeout is caught. In that case the text comes back uppercased and
            ' underscored but not stripped.
            Return Regex.Replace(ChaineCaractere, "[^A-Za-z0-9_]", "")
        Catch ex As System.Text.RegularExpressions.RegexMatchTimeoutException
            Return ChaineCaractere
        End Try
    End Function

    ''' <summary>
    ''' Works like CleanText, but inner spaces are removed rather than turned into underscores, and
    ''' dots and hyphens are kept. For example, " srv-print.local " becomes "SRV-PRINT.LOCAL".
    ''' Colons and commas are stripped, so "10,0.0.5" becomes "100.0.5".
    ''' </summary>
    Public Function CleanIpText(ByVal ChaineCaractere As String) As String
        Try
            ChaineCaractere = ChaineCaractere.Replace("é", "e").Replace("è", "e")
            ChaineCaractere = ChaineCaractere.ToUpper
            ChaineCaractere = ChaineCaractere.Trim(" "c)
            Return Regex.Replace(ChaineCaractere, "[^A-Z0-9._-]", "")
        Catch ex As System.Text.RegularExpressions.RegexMatchTimeoutException
            Return ChaineCaractere
        End Try
    End Function

    ''' <summary>
    ''' Acts only when the text differs from the last saved value and is not empty, so clearing the
    ''' field saves nothing. The tracker holds the cleaned text, so leaving the field again
    ''' unchanged does not save twice.
    ''' </summary>
    Private Sub CodeCli_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles CodeCli.LostFocus
        Try
            If CodeCliChange <> CodeCli.Text And CodeCli.Text <> "" Then
                CodeCli.Text = CleanText(CodeCli.Text)
                ParamCodeCli = CodeCli.Text
                EnregistrerListeParametres()
                CodeCliChange = CodeCli.Text
                ' Runs after the parameters are saved and the tracker is updated. The cleaned
                ' client code is passed with the ID-folder path to Crypto.DirectEncrypt.
                Crypto.DirectEncrypt(SearchFileName(CheminAppData & "\ZalbeTra\Geneva\ID\", True), ParamCodeCli)
            End If
        Catch ex As Exception
            erreur("- Erreur X021 Changement champ nom du client " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same rule as the client code: the city is saved only when it changed and is not
    ''' empty, and it is cleaned first.
    ''' </summary>
    Private Sub VilleCli_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles VilleCli.LostFocus
        Try
            If VilleCliChange <> VilleCli.Text And VilleCli.Text <> "" Then
                VilleCli.Text = CleanText(VilleCli.Text)
                ParamVilleCli = VilleCli.Text
                EnregistrerListeParametres()
                VilleCliChange = VilleCli.Text
            End If
        Catch ex As Exception
            erreur("- Erreur X028 Changement champ ville " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' The mail address is saved as typed, without cleaning, because CleanText would strip "@" and
    ''' ".".
    ''' </summary>
    Private Sub MailClient_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MailClient.LostFocus
        Try
            If MailCliChange <> MailClient.Text And MailClient.Text <> "" Then
                ParamMailCli = MailClient.Text
                EnregistrerListeParametres()
                MailCliChange = MailClient.Text
            End If
        Catch ex As Exception
            erreur("- Erreur X038 Changement champ MAIL " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' The log file is named after the current month, with no leading zero, and the four-digit
    ''' year. Only the current month's file is opened.
    ''' </summary>
    Private Sub LogDetail_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LogDetail.LinkClicked
        Try
            'Ouverture du fichier log
            If File.Exists(CheminAppData & "\ZalbeTra\Geneva\log\LogFile" & DateTime.Now.ToString("M-yyyy") & ".txt") Then
                ' Process.Start opens the file with the program Windows associates with .txt
                ' files.
                Process.Start(CheminAppData & "\ZalbeTra\Geneva\log\LogFile" & DateTime.Now.ToString("M-yyyy") & ".txt")
            Else
                MessageBoxEx.Show("Fichier log inexistant, pas d'erreurs recensés pour le moment.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            erreur("- Erreur X022 impossible d'ouvrir de fichier log " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' Converts an IPv4 address to its MAC through an ARP request. Text without a dot, such as a
    ''' host name, and any parse or call failure all give the all-zero MAC, and failures are also
    ''' logged as X023.
    ''' </summary>
    Public Function GetMac(ByVal ipAddr As String) As String
        Dim macAddr As String = String.Empty

        Try
            If ipAddr.Contains(".") Then
                ' The address bytes are read straight into an Int32 in machine order, the layout
                ' that SendARP expects for the destination.
                Dim dest As Int32 = BitConverter.ToInt32(IPAddress.Parse(ipAddr).GetAddressBytes(), 0)
                Dim macArr() As Byte = New Byte(5) {}
                Dim macArrLen As Int32 = macArr.Length
                ' The return code is not checked. If ARP fails, the six bytes stay zero and the
                ' result is "00-00-00-00-00-00".
                SendARP(dest, 0, macArr, macArrLen)
                ' Bytes 00 1B A9 12 34 56 produce "00-1B-A9-12-34-56", the uppercase, hyphenated
                ' form that the brand-file prefix comparison relies on.
                macAddr = BitConverter.ToString(macArr, 0, macArr.Length)
                Return macAddr
            Else
                Return "00-00-00-00-00-00"
            End If
        Catch ex As Exception
            erreur("- Erreur X023 récupération d'adresse mac à partir d'un ajout manuel d'une machine " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            Return "00-00-00-00-00-00"
        End Try
    End Function

    Public Sub InvokeModifDateNode(ByVal NodeX As DevComponents.AdvTree.Node)
        ' The "/" in the format is replaced by the current culture's date separator.
        NodeX.Cells.GetByColumnName("DateDernierContact").Text = DateTime.Now.Date.ToString("dd/MM/yyyy")
    End Sub

    Public Sub InvokeDeleteNode(ByVal NodeX As DevComponents.AdvTree.Node)
        NodeX.Remove()
    End Sub

    ''' <summary>
    ''' Updates the first row whose address text matches IpX exactly. If none matches, nothing
    ''' changes, but the list is still saved.
    ''' </summary>
    Public Sub InvokeModifNode(ByVal IpX As String, ByVal MacX As String, ByVal ModelX As String, ByVal CommunauteX As String, ByVal SnmpTypeX As String, ByVal MarqueX As String)
        Try
            For Each ANode As Node In TableauImp.Nodes
                If ANode.Cells.GetByColumnName("IPAdresse").Text = IpX Then
                    ANode.Cells.GetByColumnName("MacAdresse").Text = MacX
                    ANode.Cells.GetByColumnName("Modele").Text = ModelX
                    ANode.Cells.GetByColumnName("Communaute").Text = CommunauteX
                    ANode.Cells.GetByColumnName("SnmpTypeUse").Text = SnmpTypeX
                    ANode.Cells.GetByColumnName("MarqueUse").Text = MarqueX
                    Exit For
                End If
            Next
            EnregistrerListeMachines()
        Catch ex As Exception
            erreur("- Erreur X023 modification d'un machine [ip: " & IpX & ", modèle: " & ModelX & "] [" & ex.Message & "]" & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    ''' <summary>
    ''' Takes a running count i. The bar gains 1 on even counts while it is at 98 or less, jumps to
    ''' 99 at 225 and to 100 above 250. For example, counts 2, 4, 6 take an empty bar to 3.
    ''' </summary>
    Public Sub InvokeProgressBar(ByVal i As Integer)
        If ProgressBar.Value <= 98 And i Mod 2 = 0 Then ProgressBar.Value += 1
        If i = 225 Then
            ProgressBar.Value = 99
        ElseIf i > 250 Then 'entrée dans la fonction supérieure à la dernière requete transmise
            ProgressBar.Value = 100
        End If
        'Gestion de l'apparition du controleur
        If ProgressBar.Value = 1 Then
            ProgressBar.Visible = True
            ProgressBar.ProgressTextVisible = True
            NbMachine = 0
        End If
        ' Reaching 254 first sets the bar to 100 above, then hides and empties it here, within the
        ' same call.
        If i = 254 Then 'i correspond a 255, il y a eut donc un timeout et donc ProgressBar.Value n'est pas égal a 0
            ProgressBar.Visible = False
            ProgressBar.ProgressTextVisible = False
            ProgressBar.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the three controls that DetectionMachine_Click turns off.
    ''' </summary>
    Public Sub InvokeEnabledDetection()
        'On réactive l'interface
        DetectionMachine.Enabled = True
        Valider.Enabled = True
        ListeMarques.Enabled = True
    End Sub

    ''' <summary>
    ''' The first find makes the label visible with the singular text; later finds switch to the
    ''' plural form with the count.
    ''' </summary>
    Public Sub InvokeMachineFound()
        NbMachine += 1
        If NbMachine > 1 Then
            NbMachinesFound.Text = NbMachine & " machines trouvées"
        Else
            NbMachinesFound.Visible = True
            NbMachinesFound.Text = "1 machine trouvée"
        End If
    End Sub

    ''' <summary>
    ''' Image 1 is the same image that rows added by InvokeAjoutNode get at creation.
    ''' </summary>
    Public Sub InvokeAffImgValid(ByVal nodeX As DevComponents.AdvTree.Node)
        nodeX.Cells.GetByColumnName("IPAdresse").Images.ImageIndex = 1
    End Sub

    ''' <summary>
    ''' Sets image 0 in the IP cell, instead of the image 1 that InvokeAffImgValid sets.
    ''' </summary>
    Public Sub InvokeAffImgCroix(ByVal nodeX As DevComponents.AdvTree.Node)
        nodeX.Cells.GetByColumnName("IPAdresse").Images.ImageIndex = 0
    End Sub

    Public Sub InvokeAjoutNode(ByVal IpX As String, ByVal MacX As String, ByVal ModelX As String, ByVal CommunauteX As String, ByVal SnmpTypeX As String, ByVal MarqueX As String)
        ' Nodes.Add returns the new row's position, which the next two lines use to set its image
        ' and right-click menu.
        Dim index As Integer = TableauImp.Nodes.Add(StructureTableauImp(IpX, MacX, ModelX, "", CommunauteX, "Auto", DateTime.Now.Date, SnmpTypeX, MarqueX)) 'Ajout d'une ligne verte sur le panel
        TableauImp.Nodes(index).Cells.GetByColumnName("IPAdresse").Images.ImageIndex = 1 'Affichage d'une image 
        TableauImp.Nodes(index).ContextMenu = ClicDroit2
    End Sub

    ''' <summary>
    ''' Starts a range scan. The buttons stay disabled and the wait cursor stays on after this
    ''' returns, since the work continues on pool threads. InvokeEnabledDetection turns the buttons
    ''' back on.
    ''' </summary>
    Private Sub DetectionMachine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DetectionMachine.Click
        Cursor = Cursors.WaitCursor

        'Désactivation de tous les boutons de l'interface
        DetectionMachine.Enabled = False
        Valider.Enabled = False
        ListeMarques.Enabled = False

        'Positionne une variable en cas de problème avec la thread dans le futur
        PbSpoolThread = False

        'On lui donne une classe de travail
        For i As Integer = ChiffreDebutPlageScan To ChiffreFinPlageScan
            ' One work item is queued per number, bounds included, so a range of 1 to 254 queues
            ' 254 items. They run concurrently and in no fixed order.
            ThreadPool.QueueUserWorkItem(AddressOf ThreadScanIpManuel, i)
        Next
    End Sub


End Class
