<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MetroShell1 As DevComponents.DotNetBar.Metro.MetroShell
    Friend WithEvents MetroTabPanel2 As DevComponents.DotNetBar.Metro.MetroTabPanel
    Friend WithEvents MetroTabItem2 As DevComponents.DotNetBar.Metro.MetroTabItem
    Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
    Friend WithEvents MetroTabPanel3 As DevComponents.DotNetBar.Metro.MetroTabPanel
    Friend WithEvents MetroTabItem3 As DevComponents.DotNetBar.Metro.MetroTabItem
    Friend WithEvents MetroTabPanel1 As DevComponents.DotNetBar.Metro.MetroTabPanel
    Friend WithEvents Teamviewer As DevComponents.DotNetBar.ButtonX
    Friend WithEvents MetroTabItem1 As DevComponents.DotNetBar.Metro.MetroTabItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxX1 As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents EntBeneficiaire As DevComponents.DotNetBar.LabelX
    Friend WithEvents version As DevComponents.DotNetBar.LabelX
    Friend WithEvents Notification1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ClicDroit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FermerAppli As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents AffichLogTest As DevComponents.DotNetBar.Controls.RichTextBoxEx
    Friend WithEvents PortServ As DevComponents.Editors.IntegerInput
    Friend WithEvents Valider As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TestEnvDonnees As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TestConnexionServ As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents CodeCli As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents IpServ As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents VersionMIB As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableauImp As DevComponents.AdvTree.AdvTree
    Friend WithEvents IPAdresse As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents MacAdresse As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents Modele As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents AjouterIP As DevComponents.DotNetBar.ButtonX
    Friend WithEvents DetectionMachine As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Communaute As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents SupprimerIP As DevComponents.DotNetBar.ButtonX
    Friend WithEvents MdpServ As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LoginServ As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX28 As DevComponents.DotNetBar.LabelX
    Friend WithEvents FTPSecurite As System.Windows.Forms.ComboBox
    Friend WithEvents LabelX29 As DevComponents.DotNetBar.LabelX
    Friend WithEvents VilleCli As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LogDetail As System.Windows.Forms.LinkLabel
    Friend WithEvents MethodeAjout As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents ProgressBar As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents NbMachinesFound As DevComponents.DotNetBar.LabelX
    Friend WithEvents ScanIPdebut As DevComponents.Editors.IpAddressInput
    Friend WithEvents ScanIPfin As DevComponents.Editors.IpAddressInput
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents DateDernierContact As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents PingListe As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Localisation As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents LabelX30 As DevComponents.DotNetBar.LabelX
    Friend WithEvents MailClient As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents EnvoiDonnees As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoScanCkeck As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents ListeMarques As DevComponents.DotNetBar.Controls.ComboTree
    Private AfficheErreur As String = ""
    Private MacNeutre As String = "00-00-00"
    Private NbMachine As Integer = 0
    Private IpLocale As String = Nothing
    Private PbSpoolThread As Boolean = False
    Private CodeCliChange As String = Nothing
    Private VilleCliChange As String = Nothing
    Private MailCliChange As String = Nothing
    Private ChiffreDebutPlageScan As Integer = 0
    Private ChiffreFinPlageScan As Integer = 0
    Private LocalIpAddress As String = "###"
    <Runtime.InteropServices.DllImport("user32", CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function GetInputState() As Integer
    End Function
    Friend WithEvents SnmpTypeUse As DevComponents.AdvTree.ColumnHeader
    Friend WithEvents MarqueUse As DevComponents.AdvTree.ColumnHeader
    Private ExecEnCours As Boolean = False
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents BalloonTip1 As DevComponents.DotNetBar.BalloonTip
    Friend WithEvents BalloonTip2 As DevComponents.DotNetBar.BalloonTip
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckCrypt As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents LabelX9 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX7 As DevComponents.DotNetBar.LabelX
    Friend WithEvents MdeAnonyme As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents ClicDroit2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ClicDroitMib As System.Windows.Forms.ToolStripMenuItem
    Private keepGoing As Boolean = True
    <Runtime.InteropServices.DllImport("iphlpapi.dll", CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Public Shared Function SendARP(
      ByVal DestIP As Integer,
      ByVal SrcIP As Integer,
      ByVal pMacAddr() As Byte,
      ByRef PhyAddrLen As Integer
    ) As Integer
    End Function

    Friend WithEvents SwitchBtnProxy As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents LabelX10 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX12 As DevComponents.DotNetBar.LabelX
    Friend WithEvents MdpProxy As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents PortProxy As DevComponents.Editors.IntegerInput
    Friend WithEvents LabelX13 As DevComponents.DotNetBar.LabelX
    Friend WithEvents IdProxy As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX14 As DevComponents.DotNetBar.LabelX
    Friend WithEvents TypeProxy As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelX17 As DevComponents.DotNetBar.LabelX
    Friend WithEvents AdresseProxy As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ExportMachine As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ImportMachine As DevComponents.DotNetBar.ButtonX
End Class
