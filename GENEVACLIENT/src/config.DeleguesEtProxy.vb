' Settings form code that picks the FTP connection mode, turns the proxy on or off, and imports or
' exports the machine list. The delegates give worker threads typed signatures for handing work
' back to the form through Invoke. Choosing a security mode copies column 0 of the matching table
' (TabFTP, TabSSL, TabTLS or TabSFTP) into the shared Mon* connection fields and then into the
' text boxes. Proxy state moves between the switch, the ParamProxy* fields and the files that
' ChargParamProxy and EnregistrerListeParametres read and write. Importing replaces the tree with
' machines read from XML and saves them; exporting copies the saved list file to the desktop.
Option Explicit On
Imports Ftp
Imports Dart
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports System.Environment
Imports System.Text
Imports System.Xml
Imports System.Management
Imports System.Xml.Serialization
Imports SnmpSharpNet
Partial Public Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Each delegate matches one handler that must run on the form's thread. In this file only
    ''' DelegateErreur is used, pairing with InvokeErreur to post a status message.
    ''' </summary>
    Delegate Sub DelegateModifParam()
    Delegate Sub DelegateErreur(ErreurX As String)
    Delegate Sub DelegateProgressBar(i As Integer)
    Delegate Sub DelegateCursor()
    Delegate Sub DelegateEnabledDetection()
    ''' <summary>
    ''' DelegateAjoutNode, DelegateAjoutNodeAuto and DelegateModifNode share one six-string
    ''' signature (IP, MAC, model, community, SNMP type, brand), so a thread can pass a discovered
    ''' machine's fields straight through.
    ''' </summary>
    Delegate Sub DelegateAjoutNode(ByVal IpX As String, ByVal MacX As String, ByVal ModelX As String, ByVal CommunauteX As String, ByVal SnmpTypeX As String, ByVal MarqueX As String)
    Delegate Sub DelegateAjoutNodeAuto(ByVal IpX As String, ByVal MacX As String, ByVal ModelX As String, ByVal CommunauteX As String, ByVal SnmpTypeX As String, ByVal MarqueX As String)
    Delegate Sub DelegateModifMarkNode(ByVal NodeX As DevComponents.AdvTree.Node, ByVal ValeurX As String)
    Delegate Sub DelegateMachineFound()
    Delegate Sub DelegateAffImgCroix(ByVal nodeX As DevComponents.AdvTree.Node)
    Delegate Sub DelegateAffImgValid(ByVal nodeX As DevComponents.AdvTree.Node)
    Delegate Sub DelegateModifDateNode(ByVal NodeX As DevComponents.AdvTree.Node)
    Delegate Sub DelegateActivTimer2()
    Delegate Sub DelegateStopTimer2()
    Delegate Sub DelegateModifNode(ByVal IpX As String, ByVal MacX As String, ByVal ModelX As String, ByVal CommunauteX As String, ByVal SnmpTypeX As String, ByVal MarqueX As String)
    Delegate Sub DelegateDeleteNode(ByVal NodeX As DevComponents.AdvTree.Node)
    Delegate Sub DelegateActiveBoutonTest()
    Delegate Sub DelegateModifVersionMib(ByVal VersionX As String)

    Private Sub FTPSecurite_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FTPSecurite.SelectedIndexChanged
        ' The combo index picks the table: 0 FTP, 1 SSL, 2 TLS, 3 SFTP. Rows 0 to 4 of column 0
        ' hold host, port, login, password and type in that order. Any other index leaves the Mon*
        ' fields as they were, but the text boxes below are still refreshed from them.
        If FTPSecurite.SelectedIndex = 0 Then ' FTP
            ParamTypeFTP = "FTP"
            MonHost = TabFTP(0, 0)
            MonPort = TabFTP(1, 0)
            MonLogin = TabFTP(2, 0)
            MonPassWord = TabFTP(3, 0)
            MonType = TabFTP(4, 0)
        ElseIf FTPSecurite.SelectedIndex = 1 Then ' SSL
            ParamTypeFTP = "SSL"
            MonHost = TabSSL(0, 0)
            MonPort = TabSSL(1, 0)
            MonLogin = TabSSL(2, 0)
            MonPassWord = TabSSL(3, 0)
            MonType = TabSSL(4, 0)
        ElseIf FTPSecurite.SelectedIndex = 2 Then ' TLS
            ParamTypeFTP = "TLS"
            MonHost = TabTLS(0, 0)
            MonPort = TabTLS(1, 0)
            MonLogin = TabTLS(2, 0)
            MonPassWord = TabTLS(3, 0)
            MonType = TabTLS(4, 0)
        ElseIf FTPSecurite.SelectedIndex = 3 Then ' SFTP
            ParamTypeFTP = "SFTP"
            MonHost = TabSFTP(0, 0)
            MonPort = TabSFTP(1, 0)
            MonLogin = TabSFTP(2, 0)
            MonPassWord = TabSFTP(3, 0)
            MonType = TabSFTP(4, 0)
        End If
        ' actualisaion des champs 
        IpServ.Text = MonHost
        ' MonType is kept in its field but has no text box, so only four fields are displayed.
        PortServ.Text = MonPort
        LoginServ.Text = MonLogin
        MdpServ.Text = MonPassWord
    End Sub

    Private Sub PictureBox2_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox2.MouseEnter
        BalloonTip1.ShowBalloon(PictureBox2)
    End Sub


    Private Sub PictureBox2_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox2.MouseLeave
        BalloonTip1.CloseBalloon()
    End Sub

    Private Sub PictureBox3_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox3.MouseEnter
        BalloonTip2.ShowBalloon(PictureBox3)
    End Sub

    Private Sub PictureBox3_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox3.MouseLeave
        BalloonTip2.CloseBalloon()
    End Sub


    Private Sub ClicDroitMib_Click(sender As Object, e As EventArgs) Handles ClicDroitMib.Click
        If TableauImp.SelectedNode.IsSelected = True Then
            Dim MonThreadAuto As Thread
            MonThreadAuto = New Thread(AddressOf ThreadEnvoiListMIB)
            MonThreadAuto.Start(TableauImp.SelectedNode.Cells.GetByColumnName("IPAdresse").Text & ";" & TableauImp.SelectedNode.Cells.GetByColumnName("SnmpTypeUse").Text)
            Exit Sub
        End If
    End Sub


    Private Sub SwitchBtnProxy_ValueChanged(sender As Object, e As EventArgs)
        Try
            ' Off sets the flag to "0", locks every proxy control and saves at once, keeping
            ' whatever the proxy fields and file hold. On sets it to "1" and carries on below.
            If SwitchBtnProxy.Value = False Then
                ParamProxyActiv = "0"
                ' desactivation de la combo
                TypeProxy.Enabled = False
                ' desactivation des champs
                AdresseProxy.Enabled = False
                PortProxy.Enabled = False
                IdProxy.Enabled = False
                MdpProxy.Enabled = False
                EnregistrerListeParametres()
                Exit Sub
            End If
            ' activation du proxy
            ParamProxyActiv = "1"
            ' activation de la combo
            TypeProxy.Enabled = True
            ' The type combo goes back to its first entry each time the proxy is switched on.
            ' ParamProxyType itself changes only when the combo loses focus.
            TypeProxy.SelectedIndex = 0
            ' activation des champs
            AdresseProxy.Enabled = True
            PortProxy.Enabled = True
            IdProxy.Enabled = True
            MdpProxy.Enabled = True
            ' Verification fichier 
            If File.Exists(Application.CommonAppDataPath & "\Proxy\" & "ParamProxy.xml") Then

                ' Saved address, port, login and password are shown only when the file exists and
                ' ChargParamProxy returns exactly "OK". Otherwise the fields keep their current
                ' text, and the general settings are still saved with the flag at "1".
                If ChargParamProxy() = "OK" Then ' SI OK on charge les params proxy
                    ' Chargement des champs s'il le fichier existe
                    AdresseProxy.Text = ParamProxyAdr
                    PortProxy.Value = ParamProxyPort
                    IdProxy.Text = ParamProxyId
                    MdpProxy.Text = ParamProxyMdp
                End If
            End If
            ' Sauvegarde des params généraux
            EnregistrerListeParametres()
        Catch ex As Exception
            ' Failures are only logged with a timestamp. Controls already enabled stay enabled,
            ' and the settings are not saved.
            erreur("- Erreur x0022 activation du proxy [" & ex.Message & "] " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub


    ''' <summary>
    ''' The value is copied only while the proxy is on, so edits made while it is off are dropped.
    ''' </summary>
    Private Sub AdresseProxy_LostFocus(sender As Object, e As EventArgs) Handles AdresseProxy.LostFocus
        If SwitchBtnProxy.Value = True Then
            ParamProxyAdr = AdresseProxy.Text
        End If
    End Sub


    ''' <summary>
    ''' Like the address handler, the port, login, password and type handlers only update the
    ''' in-memory ParamProxy* fields. Nothing is written to disk here, so the values last until some
    ''' later save writes them out.
    ''' </summary>
    Private Sub PortProxy_LostFocus(sender As Object, e As EventArgs) Handles PortProxy.LostFocus
        If SwitchBtnProxy.Value = True Then
            ParamProxyPort = PortProxy.Value
        End If
    End Sub


    Private Sub IdProxy_LostFocus(sender As Object, e As EventArgs) Handles IdProxy.LostFocus
        If SwitchBtnProxy.Value = True Then
            ParamProxyId = IdProxy.Text
        End If
    End Sub


    Private Sub MdpProxy_LostFocus(sender As Object, e As EventArgs) Handles MdpProxy.LostFocus
        If SwitchBtnProxy.Value = True Then
            ParamProxyMdp = MdpProxy.Text
        End If
    End Sub


    Private Sub TypeProxy_LostFocus(sender As Object, e As EventArgs) Handles TypeProxy.LostFocus
        If SwitchBtnProxy.Value = True Then
            ParamProxyType = TypeProxy.SelectedItem.ToString
        End If
    End Sub


    Private Sub ImportMachine_Click(sender As Object, e As EventArgs) Handles ImportMachine.Click
        Try
            If TableauImp.Nodes.Count > 0 Then
                ' Confirmation is asked only when the tree already holds machines, and No is the
                ' default button, so pressing Enter cancels. With an empty tree the file dialog
                ' opens straight away.
                If DevComponents.DotNetBar.MessageBoxEx.Show("Attention vous êtes sur le point d'écraser la liste des machines existantes." & Environment.NewLine & "Voulez-vous vraiment importer une nouvelle liste ?", "Information de sécurité", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If
            Dim OpenFileDialog1 As New OpenFileDialog
            OpenFileDialog1.Title = "Chemin du fichier machines à importer"
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.Filter = "Fichiers Xml (*.xml)|*.xml"
            OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' un fichier est selectionné
                If OpenFileDialog1.CheckFileExists = True And OpenFileDialog1.SafeFileName <> vbNullString Then
                    Dim ListeMachines As New List(Of Machines)
                    ' creation du deserializer
                    Dim XMLDeserialMachine As New XmlSerializer(GetType(List(Of Machines)))
                    ' creation de lecteur filestream du fichier
                    Dim reader As New StreamReader(OpenFileDialog1.FileName, System.Text.Encoding.UTF8)
                    Dim MaLigne As Integer
                    If Not IsNothing(reader) Then

                        ' The tree is emptied only once the file has been read. If it fails to
                        ' parse, the machines on screen and on disk are kept.
                        ' DTDs are rejected and no resolver is given, so the file cannot pull in
                        ' external documents while it is read.
                        Using reader
                            ListeMachines = CType(XMLDeserialMachine.Deserialize(XmlReader.Create(reader, New XmlReaderSettings() With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing})), List(Of Machines))
                        End Using  ' Fermeture du fichier
                        ' Nodes are rebuilt through StructureTableauImp in the same column order
                        ' used elsewhere. Add returns the new row's index, which is used to attach
                        ' the ClicDroit2 context menu to each row.
                        TableauImp.ClearAndDisposeAllNodes()             ' Vider tableau
                        For Each machinesX In ListeMachines
                            MaLigne = TableauImp.Nodes.Add(StructureTableauImp(machinesX.Ip, machinesX.Mac, machinesX.modele, machinesX.Localisation, machinesX.communaute, machinesX.Methode, machinesX.DernierContact, machinesX.SnmpType, machinesX.Marque))
                            TableauImp.Nodes.Item(MaLigne).ContextMenu = ClicDroit2
                        Next

                        ' The new list is saved straight away, so the file on disk now matches the
                        ' imported machines and no longer holds the ones just cleared.
                        EnregistrerListeMachines()

                        AfficheErreur = "Import des machines: OK"
                        ' The handler already runs on the form's thread, so Invoke calls
                        ' InvokeErreur right away. This gives the same status display the worker
                        ' threads use.
                        Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                        erreur("- import du fichier machine ok " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
                    End If
                End If
            End If
            Exit Sub

        Catch ex As Exception
            AfficheErreur = "Import des machines: NG"
            Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
            erreur("- Erreur x90555N import du fichier machine [" & ex.Message & "]" & " " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub

    Private Sub ExportMachine_Click(sender As Object, e As EventArgs) Handles ExportMachine.Click
        Try
            ' Nothing happens with an empty tree, even if a saved list file exists. The copy is
            ' made from the saved file, not the tree on screen, so unsaved changes are not
            ' exported.
            If TableauImp.Nodes.Count > 0 Then
                ' File.Copy is called without overwrite. If ListeMachines.xml already exists on
                ' the desktop, or the source file is missing, it throws and the catch reports NG.
                File.Copy(Application.CommonAppDataPath & "\Machines\" & "ListeMachines.xml", Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\" & "ListeMachines.xml")
                AfficheErreur = "Export des machines: OK"
                Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
                erreur("- export du fichier machine ok " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
            End If
        Catch ex As Exception
            AfficheErreur = "Export des machines: NG"
            Me.Invoke(New DelegateErreur(AddressOf InvokeErreur), AfficheErreur)
            erreur("- Erreur x90555W export du fichier machine [" & ex.Message & "]" & " " & DateTime.Now.ToString("dd-MM-yyyy H:mm:ss") & Environment.NewLine)
        End Try
    End Sub


End Class
