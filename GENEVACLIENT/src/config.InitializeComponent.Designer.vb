Partial Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ColorTable1 As DevComponents.DotNetBar.Rendering.SuperTabColorTable = New DevComponents.DotNetBar.Rendering.SuperTabColorTable()
        Dim SuperTabLinearGradientColorTable1 As DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable = New DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable()
        Dim SuperTabPanelColorTable1 As DevComponents.DotNetBar.Rendering.SuperTabPanelColorTable = New DevComponents.DotNetBar.Rendering.SuperTabPanelColorTable()
        Dim SuperTabPanelItemColorTable1 As DevComponents.DotNetBar.Rendering.SuperTabPanelItemColorTable = New DevComponents.DotNetBar.Rendering.SuperTabPanelItemColorTable()
        Dim SuperTabItemColorTable1 As DevComponents.DotNetBar.Rendering.SuperTabItemColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemColorTable()
        Dim SuperTabColorStates1 As DevComponents.DotNetBar.Rendering.SuperTabColorStates = New DevComponents.DotNetBar.Rendering.SuperTabColorStates()
        Dim SuperTabItemStateColorTable1 As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable()
        Dim SuperTabLinearGradientColorTable2 As DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable = New DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable()
        Dim SuperTabItemStateColorTable2 As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable()
        Dim SuperTabItemStateColorTable3 As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable()
        Dim SuperTabLinearGradientColorTable4 As DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable = New DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable()
        Dim SuperTabItemStateColorTable4 As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable()
        Dim SuperTabLinearGradientColorTable3 As DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable = New DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable()
        Dim SuperTabPanelColorTable2 As DevComponents.DotNetBar.Rendering.SuperTabPanelColorTable = New DevComponents.DotNetBar.Rendering.SuperTabPanelColorTable()
        Dim SuperTabPanelItemColorTable2 As DevComponents.DotNetBar.Rendering.SuperTabPanelItemColorTable = New DevComponents.DotNetBar.Rendering.SuperTabPanelItemColorTable()
        Dim SuperTabItemColorTable2 As DevComponents.DotNetBar.Rendering.SuperTabItemColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemColorTable()
        Dim SuperTabColorStates2 As DevComponents.DotNetBar.Rendering.SuperTabColorStates = New DevComponents.DotNetBar.Rendering.SuperTabColorStates()
        Dim SuperTabItemStateColorTable5 As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable()
        Dim SuperTabLinearGradientColorTable5 As DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable = New DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable()
        Dim SuperTabItemStateColorTable6 As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable()
        Dim SuperTabItemStateColorTable7 As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable()
        Dim SuperTabLinearGradientColorTable6 As DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable = New DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable()
        Dim SuperTabItemStateColorTable8 As DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable = New DevComponents.DotNetBar.Rendering.SuperTabItemStateColorTable()
        Dim SuperTabLinearGradientColorTable7 As DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable = New DevComponents.DotNetBar.Rendering.SuperTabLinearGradientColorTable()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(config))
        Me.MetroShell1 = New DevComponents.DotNetBar.Metro.MetroShell()
        Me.MetroTabPanel2 = New DevComponents.DotNetBar.Metro.MetroTabPanel()
        Me.superTabControl2 = New DevComponents.DotNetBar.SuperTabControl()
        Me.superTabControlPanel8 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.CheckCrypt = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.LabelX9 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX7 = New DevComponents.DotNetBar.LabelX()
        Me.MdeAnonyme = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.LabelX30 = New DevComponents.DotNetBar.LabelX()
        Me.MailClient = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.PortServ = New DevComponents.Editors.IntegerInput()
        Me.LabelX29 = New DevComponents.DotNetBar.LabelX()
        Me.VilleCli = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX28 = New DevComponents.DotNetBar.LabelX()
        Me.FTPSecurite = New System.Windows.Forms.ComboBox()
        Me.MdpServ = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LoginServ = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX()
        Me.AffichLogTest = New DevComponents.DotNetBar.Controls.RichTextBoxEx()
        Me.Valider = New DevComponents.DotNetBar.ButtonX()
        Me.TestEnvDonnees = New DevComponents.DotNetBar.ButtonX()
        Me.TestConnexionServ = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.CodeCli = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.IpServ = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TabNotifier = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.SwitchBtnProxy = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.LabelX10 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX12 = New DevComponents.DotNetBar.LabelX()
        Me.MdpProxy = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.PortProxy = New DevComponents.Editors.IntegerInput()
        Me.LabelX13 = New DevComponents.DotNetBar.LabelX()
        Me.IdProxy = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX14 = New DevComponents.DotNetBar.LabelX()
        Me.TypeProxy = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelX17 = New DevComponents.DotNetBar.LabelX()
        Me.AdresseProxy = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TabProxy = New DevComponents.DotNetBar.SuperTabItem()
        Me.MetroTabPanel1 = New DevComponents.DotNetBar.Metro.MetroTabPanel()
        Me.ExportMachine = New DevComponents.DotNetBar.ButtonX()
        Me.ImportMachine = New DevComponents.DotNetBar.ButtonX()
        Me.LogDetail = New System.Windows.Forms.LinkLabel()
        Me.VersionMIB = New DevComponents.DotNetBar.LabelX()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TextBoxX1 = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.EntBeneficiaire = New DevComponents.DotNetBar.LabelX()
        Me.copyright = New DevComponents.DotNetBar.LabelX()
        Me.societe = New DevComponents.DotNetBar.LabelX()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.version = New DevComponents.DotNetBar.LabelX()
        Me.NameLabel = New DevComponents.DotNetBar.LabelX()
        Me.Teamviewer = New DevComponents.DotNetBar.ButtonX()
        Me.MetroTabPanel3 = New DevComponents.DotNetBar.Metro.MetroTabPanel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.ListeMarques = New DevComponents.DotNetBar.Controls.ComboTree()
        Me.AutoScanCkeck = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.PingListe = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.ScanIPdebut = New DevComponents.Editors.IpAddressInput()
        Me.ScanIPfin = New DevComponents.Editors.IpAddressInput()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.NbMachinesFound = New DevComponents.DotNetBar.LabelX()
        Me.ProgressBar = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.SupprimerIP = New DevComponents.DotNetBar.ButtonX()
        Me.DetectionMachine = New DevComponents.DotNetBar.ButtonX()
        Me.AjouterIP = New DevComponents.DotNetBar.ButtonX()
        Me.TableauImp = New DevComponents.AdvTree.AdvTree()
        Me.IPAdresse = New DevComponents.AdvTree.ColumnHeader()
        Me.MacAdresse = New DevComponents.AdvTree.ColumnHeader()
        Me.Modele = New DevComponents.AdvTree.ColumnHeader()
        Me.Localisation = New DevComponents.AdvTree.ColumnHeader()
        Me.Communaute = New DevComponents.AdvTree.ColumnHeader()
        Me.MethodeAjout = New DevComponents.AdvTree.ColumnHeader()
        Me.DateDernierContact = New DevComponents.AdvTree.ColumnHeader()
        Me.SnmpTypeUse = New DevComponents.AdvTree.ColumnHeader()
        Me.MarqueUse = New DevComponents.AdvTree.ColumnHeader()
        Me.nodeConnector2 = New DevComponents.AdvTree.NodeConnector()
        Me.elementStyle2 = New DevComponents.DotNetBar.ElementStyle()
        Me.MetroTabItem2 = New DevComponents.DotNetBar.Metro.MetroTabItem()
        Me.MetroTabItem3 = New DevComponents.DotNetBar.Metro.MetroTabItem()
        Me.MetroTabItem1 = New DevComponents.DotNetBar.Metro.MetroTabItem()
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.Notification1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ClicDroit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EnvoiDonnees = New System.Windows.Forms.ToolStripMenuItem()
        Me.FermerAppli = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.BalloonTip1 = New DevComponents.DotNetBar.BalloonTip()
        Me.BalloonTip2 = New DevComponents.DotNetBar.BalloonTip()
        Me.ClicDroit2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ClicDroitMib = New System.Windows.Forms.ToolStripMenuItem()
        Me.MetroShell1.SuspendLayout()
        Me.MetroTabPanel2.SuspendLayout()
        CType(Me.superTabControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.superTabControl2.SuspendLayout()
        Me.superTabControlPanel8.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PortServ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel1.SuspendLayout()
        CType(Me.PortProxy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MetroTabPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MetroTabPanel3.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScanIPdebut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScanIPfin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TableauImp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClicDroit.SuspendLayout()
        Me.ClicDroit2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MetroShell1
        '
        Me.MetroShell1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MetroShell1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroShell1.CanCustomize = False
        Me.MetroShell1.CaptionVisible = True
        Me.MetroShell1.Controls.Add(Me.MetroTabPanel2)
        Me.MetroShell1.Controls.Add(Me.MetroTabPanel1)
        Me.MetroShell1.Controls.Add(Me.MetroTabPanel3)
        Me.MetroShell1.ForeColor = System.Drawing.Color.Black
        Me.MetroShell1.HelpButtonText = Nothing
        Me.MetroShell1.HelpButtonVisible = False
        Me.MetroShell1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MetroTabItem2, Me.MetroTabItem3, Me.MetroTabItem1})
        Me.MetroShell1.KeyTipsFont = New System.Drawing.Font("Tahoma", 7.0!)
        Me.MetroShell1.Location = New System.Drawing.Point(4, 3)
        Me.MetroShell1.MaximumSize = New System.Drawing.Size(920, 550)
        Me.MetroShell1.MinimumSize = New System.Drawing.Size(920, 550)
        Me.MetroShell1.Name = "MetroShell1"
        Me.MetroShell1.SettingsButtonVisible = False
        Me.MetroShell1.Size = New System.Drawing.Size(920, 550)
        Me.MetroShell1.SystemText.MaximizeRibbonText = "&Maximize the Ribbon"
        Me.MetroShell1.SystemText.MinimizeRibbonText = "Mi&nimize the Ribbon"
        Me.MetroShell1.SystemText.QatAddItemText = "&Add to Quick Access Toolbar"
        Me.MetroShell1.SystemText.QatCustomizeMenuLabel = "<b>Customize Quick Access Toolbar</b>"
        Me.MetroShell1.SystemText.QatCustomizeText = "&Customize Quick Access Toolbar..."
        Me.MetroShell1.SystemText.QatDialogAddButton = "&Add >>"
        Me.MetroShell1.SystemText.QatDialogCancelButton = "Cancel"
        Me.MetroShell1.SystemText.QatDialogCaption = "Customize Quick Access Toolbar"
        Me.MetroShell1.SystemText.QatDialogCategoriesLabel = "&Choose commands from:"
        Me.MetroShell1.SystemText.QatDialogOkButton = "OK"
        Me.MetroShell1.SystemText.QatDialogPlacementCheckbox = "&Place Quick Access Toolbar below the Ribbon"
        Me.MetroShell1.SystemText.QatDialogRemoveButton = "&Remove"
        Me.MetroShell1.SystemText.QatPlaceAboveRibbonText = "&Place Quick Access Toolbar above the Ribbon"
        Me.MetroShell1.SystemText.QatPlaceBelowRibbonText = "&Place Quick Access Toolbar below the Ribbon"
        Me.MetroShell1.SystemText.QatRemoveItemText = "&Remove from Quick Access Toolbar"
        Me.MetroShell1.TabIndex = 0
        Me.MetroShell1.TabStripFont = New System.Drawing.Font("Segoe UI", 10.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'MetroTabPanel2
        '
        Me.MetroTabPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MetroTabPanel2.Controls.Add(Me.superTabControl2)
        Me.MetroTabPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetroTabPanel2.Location = New System.Drawing.Point(0, 69)
        Me.MetroTabPanel2.Name = "MetroTabPanel2"
        Me.MetroTabPanel2.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MetroTabPanel2.Size = New System.Drawing.Size(920, 481)
        Me.MetroTabPanel2.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTabPanel2.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTabPanel2.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTabPanel2.TabIndex = 2
        '
        'superTabControl2
        '
        Me.superTabControl2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.superTabControl2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.superTabControl2.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.superTabControl2.ControlBox.MenuBox.Name = ""
        Me.superTabControl2.ControlBox.Name = ""
        Me.superTabControl2.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.superTabControl2.ControlBox.MenuBox, Me.superTabControl2.ControlBox.CloseBox})
        Me.superTabControl2.ControlBox.Visible = False
        Me.superTabControl2.Controls.Add(Me.superTabControlPanel8)
        Me.superTabControl2.Controls.Add(Me.SuperTabControlPanel1)
        Me.superTabControl2.FixedTabSize = New System.Drawing.Size(110, 0)
        Me.superTabControl2.ForeColor = System.Drawing.Color.Black
        Me.superTabControl2.Location = New System.Drawing.Point(9, 25)
        Me.superTabControl2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.superTabControl2.Name = "superTabControl2"
        Me.superTabControl2.ReorderTabsEnabled = True
        Me.superTabControl2.SelectedTabFont = New System.Drawing.Font("Segoe UI", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.superTabControl2.SelectedTabIndex = 0
        Me.superTabControl2.Size = New System.Drawing.Size(894, 449)
        Me.superTabControl2.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Left
        Me.superTabControl2.TabFont = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.superTabControl2.TabHorizontalSpacing = 6
        Me.superTabControl2.TabIndex = 3
        Me.superTabControl2.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TabNotifier, Me.TabProxy})
        SuperTabLinearGradientColorTable1.Colors = New System.Drawing.Color() {System.Drawing.Color.LightSkyBlue, System.Drawing.Color.White}
        ColorTable1.Background = SuperTabLinearGradientColorTable1
        ColorTable1.InnerBorder = System.Drawing.Color.White
        ColorTable1.OuterBorder = System.Drawing.Color.White
        Me.superTabControl2.TabStripColor = ColorTable1
        Me.superTabControl2.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        Me.superTabControl2.Text = "superTabControl2"
        '
        'superTabControlPanel8
        '
        Me.superTabControlPanel8.CanvasColor = System.Drawing.SystemColors.Control
        Me.superTabControlPanel8.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.superTabControlPanel8.Controls.Add(Me.PictureBox2)
        Me.superTabControlPanel8.Controls.Add(Me.CheckCrypt)
        Me.superTabControlPanel8.Controls.Add(Me.LabelX9)
        Me.superTabControlPanel8.Controls.Add(Me.LabelX7)
        Me.superTabControlPanel8.Controls.Add(Me.MdeAnonyme)
        Me.superTabControlPanel8.Controls.Add(Me.LabelX30)
        Me.superTabControlPanel8.Controls.Add(Me.MailClient)
        Me.superTabControlPanel8.Controls.Add(Me.PortServ)
        Me.superTabControlPanel8.Controls.Add(Me.LabelX29)
        Me.superTabControlPanel8.Controls.Add(Me.VilleCli)
        Me.superTabControlPanel8.Controls.Add(Me.LabelX28)
        Me.superTabControlPanel8.Controls.Add(Me.FTPSecurite)
        Me.superTabControlPanel8.Controls.Add(Me.MdpServ)
        Me.superTabControlPanel8.Controls.Add(Me.LoginServ)
        Me.superTabControlPanel8.Controls.Add(Me.Label1)
        Me.superTabControlPanel8.Controls.Add(Me.LabelX6)
        Me.superTabControlPanel8.Controls.Add(Me.AffichLogTest)
        Me.superTabControlPanel8.Controls.Add(Me.Valider)
        Me.superTabControlPanel8.Controls.Add(Me.TestEnvDonnees)
        Me.superTabControlPanel8.Controls.Add(Me.TestConnexionServ)
        Me.superTabControlPanel8.Controls.Add(Me.LabelX4)
        Me.superTabControlPanel8.Controls.Add(Me.LabelX3)
        Me.superTabControlPanel8.Controls.Add(Me.CodeCli)
        Me.superTabControlPanel8.Controls.Add(Me.IpServ)
        Me.superTabControlPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.superTabControlPanel8.Location = New System.Drawing.Point(112, 0)
        Me.superTabControlPanel8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.superTabControlPanel8.Name = "superTabControlPanel8"
        SuperTabPanelItemColorTable1.OuterBorder = System.Drawing.Color.White
        SuperTabPanelColorTable1.Default = SuperTabPanelItemColorTable1
        Me.superTabControlPanel8.PanelColor = SuperTabPanelColorTable1
        Me.superTabControlPanel8.Size = New System.Drawing.Size(782, 449)
        Me.superTabControlPanel8.TabIndex = 2
        Me.superTabControlPanel8.TabItem = Me.TabNotifier
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BalloonTip1.SetBalloonCaption(Me.PictureBox2, "Information")
        Me.BalloonTip1.SetBalloonText(Me.PictureBox2, "En activant cette option le logiciel ne récupère aucune information concernant le " &
        "réseaux informatique. (""activé"" recommandé)")
        Me.PictureBox2.ForeColor = System.Drawing.Color.Black
        Me.PictureBox2.Image = My.Resources.Resources.question
        Me.PictureBox2.Location = New System.Drawing.Point(224, 275)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox2.TabIndex = 120
        Me.PictureBox2.TabStop = False
        '
        'CheckCrypt
        '
        Me.CheckCrypt.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.CheckCrypt.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckCrypt.FocusCuesEnabled = False
        Me.CheckCrypt.ForeColor = System.Drawing.Color.Black
        Me.CheckCrypt.Location = New System.Drawing.Point(144, 237)
        Me.CheckCrypt.Name = "CheckCrypt"
        Me.CheckCrypt.OffBackColor = System.Drawing.Color.WhiteSmoke
        Me.CheckCrypt.Size = New System.Drawing.Size(70, 25)
        Me.CheckCrypt.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CheckCrypt.SwitchBackColor = System.Drawing.Color.Silver
        Me.CheckCrypt.TabIndex = 116
        '
        'LabelX9
        '
        Me.LabelX9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX9.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX9.ForeColor = System.Drawing.Color.Black
        Me.LabelX9.Location = New System.Drawing.Point(22, 233)
        Me.LabelX9.Name = "LabelX9"
        Me.LabelX9.Size = New System.Drawing.Size(116, 29)
        Me.LabelX9.TabIndex = 119
        Me.LabelX9.Text = "Transfert crypté"
        '
        'LabelX7
        '
        Me.LabelX7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX7.ForeColor = System.Drawing.Color.Black
        Me.LabelX7.Location = New System.Drawing.Point(22, 266)
        Me.LabelX7.Name = "LabelX7"
        Me.LabelX7.Size = New System.Drawing.Size(116, 29)
        Me.LabelX7.TabIndex = 118
        Me.LabelX7.Text = "Mode anonyme"
        '
        'MdeAnonyme
        '
        Me.MdeAnonyme.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.MdeAnonyme.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MdeAnonyme.FocusCuesEnabled = False
        Me.MdeAnonyme.ForeColor = System.Drawing.Color.Black
        Me.MdeAnonyme.Location = New System.Drawing.Point(144, 272)
        Me.MdeAnonyme.Name = "MdeAnonyme"
        Me.MdeAnonyme.OffBackColor = System.Drawing.Color.WhiteSmoke
        Me.MdeAnonyme.Size = New System.Drawing.Size(70, 25)
        Me.MdeAnonyme.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MdeAnonyme.SwitchBackColor = System.Drawing.Color.Silver
        Me.MdeAnonyme.TabIndex = 117
        '
        'LabelX30
        '
        Me.LabelX30.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX30.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX30.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX30.ForeColor = System.Drawing.Color.Black
        Me.LabelX30.Location = New System.Drawing.Point(22, 64)
        Me.LabelX30.Name = "LabelX30"
        Me.LabelX30.Size = New System.Drawing.Size(116, 29)
        Me.LabelX30.TabIndex = 108
        Me.LabelX30.Text = "Adresse mail"
        '
        'MailClient
        '
        Me.MailClient.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.MailClient.Border.Class = "TextBoxBorder"
        Me.MailClient.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MailClient.DisabledBackColor = System.Drawing.Color.White
        Me.MailClient.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MailClient.ForeColor = System.Drawing.Color.Black
        Me.MailClient.Location = New System.Drawing.Point(144, 67)
        Me.MailClient.MaxLength = 150
        Me.MailClient.Name = "MailClient"
        Me.MailClient.PreventEnterBeep = True
        Me.MailClient.Size = New System.Drawing.Size(231, 39)
        Me.MailClient.TabIndex = 107
        '
        'PortServ
        '
        '
        '
        '
        Me.PortServ.BackColor = System.Drawing.Color.White
        Me.PortServ.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.PortServ.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.PortServ.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.PortServ.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortServ.ForeColor = System.Drawing.Color.Black
        Me.PortServ.Location = New System.Drawing.Point(335, 128)
        Me.PortServ.MaxValue = 9999
        Me.PortServ.MinValue = 1
        Me.PortServ.Name = "PortServ"
        Me.PortServ.Size = New System.Drawing.Size(40, 39)
        Me.PortServ.TabIndex = 4
        Me.PortServ.Value = 22
        '
        'LabelX29
        '
        Me.LabelX29.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX29.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX29.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX29.ForeColor = System.Drawing.Color.Black
        Me.LabelX29.Location = New System.Drawing.Point(22, 32)
        Me.LabelX29.Name = "LabelX29"
        Me.LabelX29.Size = New System.Drawing.Size(116, 29)
        Me.LabelX29.TabIndex = 106
        Me.LabelX29.Text = "Ville"
        '
        'VilleCli
        '
        Me.VilleCli.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.VilleCli.Border.Class = "TextBoxBorder"
        Me.VilleCli.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.VilleCli.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.VilleCli.DisabledBackColor = System.Drawing.Color.White
        Me.VilleCli.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VilleCli.ForeColor = System.Drawing.Color.Black
        Me.VilleCli.Location = New System.Drawing.Point(144, 35)
        Me.VilleCli.MaxLength = 50
        Me.VilleCli.Name = "VilleCli"
        Me.VilleCli.PreventEnterBeep = True
        Me.VilleCli.Size = New System.Drawing.Size(231, 39)
        Me.VilleCli.TabIndex = 2
        '
        'LabelX28
        '
        Me.LabelX28.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX28.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX28.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX28.ForeColor = System.Drawing.Color.Black
        Me.LabelX28.Location = New System.Drawing.Point(22, 161)
        Me.LabelX28.Name = "LabelX28"
        Me.LabelX28.Size = New System.Drawing.Size(116, 29)
        Me.LabelX28.TabIndex = 104
        Me.LabelX28.Text = "Type de connexion"
        '
        'FTPSecurite
        '
        Me.FTPSecurite.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.FTPSecurite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FTPSecurite.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FTPSecurite.ForeColor = System.Drawing.Color.Black
        Me.FTPSecurite.Items.AddRange(New Object() {"FTP simple", "FTP SSL", "FTP TLS", "SFTP"})
        Me.FTPSecurite.Location = New System.Drawing.Point(144, 164)
        Me.FTPSecurite.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.FTPSecurite.Name = "FTPSecurite"
        Me.FTPSecurite.Size = New System.Drawing.Size(121, 40)
        Me.FTPSecurite.TabIndex = 7
        Me.FTPSecurite.Tag = ""
        '
        'MdpServ
        '
        Me.MdpServ.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.MdpServ.Border.Class = "TextBoxBorder"
        Me.MdpServ.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MdpServ.DisabledBackColor = System.Drawing.Color.White
        Me.MdpServ.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MdpServ.ForeColor = System.Drawing.Color.Black
        Me.MdpServ.Location = New System.Drawing.Point(413, 417)
        Me.MdpServ.MaxLength = 100
        Me.MdpServ.Name = "MdpServ"
        Me.MdpServ.PreventEnterBeep = True
        Me.MdpServ.ReadOnly = True
        Me.MdpServ.Size = New System.Drawing.Size(147, 39)
        Me.MdpServ.TabIndex = 6
        Me.MdpServ.TabStop = False
        Me.MdpServ.UseSystemPasswordChar = True
        Me.MdpServ.Visible = False
        '
        'LoginServ
        '
        Me.LoginServ.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.LoginServ.Border.Class = "TextBoxBorder"
        Me.LoginServ.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LoginServ.DisabledBackColor = System.Drawing.Color.White
        Me.LoginServ.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoginServ.ForeColor = System.Drawing.Color.Black
        Me.LoginServ.Location = New System.Drawing.Point(413, 380)
        Me.LoginServ.MaxLength = 100
        Me.LoginServ.Name = "LoginServ"
        Me.LoginServ.PreventEnterBeep = True
        Me.LoginServ.ReadOnly = True
        Me.LoginServ.Size = New System.Drawing.Size(147, 39)
        Me.LoginServ.TabIndex = 5
        Me.LoginServ.TabStop = False
        Me.LoginServ.UseSystemPasswordChar = True
        Me.LoginServ.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(320, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(22, 32)
        Me.Label1.TabIndex = 95
        Me.Label1.Text = ":"
        '
        'LabelX6
        '
        Me.LabelX6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX6.ForeColor = System.Drawing.Color.Black
        Me.LabelX6.Location = New System.Drawing.Point(413, 2)
        Me.LabelX6.Name = "LabelX6"
        Me.LabelX6.Size = New System.Drawing.Size(219, 29)
        Me.LabelX6.TabIndex = 93
        Me.LabelX6.Text = "Journal d'évènements :"
        '
        'AffichLogTest
        '
        Me.AffichLogTest.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.AffichLogTest.BackgroundStyle.Class = "RichTextBoxBorder"
        Me.AffichLogTest.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AffichLogTest.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AffichLogTest.ForeColor = System.Drawing.Color.Black
        Me.AffichLogTest.Location = New System.Drawing.Point(413, 35)
        Me.AffichLogTest.Name = "AffichLogTest"
        Me.AffichLogTest.ReadOnly = True
        Me.AffichLogTest.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1036{\fonttbl{\f0\fnil\fcharset0 S" &
    "egoe UI;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "{\*\generator Riched20 10.0.19041}\viewkind4\uc1 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\pard\f0\fs18\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.AffichLogTest.Size = New System.Drawing.Size(363, 317)
        Me.AffichLogTest.TabIndex = 92
        Me.AffichLogTest.TabStop = False
        '
        'Valider
        '
        Me.Valider.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Valider.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.Valider.FocusCuesEnabled = False
        Me.Valider.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Valider.Location = New System.Drawing.Point(643, 394)
        Me.Valider.Name = "Valider"
        Me.Valider.Size = New System.Drawing.Size(133, 35)
        Me.Valider.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Valider.TabIndex = 10
        Me.Valider.Text = "Valider"
        '
        'TestEnvDonnees
        '
        Me.TestEnvDonnees.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.TestEnvDonnees.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.TestEnvDonnees.FocusCuesEnabled = False
        Me.TestEnvDonnees.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TestEnvDonnees.Location = New System.Drawing.Point(22, 394)
        Me.TestEnvDonnees.Name = "TestEnvDonnees"
        Me.TestEnvDonnees.Size = New System.Drawing.Size(252, 35)
        Me.TestEnvDonnees.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TestEnvDonnees.TabIndex = 9
        Me.TestEnvDonnees.Text = "Test d'envoi de données"
        '
        'TestConnexionServ
        '
        Me.TestConnexionServ.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.TestConnexionServ.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.TestConnexionServ.FocusCuesEnabled = False
        Me.TestConnexionServ.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TestConnexionServ.Location = New System.Drawing.Point(22, 353)
        Me.TestConnexionServ.Name = "TestConnexionServ"
        Me.TestConnexionServ.Size = New System.Drawing.Size(252, 35)
        Me.TestConnexionServ.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TestConnexionServ.TabIndex = 8
        Me.TestConnexionServ.Text = "Test connexion serveur"
        '
        'LabelX4
        '
        Me.LabelX4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX4.ForeColor = System.Drawing.Color.Black
        Me.LabelX4.Location = New System.Drawing.Point(22, 0)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(116, 29)
        Me.LabelX4.TabIndex = 85
        Me.LabelX4.Text = "Nom du client"
        '
        'LabelX3
        '
        Me.LabelX3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX3.ForeColor = System.Drawing.Color.Black
        Me.LabelX3.Location = New System.Drawing.Point(22, 126)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(91, 29)
        Me.LabelX3.TabIndex = 84
        Me.LabelX3.Text = "Serveur"
        '
        'CodeCli
        '
        Me.CodeCli.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.CodeCli.Border.Class = "TextBoxBorder"
        Me.CodeCli.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CodeCli.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CodeCli.DisabledBackColor = System.Drawing.Color.White
        Me.CodeCli.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodeCli.ForeColor = System.Drawing.Color.Black
        Me.CodeCli.Location = New System.Drawing.Point(144, 3)
        Me.CodeCli.MaxLength = 50
        Me.CodeCli.Name = "CodeCli"
        Me.CodeCli.PreventEnterBeep = True
        Me.CodeCli.Size = New System.Drawing.Size(231, 39)
        Me.CodeCli.TabIndex = 1
        '
        'IpServ
        '
        Me.IpServ.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.IpServ.Border.Class = "TextBoxBorder"
        Me.IpServ.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IpServ.DisabledBackColor = System.Drawing.Color.White
        Me.IpServ.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IpServ.ForeColor = System.Drawing.Color.Black
        Me.IpServ.Location = New System.Drawing.Point(144, 128)
        Me.IpServ.MaxLength = 100
        Me.IpServ.Name = "IpServ"
        Me.IpServ.PreventEnterBeep = True
        Me.IpServ.ReadOnly = True
        Me.IpServ.Size = New System.Drawing.Size(170, 39)
        Me.IpServ.TabIndex = 3
        '
        'TabNotifier
        '
        Me.TabNotifier.AttachedControl = Me.superTabControlPanel8
        Me.TabNotifier.GlobalItem = False
        Me.TabNotifier.Name = "TabNotifier"
        SuperTabLinearGradientColorTable2.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))}
        SuperTabItemStateColorTable1.Background = SuperTabLinearGradientColorTable2
        SuperTabItemStateColorTable1.OuterBorder = System.Drawing.Color.White
        SuperTabItemStateColorTable1.Text = System.Drawing.Color.Black
        SuperTabColorStates1.MouseOver = SuperTabItemStateColorTable1
        SuperTabItemStateColorTable2.SelectionMarker = System.Drawing.Color.White
        SuperTabItemStateColorTable2.Text = System.Drawing.Color.Black
        SuperTabColorStates1.Normal = SuperTabItemStateColorTable2
        SuperTabLinearGradientColorTable4.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))}
        SuperTabItemStateColorTable3.Background = SuperTabLinearGradientColorTable4
        SuperTabItemStateColorTable3.SelectionMarker = System.Drawing.Color.White
        SuperTabItemStateColorTable3.Text = System.Drawing.Color.White
        SuperTabColorStates1.Selected = SuperTabItemStateColorTable3
        SuperTabLinearGradientColorTable3.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))}
        SuperTabItemStateColorTable4.Background = SuperTabLinearGradientColorTable3
        SuperTabItemStateColorTable4.SelectionMarker = System.Drawing.Color.White
        SuperTabItemStateColorTable4.Text = System.Drawing.Color.White
        SuperTabColorStates1.SelectedMouseOver = SuperTabItemStateColorTable4
        SuperTabItemColorTable1.Default = SuperTabColorStates1
        Me.TabNotifier.TabColor = SuperTabItemColorTable1
        Me.TabNotifier.Text = "FTP"
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.SuperTabControlPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SuperTabControlPanel1.Controls.Add(Me.SwitchBtnProxy)
        Me.SuperTabControlPanel1.Controls.Add(Me.LabelX10)
        Me.SuperTabControlPanel1.Controls.Add(Me.LabelX12)
        Me.SuperTabControlPanel1.Controls.Add(Me.MdpProxy)
        Me.SuperTabControlPanel1.Controls.Add(Me.PortProxy)
        Me.SuperTabControlPanel1.Controls.Add(Me.LabelX13)
        Me.SuperTabControlPanel1.Controls.Add(Me.IdProxy)
        Me.SuperTabControlPanel1.Controls.Add(Me.LabelX14)
        Me.SuperTabControlPanel1.Controls.Add(Me.TypeProxy)
        Me.SuperTabControlPanel1.Controls.Add(Me.Label2)
        Me.SuperTabControlPanel1.Controls.Add(Me.LabelX17)
        Me.SuperTabControlPanel1.Controls.Add(Me.AdresseProxy)
        Me.SuperTabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SuperTabControlPanel1.Location = New System.Drawing.Point(112, 0)
        Me.SuperTabControlPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        SuperTabPanelItemColorTable2.OuterBorder = System.Drawing.Color.White
        SuperTabPanelColorTable2.Default = SuperTabPanelItemColorTable2
        Me.SuperTabControlPanel1.PanelColor = SuperTabPanelColorTable2
        Me.SuperTabControlPanel1.Size = New System.Drawing.Size(782, 467)
        Me.SuperTabControlPanel1.TabIndex = 3
        Me.SuperTabControlPanel1.TabItem = Me.TabProxy
        '
        'SwitchBtnProxy
        '
        Me.SwitchBtnProxy.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.SwitchBtnProxy.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SwitchBtnProxy.FocusCuesEnabled = False
        Me.SwitchBtnProxy.ForeColor = System.Drawing.Color.Black
        Me.SwitchBtnProxy.Location = New System.Drawing.Point(153, 9)
        Me.SwitchBtnProxy.Name = "SwitchBtnProxy"
        Me.SwitchBtnProxy.OffBackColor = System.Drawing.Color.WhiteSmoke
        Me.SwitchBtnProxy.Size = New System.Drawing.Size(70, 25)
        Me.SwitchBtnProxy.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SwitchBtnProxy.SwitchBackColor = System.Drawing.Color.Silver
        Me.SwitchBtnProxy.TabIndex = 1
        '
        'LabelX10
        '
        Me.LabelX10.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX10.ForeColor = System.Drawing.Color.Black
        Me.LabelX10.Location = New System.Drawing.Point(23, 5)
        Me.LabelX10.Name = "LabelX10"
        Me.LabelX10.Size = New System.Drawing.Size(124, 29)
        Me.LabelX10.TabIndex = 119
        Me.LabelX10.Text = "Utiliser un proxy"
        '
        'LabelX12
        '
        Me.LabelX12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX12.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX12.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX12.ForeColor = System.Drawing.Color.Black
        Me.LabelX12.Location = New System.Drawing.Point(22, 156)
        Me.LabelX12.Name = "LabelX12"
        Me.LabelX12.Size = New System.Drawing.Size(125, 29)
        Me.LabelX12.TabIndex = 108
        Me.LabelX12.Text = "Mot de passe"
        '
        'MdpProxy
        '
        Me.MdpProxy.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.MdpProxy.Border.Class = "TextBoxBorder"
        Me.MdpProxy.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MdpProxy.DisabledBackColor = System.Drawing.Color.White
        Me.MdpProxy.Enabled = False
        Me.MdpProxy.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MdpProxy.ForeColor = System.Drawing.Color.Black
        Me.MdpProxy.Location = New System.Drawing.Point(153, 159)
        Me.MdpProxy.MaxLength = 150
        Me.MdpProxy.Name = "MdpProxy"
        Me.MdpProxy.PreventEnterBeep = True
        Me.MdpProxy.Size = New System.Drawing.Size(222, 39)
        Me.MdpProxy.TabIndex = 6
        Me.MdpProxy.UseSystemPasswordChar = True
        '
        'PortProxy
        '
        '
        '
        '
        Me.PortProxy.BackColor = System.Drawing.Color.White
        Me.PortProxy.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.PortProxy.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.PortProxy.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.PortProxy.Enabled = False
        Me.PortProxy.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PortProxy.ForeColor = System.Drawing.Color.Black
        Me.PortProxy.Location = New System.Drawing.Point(336, 88)
        Me.PortProxy.MaxValue = 9999
        Me.PortProxy.MinValue = 1
        Me.PortProxy.Name = "PortProxy"
        Me.PortProxy.Size = New System.Drawing.Size(40, 39)
        Me.PortProxy.TabIndex = 4
        Me.PortProxy.Value = 80
        '
        'LabelX13
        '
        Me.LabelX13.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX13.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX13.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX13.ForeColor = System.Drawing.Color.Black
        Me.LabelX13.Location = New System.Drawing.Point(22, 122)
        Me.LabelX13.Name = "LabelX13"
        Me.LabelX13.Size = New System.Drawing.Size(125, 29)
        Me.LabelX13.TabIndex = 106
        Me.LabelX13.Text = "Identifiant"
        '
        'IdProxy
        '
        Me.IdProxy.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.IdProxy.Border.Class = "TextBoxBorder"
        Me.IdProxy.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IdProxy.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.IdProxy.DisabledBackColor = System.Drawing.Color.White
        Me.IdProxy.Enabled = False
        Me.IdProxy.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IdProxy.ForeColor = System.Drawing.Color.Black
        Me.IdProxy.Location = New System.Drawing.Point(153, 125)
        Me.IdProxy.MaxLength = 50
        Me.IdProxy.Name = "IdProxy"
        Me.IdProxy.PreventEnterBeep = True
        Me.IdProxy.Size = New System.Drawing.Size(222, 39)
        Me.IdProxy.TabIndex = 5
        '
        'LabelX14
        '
        Me.LabelX14.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX14.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX14.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX14.ForeColor = System.Drawing.Color.Black
        Me.LabelX14.Location = New System.Drawing.Point(23, 50)
        Me.LabelX14.Name = "LabelX14"
        Me.LabelX14.Size = New System.Drawing.Size(124, 29)
        Me.LabelX14.TabIndex = 104
        Me.LabelX14.Text = "Protocole"
        '
        'TypeProxy
        '
        Me.TypeProxy.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TypeProxy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeProxy.Enabled = False
        Me.TypeProxy.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TypeProxy.ForeColor = System.Drawing.Color.Black
        Me.TypeProxy.Items.AddRange(New Object() {"HTTP"})
        Me.TypeProxy.Location = New System.Drawing.Point(154, 53)
        Me.TypeProxy.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.TypeProxy.Name = "TypeProxy"
        Me.TypeProxy.Size = New System.Drawing.Size(121, 40)
        Me.TypeProxy.TabIndex = 2
        Me.TypeProxy.Tag = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(321, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 32)
        Me.Label2.TabIndex = 95
        Me.Label2.Text = ":"
        '
        'LabelX17
        '
        Me.LabelX17.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX17.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX17.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX17.ForeColor = System.Drawing.Color.Black
        Me.LabelX17.Location = New System.Drawing.Point(23, 85)
        Me.LabelX17.Name = "LabelX17"
        Me.LabelX17.Size = New System.Drawing.Size(91, 29)
        Me.LabelX17.TabIndex = 84
        Me.LabelX17.Text = "Adresse"
        '
        'AdresseProxy
        '
        Me.AdresseProxy.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.AdresseProxy.Border.Class = "TextBoxBorder"
        Me.AdresseProxy.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AdresseProxy.DisabledBackColor = System.Drawing.Color.White
        Me.AdresseProxy.Enabled = False
        Me.AdresseProxy.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AdresseProxy.ForeColor = System.Drawing.Color.Black
        Me.AdresseProxy.Location = New System.Drawing.Point(154, 88)
        Me.AdresseProxy.MaxLength = 100
        Me.AdresseProxy.Name = "AdresseProxy"
        Me.AdresseProxy.PreventEnterBeep = True
        Me.AdresseProxy.Size = New System.Drawing.Size(161, 39)
        Me.AdresseProxy.TabIndex = 3
        '
        'TabProxy
        '
        Me.TabProxy.AttachedControl = Me.SuperTabControlPanel1
        Me.TabProxy.GlobalItem = False
        Me.TabProxy.Name = "TabProxy"
        SuperTabLinearGradientColorTable5.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))}
        SuperTabItemStateColorTable5.Background = SuperTabLinearGradientColorTable5
        SuperTabItemStateColorTable5.OuterBorder = System.Drawing.Color.White
        SuperTabItemStateColorTable5.Text = System.Drawing.Color.Black
        SuperTabColorStates2.MouseOver = SuperTabItemStateColorTable5
        SuperTabItemStateColorTable6.SelectionMarker = System.Drawing.Color.White
        SuperTabItemStateColorTable6.Text = System.Drawing.Color.Black
        SuperTabColorStates2.Normal = SuperTabItemStateColorTable6
        SuperTabLinearGradientColorTable6.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))}
        SuperTabItemStateColorTable7.Background = SuperTabLinearGradientColorTable6
        SuperTabItemStateColorTable7.SelectionMarker = System.Drawing.Color.White
        SuperTabItemStateColorTable7.Text = System.Drawing.Color.White
        SuperTabColorStates2.Selected = SuperTabItemStateColorTable7
        SuperTabLinearGradientColorTable7.Colors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))}
        SuperTabItemStateColorTable8.Background = SuperTabLinearGradientColorTable7
        SuperTabItemStateColorTable8.SelectionMarker = System.Drawing.Color.White
        SuperTabItemStateColorTable8.Text = System.Drawing.Color.White
        SuperTabColorStates2.SelectedMouseOver = SuperTabItemStateColorTable8
        SuperTabItemColorTable2.Default = SuperTabColorStates2
        Me.TabProxy.TabColor = SuperTabItemColorTable2
        Me.TabProxy.Text = "PROXY"
        '
        'MetroTabPanel1
        '
        Me.MetroTabPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MetroTabPanel1.Controls.Add(Me.ExportMachine)
        Me.MetroTabPanel1.Controls.Add(Me.ImportMachine)
        Me.MetroTabPanel1.Controls.Add(Me.LogDetail)
        Me.MetroTabPanel1.Controls.Add(Me.VersionMIB)
        Me.MetroTabPanel1.Controls.Add(Me.PictureBox1)
        Me.MetroTabPanel1.Controls.Add(Me.TextBoxX1)
        Me.MetroTabPanel1.Controls.Add(Me.EntBeneficiaire)
        Me.MetroTabPanel1.Controls.Add(Me.copyright)
        Me.MetroTabPanel1.Controls.Add(Me.societe)
        Me.MetroTabPanel1.Controls.Add(Me.LabelX8)
        Me.MetroTabPanel1.Controls.Add(Me.version)
        Me.MetroTabPanel1.Controls.Add(Me.NameLabel)
        Me.MetroTabPanel1.Controls.Add(Me.Teamviewer)
        Me.MetroTabPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetroTabPanel1.Location = New System.Drawing.Point(0, 69)
        Me.MetroTabPanel1.Name = "MetroTabPanel1"
        Me.MetroTabPanel1.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MetroTabPanel1.Size = New System.Drawing.Size(920, 481)
        Me.MetroTabPanel1.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTabPanel1.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTabPanel1.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTabPanel1.TabIndex = 4
        Me.MetroTabPanel1.Visible = False
        '
        'ExportMachine
        '
        Me.ExportMachine.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ExportMachine.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ExportMachine.FocusCuesEnabled = False
        Me.ExportMachine.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportMachine.Location = New System.Drawing.Point(273, 395)
        Me.ExportMachine.Name = "ExportMachine"
        Me.ExportMachine.Size = New System.Drawing.Size(116, 36)
        Me.ExportMachine.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ExportMachine.TabIndex = 80
        Me.ExportMachine.Text = "Exporter"
        '
        'ImportMachine
        '
        Me.ImportMachine.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ImportMachine.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ImportMachine.FocusCuesEnabled = False
        Me.ImportMachine.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImportMachine.Location = New System.Drawing.Point(118, 395)
        Me.ImportMachine.Name = "ImportMachine"
        Me.ImportMachine.Size = New System.Drawing.Size(116, 36)
        Me.ImportMachine.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ImportMachine.TabIndex = 79
        Me.ImportMachine.Text = "Importer"
        '
        'LogDetail
        '
        Me.LogDetail.AutoSize = True
        Me.LogDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LogDetail.Cursor = System.Windows.Forms.Cursors.Default
        Me.LogDetail.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogDetail.ForeColor = System.Drawing.Color.Black
        Me.LogDetail.Location = New System.Drawing.Point(114, 346)
        Me.LogDetail.Name = "LogDetail"
        Me.LogDetail.Size = New System.Drawing.Size(235, 37)
        Me.LogDetail.TabIndex = 78
        Me.LogDetail.TabStop = True
        Me.LogDetail.Text = "Fichier log détaillé"
        '
        'VersionMIB
        '
        Me.VersionMIB.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.VersionMIB.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.VersionMIB.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionMIB.ForeColor = System.Drawing.Color.Black
        Me.VersionMIB.Location = New System.Drawing.Point(118, 311)
        Me.VersionMIB.Name = "VersionMIB"
        Me.VersionMIB.Size = New System.Drawing.Size(363, 20)
        Me.VersionMIB.TabIndex = 76
        Me.VersionMIB.Text = "Version fichier MIB :"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PictureBox1.ForeColor = System.Drawing.Color.Black
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(35, 71)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(77, 57)
        Me.PictureBox1.TabIndex = 75
        Me.PictureBox1.TabStop = False
        '
        'TextBoxX1
        '
        Me.TextBoxX1.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TextBoxX1.Border.Class = "TextBoxBorder"
        Me.TextBoxX1.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxX1.DisabledBackColor = System.Drawing.Color.White
        Me.TextBoxX1.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxX1.ForeColor = System.Drawing.Color.Black
        Me.TextBoxX1.Location = New System.Drawing.Point(521, 101)
        Me.TextBoxX1.Multiline = True
        Me.TextBoxX1.Name = "TextBoxX1"
        Me.TextBoxX1.ReadOnly = True
        Me.TextBoxX1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxX1.Size = New System.Drawing.Size(366, 246)
        Me.TextBoxX1.TabIndex = 74
        Me.TextBoxX1.TabStop = False
        Me.TextBoxX1.Text = resources.GetString("TextBoxX1.Text")
        Me.TextBoxX1.WatermarkEnabled = False
        '
        'EntBeneficiaire
        '
        Me.EntBeneficiaire.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.EntBeneficiaire.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EntBeneficiaire.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EntBeneficiaire.ForeColor = System.Drawing.Color.Black
        Me.EntBeneficiaire.Location = New System.Drawing.Point(118, 274)
        Me.EntBeneficiaire.Name = "EntBeneficiaire"
        Me.EntBeneficiaire.Size = New System.Drawing.Size(397, 20)
        Me.EntBeneficiaire.TabIndex = 72
        Me.EntBeneficiaire.Text = "Licence d'utilisation accordée à : "
        '
        'copyright
        '
        Me.copyright.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.copyright.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.copyright.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.copyright.ForeColor = System.Drawing.Color.Black
        Me.copyright.Location = New System.Drawing.Point(118, 231)
        Me.copyright.Name = "copyright"
        Me.copyright.Size = New System.Drawing.Size(397, 35)
        Me.copyright.TabIndex = 71
        Me.copyright.Text = "Copyright: © BRINERIA 2014-2025. Tous droits réservés"
        '
        'societe
        '
        Me.societe.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.societe.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.societe.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.societe.ForeColor = System.Drawing.Color.Black
        Me.societe.Location = New System.Drawing.Point(118, 205)
        Me.societe.Name = "societe"
        Me.societe.Size = New System.Drawing.Size(231, 20)
        Me.societe.TabIndex = 70
        Me.societe.Text = "Société: BRINERIA"
        '
        'LabelX8
        '
        Me.LabelX8.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX8.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX8.ForeColor = System.Drawing.Color.Black
        Me.LabelX8.Location = New System.Drawing.Point(118, 90)
        Me.LabelX8.Name = "LabelX8"
        Me.LabelX8.Size = New System.Drawing.Size(310, 32)
        Me.LabelX8.TabIndex = 69
        Me.LabelX8.Text = "Informations"
        '
        'version
        '
        Me.version.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.version.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.version.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.version.ForeColor = System.Drawing.Color.Black
        Me.version.Location = New System.Drawing.Point(118, 171)
        Me.version.Name = "version"
        Me.version.Size = New System.Drawing.Size(298, 28)
        Me.version.TabIndex = 68
        Me.version.Text = "Version programme: 12.7"
        '
        'NameLabel
        '
        Me.NameLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.NameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NameLabel.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameLabel.ForeColor = System.Drawing.Color.Black
        Me.NameLabel.Location = New System.Drawing.Point(118, 138)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(284, 20)
        Me.NameLabel.TabIndex = 67
        Me.NameLabel.Text = "Nom: GENEVA - CLIENT"
        '
        'Teamviewer
        '
        Me.Teamviewer.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Teamviewer.BackColor = System.Drawing.Color.Transparent
        Me.Teamviewer.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.Teamviewer.FocusCuesEnabled = False
        Me.Teamviewer.Image = CType(resources.GetObject("Teamviewer.Image"), System.Drawing.Image)
        Me.Teamviewer.Location = New System.Drawing.Point(521, 369)
        Me.Teamviewer.Name = "Teamviewer"
        Me.Teamviewer.Shape = New DevComponents.DotNetBar.RoundRectangleShapeDescriptor(6)
        Me.Teamviewer.Size = New System.Drawing.Size(236, 62)
        Me.Teamviewer.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Teamviewer.TabIndex = 65
        '
        'MetroTabPanel3
        '
        Me.MetroTabPanel3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MetroTabPanel3.Controls.Add(Me.PictureBox3)
        Me.MetroTabPanel3.Controls.Add(Me.ListeMarques)
        Me.MetroTabPanel3.Controls.Add(Me.AutoScanCkeck)
        Me.MetroTabPanel3.Controls.Add(Me.PingListe)
        Me.MetroTabPanel3.Controls.Add(Me.LabelX5)
        Me.MetroTabPanel3.Controls.Add(Me.ScanIPdebut)
        Me.MetroTabPanel3.Controls.Add(Me.ScanIPfin)
        Me.MetroTabPanel3.Controls.Add(Me.LabelX2)
        Me.MetroTabPanel3.Controls.Add(Me.LabelX1)
        Me.MetroTabPanel3.Controls.Add(Me.NbMachinesFound)
        Me.MetroTabPanel3.Controls.Add(Me.ProgressBar)
        Me.MetroTabPanel3.Controls.Add(Me.SupprimerIP)
        Me.MetroTabPanel3.Controls.Add(Me.DetectionMachine)
        Me.MetroTabPanel3.Controls.Add(Me.AjouterIP)
        Me.MetroTabPanel3.Controls.Add(Me.TableauImp)
        Me.MetroTabPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MetroTabPanel3.Location = New System.Drawing.Point(0, 69)
        Me.MetroTabPanel3.Name = "MetroTabPanel3"
        Me.MetroTabPanel3.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MetroTabPanel3.Size = New System.Drawing.Size(920, 481)
        Me.MetroTabPanel3.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTabPanel3.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTabPanel3.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MetroTabPanel3.TabIndex = 3
        Me.MetroTabPanel3.Visible = False
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BalloonTip2.SetBalloonCaption(Me.PictureBox3, "Information")
        Me.BalloonTip2.SetBalloonText(Me.PictureBox3, "En cochant cette case vous autorisez le logiciel à scanner le réseaux dans la pla" &
        "ge d'adresses ip paramétrée ci-dessus. (""désactivé"" recommandé)")
        Me.PictureBox3.ForeColor = System.Drawing.Color.Black
        Me.PictureBox3.Image = My.Resources.Resources.question
        Me.PictureBox3.Location = New System.Drawing.Point(766, 160)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox3.TabIndex = 117
        Me.PictureBox3.TabStop = False
        '
        'ListeMarques
        '
        Me.ListeMarques.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.ListeMarques.BackgroundStyle.Class = "TextBoxBorder"
        Me.ListeMarques.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ListeMarques.ButtonDropDown.Visible = True
        Me.ListeMarques.DropDownHeight = 200
        Me.ListeMarques.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ListeMarques.ForeColor = System.Drawing.Color.Black
        Me.ListeMarques.KeyboardSearchEnabled = False
        Me.ListeMarques.KeyboardSearchNoSelectionAllowed = False
        Me.ListeMarques.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ListeMarques.Location = New System.Drawing.Point(644, 25)
        Me.ListeMarques.Name = "ListeMarques"
        Me.ListeMarques.SelectionBoxStyle = DevComponents.AdvTree.eSelectionStyle.FullRowSelect
        Me.ListeMarques.SelectionClosesPopup = False
        Me.ListeMarques.Size = New System.Drawing.Size(256, 29)
        Me.ListeMarques.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ListeMarques.TabIndex = 35
        Me.ListeMarques.WatermarkText = "Sélection des marques"
        '
        'AutoScanCkeck
        '
        Me.AutoScanCkeck.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.AutoScanCkeck.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AutoScanCkeck.FocusCuesEnabled = False
        Me.AutoScanCkeck.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScanCkeck.ForeColor = System.Drawing.Color.Black
        Me.AutoScanCkeck.Location = New System.Drawing.Point(645, 154)
        Me.AutoScanCkeck.Name = "AutoScanCkeck"
        Me.AutoScanCkeck.Size = New System.Drawing.Size(233, 31)
        Me.AutoScanCkeck.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AutoScanCkeck.TabIndex = 23
        Me.AutoScanCkeck.Text = "Utiliser l'auto-scan"
        '
        'PingListe
        '
        Me.PingListe.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.PingListe.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.PingListe.FocusCuesEnabled = False
        Me.PingListe.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PingListe.Location = New System.Drawing.Point(645, 278)
        Me.PingListe.Name = "PingListe"
        Me.PingListe.Size = New System.Drawing.Size(193, 35)
        Me.PingListe.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PingListe.TabIndex = 21
        Me.PingListe.Text = "Test communication"
        '
        'LabelX5
        '
        Me.LabelX5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX5.ForeColor = System.Drawing.Color.Black
        Me.LabelX5.Location = New System.Drawing.Point(645, 73)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(165, 28)
        Me.LabelX5.TabIndex = 20
        Me.LabelX5.Text = "Plage de scan IP:"
        '
        'ScanIPdebut
        '
        Me.ScanIPdebut.AllowEmptyState = False
        Me.ScanIPdebut.AutoOverwrite = True
        '
        '
        '
        Me.ScanIPdebut.BackColor = System.Drawing.Color.White
        Me.ScanIPdebut.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.ScanIPdebut.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ScanIPdebut.ButtonCustom.Visible = True
        '
        '
        '
        Me.ScanIPdebut.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.ScanIPdebut.ForeColor = System.Drawing.Color.Black
        Me.ScanIPdebut.IsInputReadOnly = True
        Me.ScanIPdebut.Location = New System.Drawing.Point(674, 107)
        Me.ScanIPdebut.Name = "ScanIPdebut"
        Me.ScanIPdebut.Size = New System.Drawing.Size(101, 37)
        Me.ScanIPdebut.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ScanIPdebut.TabIndex = 1
        Me.ScanIPdebut.Value = "192.168.1.1"
        '
        'ScanIPfin
        '
        Me.ScanIPfin.AllowEmptyState = False
        Me.ScanIPfin.AutoOverwrite = True
        '
        '
        '
        Me.ScanIPfin.BackColor = System.Drawing.Color.White
        Me.ScanIPfin.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.ScanIPfin.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ScanIPfin.ButtonCustom.Shortcut = DevComponents.DotNetBar.eShortcut.F1
        Me.ScanIPfin.ButtonCustom.SymbolColor = System.Drawing.Color.Black
        Me.ScanIPfin.ButtonCustom.Visible = True
        '
        '
        '
        Me.ScanIPfin.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.ScanIPfin.ButtonFreeText.SymbolColor = System.Drawing.Color.Black
        Me.ScanIPfin.ForeColor = System.Drawing.Color.Black
        Me.ScanIPfin.IsInputReadOnly = True
        Me.ScanIPfin.Location = New System.Drawing.Point(799, 107)
        Me.ScanIPfin.Name = "ScanIPfin"
        Me.ScanIPfin.Size = New System.Drawing.Size(101, 37)
        Me.ScanIPfin.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ScanIPfin.TabIndex = 2
        Me.ScanIPfin.Value = "192.168.1.254"
        '
        'LabelX2
        '
        Me.LabelX2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX2.ForeColor = System.Drawing.Color.Black
        Me.LabelX2.Location = New System.Drawing.Point(645, 103)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(28, 28)
        Me.LabelX2.TabIndex = 19
        Me.LabelX2.Text = "De"
        '
        'LabelX1
        '
        Me.LabelX1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX1.ForeColor = System.Drawing.Color.Black
        Me.LabelX1.Location = New System.Drawing.Point(783, 103)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(28, 28)
        Me.LabelX1.TabIndex = 18
        Me.LabelX1.Text = "à"
        '
        'NbMachinesFound
        '
        Me.NbMachinesFound.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.NbMachinesFound.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NbMachinesFound.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NbMachinesFound.ForeColor = System.Drawing.Color.Black
        Me.NbMachinesFound.Location = New System.Drawing.Point(645, 466)
        Me.NbMachinesFound.Name = "NbMachinesFound"
        Me.NbMachinesFound.Size = New System.Drawing.Size(181, 26)
        Me.NbMachinesFound.TabIndex = 15
        Me.NbMachinesFound.Text = "machines trouvée(s)"
        Me.NbMachinesFound.Visible = False
        '
        'ProgressBar
        '
        Me.ProgressBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        '
        '
        '
        Me.ProgressBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar.FocusCuesEnabled = False
        Me.ProgressBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressBar.Location = New System.Drawing.Point(830, 434)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Dot
        Me.ProgressBar.Size = New System.Drawing.Size(94, 58)
        Me.ProgressBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.ProgressBar.TabIndex = 14
        Me.ProgressBar.TabStop = False
        Me.ProgressBar.Visible = False
        '
        'SupprimerIP
        '
        Me.SupprimerIP.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.SupprimerIP.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.SupprimerIP.FocusCuesEnabled = False
        Me.SupprimerIP.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SupprimerIP.Location = New System.Drawing.Point(645, 381)
        Me.SupprimerIP.Name = "SupprimerIP"
        Me.SupprimerIP.Size = New System.Drawing.Size(193, 35)
        Me.SupprimerIP.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SupprimerIP.TabIndex = 5
        Me.SupprimerIP.Text = "Supprimer une machine"
        '
        'DetectionMachine
        '
        Me.DetectionMachine.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.DetectionMachine.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.DetectionMachine.FocusCuesEnabled = False
        Me.DetectionMachine.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DetectionMachine.Location = New System.Drawing.Point(645, 192)
        Me.DetectionMachine.Name = "DetectionMachine"
        Me.DetectionMachine.Size = New System.Drawing.Size(193, 35)
        Me.DetectionMachine.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DetectionMachine.TabIndex = 3
        Me.DetectionMachine.Text = "Scanner le réseaux"
        '
        'AjouterIP
        '
        Me.AjouterIP.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.AjouterIP.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.AjouterIP.FocusCuesEnabled = False
        Me.AjouterIP.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AjouterIP.Location = New System.Drawing.Point(645, 329)
        Me.AjouterIP.Name = "AjouterIP"
        Me.AjouterIP.Size = New System.Drawing.Size(193, 35)
        Me.AjouterIP.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AjouterIP.TabIndex = 4
        Me.AjouterIP.Text = "Ajouter une machine"
        '
        'TableauImp
        '
        Me.TableauImp.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.TableauImp.BackgroundStyle.Class = "TreeBorderKey"
        Me.TableauImp.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TableauImp.CellEdit = True
        Me.TableauImp.Columns.Add(Me.IPAdresse)
        Me.TableauImp.Columns.Add(Me.MacAdresse)
        Me.TableauImp.Columns.Add(Me.Modele)
        Me.TableauImp.Columns.Add(Me.Localisation)
        Me.TableauImp.Columns.Add(Me.Communaute)
        Me.TableauImp.Columns.Add(Me.MethodeAjout)
        Me.TableauImp.Columns.Add(Me.DateDernierContact)
        Me.TableauImp.Columns.Add(Me.SnmpTypeUse)
        Me.TableauImp.Columns.Add(Me.MarqueUse)
        Me.TableauImp.DragDropEnabled = False
        Me.TableauImp.DragDropNodeCopyEnabled = False
        Me.TableauImp.ExpandWidth = 0
        Me.TableauImp.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.TableauImp.ForeColor = System.Drawing.Color.Black
        Me.TableauImp.Indent = 0
        Me.TableauImp.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.TableauImp.Location = New System.Drawing.Point(12, 25)
        Me.TableauImp.MultiNodeDragCountVisible = False
        Me.TableauImp.MultiNodeDragDropAllowed = False
        Me.TableauImp.Name = "TableauImp"
        Me.TableauImp.NodesConnector = Me.nodeConnector2
        Me.TableauImp.NodeStyle = Me.elementStyle2
        Me.TableauImp.PathSeparator = ";"
        Me.TableauImp.Size = New System.Drawing.Size(607, 467)
        Me.TableauImp.Styles.Add(Me.elementStyle2)
        Me.TableauImp.TabIndex = 4
        Me.TableauImp.Text = "advTree2"
        '
        'IPAdresse
        '
        Me.IPAdresse.Editable = False
        Me.IPAdresse.Name = "IPAdresse"
        Me.IPAdresse.Text = "Adresse IP"
        Me.IPAdresse.Width.Absolute = 120
        '
        'MacAdresse
        '
        Me.MacAdresse.Editable = False
        Me.MacAdresse.Name = "MacAdresse"
        Me.MacAdresse.Text = "Adresse MAC"
        Me.MacAdresse.Width.Absolute = 120
        '
        'Modele
        '
        Me.Modele.Editable = False
        Me.Modele.Name = "Modele"
        Me.Modele.StretchToFill = True
        Me.Modele.Text = "Modèle"
        Me.Modele.Width.Absolute = 200
        '
        'Localisation
        '
        Me.Localisation.Name = "Localisation"
        Me.Localisation.StretchToFill = True
        Me.Localisation.Text = "Localisation"
        Me.Localisation.Width.Absolute = 130
        '
        'Communaute
        '
        Me.Communaute.Name = "Communaute"
        Me.Communaute.StretchToFill = True
        Me.Communaute.Text = "Communauté"
        Me.Communaute.Visible = False
        Me.Communaute.Width.Absolute = 88
        '
        'MethodeAjout
        '
        Me.MethodeAjout.Name = "MethodeAjout"
        Me.MethodeAjout.Text = "MethodeAjout"
        Me.MethodeAjout.Visible = False
        Me.MethodeAjout.Width.Absolute = 150
        '
        'DateDernierContact
        '
        Me.DateDernierContact.Name = "DateDernierContact"
        Me.DateDernierContact.Text = "DateDernierContact"
        Me.DateDernierContact.Visible = False
        Me.DateDernierContact.Width.Absolute = 150
        '
        'SnmpTypeUse
        '
        Me.SnmpTypeUse.Name = "SnmpTypeUse"
        Me.SnmpTypeUse.Text = "SnmpTypeUse"
        Me.SnmpTypeUse.Visible = False
        Me.SnmpTypeUse.Width.Absolute = 150
        '
        'MarqueUse
        '
        Me.MarqueUse.Name = "MarqueUse"
        Me.MarqueUse.Text = "MarqueUse"
        Me.MarqueUse.Visible = False
        Me.MarqueUse.Width.Absolute = 150
        '
        'nodeConnector2
        '
        Me.nodeConnector2.LineColor = System.Drawing.Color.FromArgb(CType(CType(135, Byte), Integer), CType(CType(135, Byte), Integer), CType(CType(135, Byte), Integer))
        '
        'elementStyle2
        '
        Me.elementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.elementStyle2.Name = "elementStyle2"
        Me.elementStyle2.TextColor = System.Drawing.Color.Black
        '
        'MetroTabItem2
        '
        Me.MetroTabItem2.Checked = True
        Me.MetroTabItem2.Name = "MetroTabItem2"
        Me.MetroTabItem2.Panel = Me.MetroTabPanel2
        Me.MetroTabItem2.Text = "&PARAMETRES"
        '
        'MetroTabItem3
        '
        Me.MetroTabItem3.Name = "MetroTabItem3"
        Me.MetroTabItem3.Panel = Me.MetroTabPanel3
        Me.MetroTabItem3.Text = "IMPRIMANTES"
        '
        'MetroTabItem1
        '
        Me.MetroTabItem1.Name = "MetroTabItem1"
        Me.MetroTabItem1.Panel = Me.MetroTabPanel1
        Me.MetroTabItem1.Text = "HELP"
        '
        'StyleManager1
        '
        Me.StyleManager1.ManagerStyle = DevComponents.DotNetBar.eStyle.Metro
        Me.StyleManager1.MetroColorParameters = New DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(154, Byte), Integer)))
        '
        'Notification1
        '
        Me.Notification1.ContextMenuStrip = Me.ClicDroit
        Me.Notification1.Icon = CType(resources.GetObject("Notification1.Icon"), System.Drawing.Icon)
        Me.Notification1.Text = "GENEVA (application pour photocopieurs)"
        Me.Notification1.Visible = True
        '
        'ClicDroit
        '
        Me.ClicDroit.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ClicDroit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnvoiDonnees, Me.FermerAppli})
        Me.ClicDroit.Name = "ClicDroit"
        Me.ClicDroit.Size = New System.Drawing.Size(311, 80)
        '
        'EnvoiDonnees
        '
        Me.EnvoiDonnees.Name = "EnvoiDonnees"
        Me.EnvoiDonnees.Size = New System.Drawing.Size(310, 38)
        Me.EnvoiDonnees.Text = "Envoyer les données"
        '
        'FermerAppli
        '
        Me.FermerAppli.Name = "FermerAppli"
        Me.FermerAppli.Size = New System.Drawing.Size(310, 38)
        Me.FermerAppli.Text = "Fermer"
        '
        'Timer2
        '
        Me.Timer2.Interval = 90000
        '
        'BalloonTip1
        '
        Me.BalloonTip1.AntiAlias = False
        Me.BalloonTip1.AutoCloseTimeOut = 6
        Me.BalloonTip1.DefaultBalloonWidth = 200
        Me.BalloonTip1.InitialDelay = 100
        Me.BalloonTip1.MinimumBalloonWidth = 190
        Me.BalloonTip1.ShowBalloonOnFocus = True
        '
        'BalloonTip2
        '
        Me.BalloonTip2.AntiAlias = False
        Me.BalloonTip2.AutoCloseTimeOut = 6
        Me.BalloonTip2.DefaultBalloonWidth = 180
        Me.BalloonTip2.InitialDelay = 100
        Me.BalloonTip2.ShowBalloonOnFocus = True
        '
        'ClicDroit2
        '
        Me.ClicDroit2.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ClicDroit2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClicDroitMib})
        Me.ClicDroit2.Name = "ClicDroit"
        Me.ClicDroit2.Size = New System.Drawing.Size(341, 42)
        '
        'ClicDroitMib
        '
        Me.ClicDroitMib.Name = "ClicDroitMib"
        Me.ClicDroitMib.Size = New System.Drawing.Size(340, 38)
        Me.ClicDroitMib.Text = "Envoi des données MIB"
        '
        'config
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BorderColor = New DevComponents.DotNetBar.Metro.BorderColors(System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(87, Byte), Integer), CType(CType(154, Byte), Integer)))
        Me.BorderThickness = New DevComponents.DotNetBar.Metro.Thickness(3.0R, 3.0R, 2.0R, 2.0R)
        Me.ClientSize = New System.Drawing.Size(926, 560)
        Me.Controls.Add(Me.MetroShell1)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(930, 560)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(898, 560)
        Me.Name = "config"
        Me.Padding = New System.Windows.Forms.Padding(0)
        Me.Sizable = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.SystemMenuClose = "Fermer"
        Me.SystemMenuMaximize = "Agrandir"
        Me.SystemMenuMinimize = "Réduire"
        Me.SystemMenuMove = "Bouger"
        Me.SystemMenuRestore = "Restaurer"
        Me.SystemMenuSize = "Taille"
        Me.Text = "GENEVA - CLIENT Version 12.7"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.MetroShell1.ResumeLayout(False)
        Me.MetroShell1.PerformLayout()
        Me.MetroTabPanel2.ResumeLayout(False)
        CType(Me.superTabControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.superTabControl2.ResumeLayout(False)
        Me.superTabControlPanel8.ResumeLayout(False)
        Me.superTabControlPanel8.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PortServ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel1.ResumeLayout(False)
        Me.SuperTabControlPanel1.PerformLayout()
        CType(Me.PortProxy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MetroTabPanel1.ResumeLayout(False)
        Me.MetroTabPanel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MetroTabPanel3.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScanIPdebut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScanIPfin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TableauImp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClicDroit.ResumeLayout(False)
        Me.ClicDroit2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
