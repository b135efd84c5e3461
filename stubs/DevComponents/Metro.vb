' Stand-in for the Metro part of DevComponents DotNetBar (DevComponents.DotNetBar.Metro): the
' application form, the shell with its tab strip, its tabs and their panels. Only the members the
' GENEVA client forms use; colours, borders and texts are plain holders.

Namespace DotNetBar.Metro

    Public Class BorderColors
        Public Sub New(left As Color, top As Color, right As Color, bottom As Color)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
        End Sub

        Public Property Left As Color
        Public Property Top As Color
        Public Property Right As Color
        Public Property Bottom As Color
    End Class

    Public Class Thickness
        Public Sub New(left As Double, top As Double, right As Double, bottom As Double)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
        End Sub

        Public Property Left As Double
        Public Property Top As Double
        Public Property Right As Double
        Public Property Bottom As Double
    End Class

    ''' <summary>A Windows Forms form; Sizable chooses between a sizable and a fixed border.</summary>
    Public Class MetroAppForm
        Inherits Form

        Public Property BorderColor As BorderColors
        Public Property BorderThickness As Thickness
        Public Property SystemMenuClose As String
        Public Property SystemMenuMaximize As String
        Public Property SystemMenuMinimize As String
        Public Property SystemMenuMove As String
        Public Property SystemMenuRestore As String
        Public Property SystemMenuSize As String

        Public Property Sizable As Boolean
            Get
                Return FormBorderStyle = FormBorderStyle.Sizable
            End Get
            Set(value As Boolean)
                FormBorderStyle = If(value, FormBorderStyle.Sizable, FormBorderStyle.FixedSingle)
            End Set
        End Property

        Private _showInTaskbar As Boolean = True

        ''' <summary>
        ''' Under Mono, changing Form.ShowInTaskbar once the window exists re-creates the window: Load
        ''' is raised a second time, and a window created minimized can then no longer be shown when
        ''' there is no window manager. So the form gets the value only while it has no window;
        ''' afterwards the value only updates the window's styles.
        ''' </summary>
        Public Shadows Property ShowInTaskbar As Boolean
            Get
                Return _showInTaskbar
            End Get
            Set(value As Boolean)
                _showInTaskbar = value
                If IsHandleCreated Then UpdateStyles() Else MyBase.ShowInTaskbar = value
            End Set
        End Property

        Private _windowState As FormWindowState = FormWindowState.Normal

        ''' <summary>
        ''' Under Mono with no window manager (Xvfb), a shown window cannot be iconified, so
        ''' Form.WindowState reads back Normal after Minimized is set. The form reports the state it
        ''' was last given.
        ''' </summary>
        Public Shadows Property WindowState As FormWindowState
            Get
                Return _windowState
            End Get
            Set(value As FormWindowState)
                _windowState = value
                MyBase.WindowState = value
            End Set
        End Property

        Protected Overrides ReadOnly Property CreateParams As CreateParams
            Get
                Const WS_EX_APPWINDOW As Integer = &H40000
                Dim params As CreateParams = MyBase.CreateParams
                If Not _showInTaskbar Then params.ExStyle = params.ExStyle And Not WS_EX_APPWINDOW
                Return params
            End Get
        End Property
    End Class

    ''' <summary>The shell's texts for its quick-access toolbar and ribbon menus (held, not shown).</summary>
    Public Class MetroShellSystemText
        Public Property MaximizeRibbonText As String
        Public Property MinimizeRibbonText As String
        Public Property QatAddItemText As String
        Public Property QatCustomizeMenuLabel As String
        Public Property QatCustomizeText As String
        Public Property QatDialogAddButton As String
        Public Property QatDialogCancelButton As String
        Public Property QatDialogCaption As String
        Public Property QatDialogCategoriesLabel As String
        Public Property QatDialogOkButton As String
        Public Property QatDialogPlacementCheckbox As String
        Public Property QatDialogRemoveButton As String
        Public Property QatPlaceAboveRibbonText As String
        Public Property QatPlaceBelowRibbonText As String
        Public Property QatRemoveItemText As String
    End Class

    ''' <summary>
    ''' A panel with a strip of tab buttons, one per MetroTabItem in Items, across its top. The panels
    ''' (MetroTabPanel, docked to fill) sit below the strip; only the checked item's panel shows.
    ''' </summary>
    Public Class MetroShell
        Inherits Panel

        Private Const StripHeight As Integer = 69
        Private ReadOnly _strip As New FlowLayoutPanel
        Private _tabStripFont As Font

        Public Sub New()
            _strip.Location = New Point(0, 0)
            _strip.Height = StripHeight
            _strip.Padding = New Padding(6, 32, 0, 0)
            _strip.WrapContents = False
            _strip.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            Controls.Add(_strip)
            Padding = New Padding(0, StripHeight, 0, 0)
            Items.ItemAdded = AddressOf AddTab
        End Sub

        Public ReadOnly Property Items As New SubItemsCollection
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property SystemText As New MetroShellSystemText
        Public Property CanCustomize As Boolean
        Public Property CaptionVisible As Boolean
        Public Property HelpButtonText As String
        Public Property HelpButtonVisible As Boolean
        Public Property KeyTipsFont As Font
        Public Property SettingsButtonVisible As Boolean
        Public Property ShowIcon As Boolean

        Public Property TabStripFont As Font
            Get
                Return _tabStripFont
            End Get
            Set(value As Font)
                _tabStripFont = value
                For Each item As BaseItem In Items
                    Dim tab As MetroTabItem = TryCast(item, MetroTabItem)
                    If tab Is Nothing Then Continue For
                    tab.TabButton.Font = value
                    tab.FitButton()
                Next
            End Set
        End Property

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            _strip.Width = ClientSize.Width
        End Sub

        Private Sub AddTab(item As BaseItem)
            Dim tab As MetroTabItem = TryCast(item, MetroTabItem)
            If tab Is Nothing Then Return
            tab.Shell = Me
            If _tabStripFont IsNot Nothing Then tab.TabButton.Font = _tabStripFont
            tab.FitButton()
            _strip.Controls.Add(tab.TabButton)
            UpdateTabs()
        End Sub

        ''' <summary>Shows the checked item's panel and hides the others'.</summary>
        Friend Sub UpdateTabs()
            For Each item As BaseItem In Items
                Dim tab As MetroTabItem = TryCast(item, MetroTabItem)
                If tab Is Nothing Then Continue For
                tab.TabButton.Checked = tab.Checked
                tab.TabButton.BackColor = If(tab.Checked, Color.FromArgb(43, 86, 154), Color.White)
                tab.TabButton.ForeColor = If(tab.Checked, Color.White, Color.Black)
                If tab.Panel IsNot Nothing Then
                    tab.Panel.Visible = tab.Checked
                    If tab.Checked Then tab.Panel.BringToFront()
                End If
            Next
        End Sub

        Friend Sub Check(checkedTab As MetroTabItem)
            For Each item As BaseItem In Items
                Dim tab As MetroTabItem = TryCast(item, MetroTabItem)
                If tab IsNot Nothing AndAlso tab IsNot checkedTab Then tab.SetChecked(False)
            Next
            UpdateTabs()
        End Sub
    End Class

    ''' <summary>One tab of a MetroShell: a button in the shell's strip that shows its Panel.</summary>
    Public Class MetroTabItem
        Inherits BaseItem

        Private _checked As Boolean
        Private _panel As MetroTabPanel
        Friend ReadOnly TabButton As New RadioButton With {
            .Appearance = Appearance.Button, .AutoCheck = False, .TextAlign = ContentAlignment.MiddleCenter,
            .FlatStyle = FlatStyle.Flat, .Margin = New Padding(0, 0, 4, 0)}
        Friend Shell As MetroShell

        ''' <summary>Raised when the user clicks the tab.</summary>
        Public Event Click As EventHandler

        Public Sub New()
            AddHandler TabButton.Click, AddressOf ButtonClick
        End Sub

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
                If Shell Is Nothing Then Return
                If value Then Shell.Check(Me) Else Shell.UpdateTabs()
            End Set
        End Property

        Public Property Panel As MetroTabPanel
            Get
                Return _panel
            End Get
            Set(value As MetroTabPanel)
                _panel = value
                If Shell IsNot Nothing Then Shell.UpdateTabs()
            End Set
        End Property

        Friend Sub SetChecked(value As Boolean)
            _checked = value
        End Sub

        Protected Overrides Sub OnTextChanged()
            TabButton.Text = Text
            FitButton()
        End Sub

        Friend Sub FitButton()
            Dim textSize As Size = TextRenderer.MeasureText(TabButton.Text, TabButton.Font)
            TabButton.Size = New Size(textSize.Width + 20, Math.Max(textSize.Height + 10, 30))
        End Sub

        Private Sub ButtonClick(sender As Object, e As EventArgs)
            Checked = True
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The page of a MetroTabItem.</summary>
    Public Class MetroTabPanel
        Inherits Panel

        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ElementStyle
        Public ReadOnly Property StyleMouseDown As New ElementStyle
        Public ReadOnly Property StyleMouseOver As New ElementStyle
    End Class

End Namespace

Namespace DotNetBar.Metro.ColorTables

    Public Class MetroColorGeneratorParameters
        Public Sub New(canvasColor As Color, baseColor As Color)
            Me.CanvasColor = canvasColor
            Me.BaseColor = baseColor
        End Sub

        Public Property CanvasColor As Color
        Public Property BaseColor As Color
    End Class

End Namespace
