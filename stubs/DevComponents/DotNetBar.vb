' Stand-in for DevComponents DotNetBar (namespace DevComponents.DotNetBar), which no registry serves.
' It holds only the types and members that GENEVA's client forms use, each a thin subclass of the
' nearest Windows Forms control so that the windows open and work under Mono. Styling members are
' plain holders of what the designer sets; they change nothing on screen.

Namespace DotNetBar

    Public Enum eCornerType
        Square
    End Enum

    Public Enum eDotNetBarStyle
        OfficeXP
        Metro
        StyleManagerControlled
    End Enum

    Public Enum eStyle
        Metro
    End Enum

    Public Enum eButtonColor
        OrangeWithBackground
    End Enum

    Public Enum eShortcut
        None
        F1
        F2
    End Enum

    Public Enum eTabStripAlignment
        Top
        Left
    End Enum

    Public Enum eSuperTabStyle
        Office2010BackstageBlue
    End Enum

    Public Enum eCircularProgressType
        Dot
    End Enum

    ''' <summary>Holder of the style values the designer sets (BackgroundStyle, Border, node style).</summary>
    Public Class ElementStyle
        Public Property CornerType As eCornerType
        Public Property [Class] As String = ""
        Public Property Name As String = ""
        Public Property TextColor As Color
    End Class

    ''' <summary>Base of the non-control items: metro tabs, super tabs and control-box buttons.</summary>
    Public Class BaseItem
        Inherits Component

        Private _text As String = ""

        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property GlobalItem As Boolean

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                OnTextChanged()
            End Set
        End Property

        Protected Overridable Sub OnTextChanged()
        End Sub
    End Class

    ''' <summary>List of items with the AddRange the designer calls; tells its owner of each addition.</summary>
    Public Class SubItemsCollection
        Inherits List(Of BaseItem)

        Friend ItemAdded As Action(Of BaseItem)

        Public Shadows Sub Add(item As BaseItem)
            MyBase.Add(item)
            If ItemAdded IsNot Nothing Then ItemAdded(item)
        End Sub

        Public Shadows Sub AddRange(items As BaseItem())
            For Each item As BaseItem In items
                Add(item)
            Next
        End Sub
    End Class

    Public Class LabelX
        Inherits Label

        Public ReadOnly Property BackgroundStyle As New ElementStyle
    End Class

    Public Class RoundRectangleShapeDescriptor
        Public Sub New(cornerSize As Integer)
            Me.CornerSize = cornerSize
        End Sub

        Public Property CornerSize As Integer
    End Class

    Public Class ButtonX
        Inherits Button

        Public Property ColorTable As eButtonColor
        Public Property FocusCuesEnabled As Boolean = True
        Public Property Style As eDotNetBarStyle
        Public Property Shape As RoundRectangleShapeDescriptor
    End Class

    Public Class StyleManager
        Inherits Component

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ManagerStyle As eStyle
        Public Property MetroColorParameters As Metro.ColorTables.MetroColorGeneratorParameters
    End Class

    ''' <summary>Balloon help shown on demand, through a Windows Forms tooltip.</summary>
    Public Class BalloonTip
        Inherits ToolTip

        Private ReadOnly _captions As New Dictionary(Of Control, String)
        Private ReadOnly _texts As New Dictionary(Of Control, String)
        Private _shownOn As Control

        Public Property AntiAlias As Boolean
        ''' <summary>Seconds before the balloon closes by itself.</summary>
        Public Property AutoCloseTimeOut As Integer = 6
        Public Property DefaultBalloonWidth As Integer
        Public Property MinimumBalloonWidth As Integer
        Public Property ShowBalloonOnFocus As Boolean

        Public Sub SetBalloonCaption(control As Control, caption As String)
            _captions(control) = caption
        End Sub

        Public Sub SetBalloonText(control As Control, text As String)
            _texts(control) = text
        End Sub

        Public Sub ShowBalloon(control As Control)
            Dim text As String = Nothing
            If Not _texts.TryGetValue(control, text) Then Return
            Dim caption As String = Nothing
            _captions.TryGetValue(control, caption)
            ToolTipTitle = If(caption, "")
            _shownOn = control
            Show(text, control, 0, control.Height, AutoCloseTimeOut * 1000)
        End Sub

        Public Sub CloseBalloon()
            If _shownOn IsNot Nothing Then Hide(_shownOn)
            _shownOn = Nothing
        End Sub
    End Class

    ''' <summary>Message box: hands on to MessageBox.Show.</summary>
    Public NotInheritable Class MessageBoxEx
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Every overload passes its arguments straight to the standard Windows Forms MessageBox,
        ''' so the box looks like the system dialog rather than a DotNetBar-styled message box.
        ''' </summary>
        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons, icon)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, defaultButton As MessageBoxDefaultButton) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon, defaultButton)
        End Function
    End Class

    ''' <summary>Tab control whose pages are SuperTabControlPanel; tabs drawn with horizontal text.</summary>
    Public Class SuperTabControl
        Inherits TabControl
        Implements ISupportInitialize

        Private _tabAlignment As eTabStripAlignment
        Private _fixedTabSize As Size

        Public Sub New()
            DrawMode = TabDrawMode.OwnerDrawFixed
            SizeMode = TabSizeMode.Fixed
            ' Tabs here only asks for a repaint when an item is added, so a SuperTabItem added to
            ' it adds no page. A tab appears only once a SuperTabControlPanel is in TabPages. In
            ' DotNetBar, the items in Tabs are themselves the tabs shown.
            Tabs.ItemAdded = Sub(item) Invalidate()
        End Sub

        Public ReadOnly Property ControlBox As New SuperTabControlBox
        Public ReadOnly Property Tabs As New SubItemsCollection
        Public Property ReorderTabsEnabled As Boolean
        Public Property SelectedTabFont As Font
        Public Property TabFont As Font
        Public Property TabHorizontalSpacing As Integer
        Public Property TabStripColor As Rendering.SuperTabColorTable
        Public Property TabStyle As eSuperTabStyle

        Public Property SelectedTabIndex As Integer
            Get
                Return SelectedIndex
            End Get
            Set(value As Integer)
                If value < TabCount Then SelectedIndex = value
            End Set
        End Property

        Public Property FixedTabSize As Size
            Get
                Return _fixedTabSize
            End Get
            Set(value As Size)
                _fixedTabSize = value
                ApplyItemSize()
            End Set
        End Property

        Public Property TabAlignment As eTabStripAlignment
            Get
                Return _tabAlignment
            End Get
            Set(value As eTabStripAlignment)
                _tabAlignment = value
                Alignment = If(value = eTabStripAlignment.Left, System.Windows.Forms.TabAlignment.Left, System.Windows.Forms.TabAlignment.Top)
                If value = eTabStripAlignment.Left Then Multiline = True
                ApplyItemSize()
            End Set
        End Property

        Private Sub ApplyItemSize()
            Dim across As Integer = If(_fixedTabSize.Width > 0, _fixedTabSize.Width, 110)
            If _tabAlignment = eTabStripAlignment.Left Then
                ItemSize = New Size(32, across)
            Else
                ItemSize = New Size(across, 26)
            End If
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index < 0 OrElse e.Index >= TabCount Then Return
            Dim selected As Boolean = (e.Index = SelectedIndex)
            Dim font As Font = If(selected, If(SelectedTabFont, Me.Font), If(TabFont, Me.Font))
            Using back As New SolidBrush(If(selected, Color.FromArgb(53, 152, 219), Color.White))
                e.Graphics.FillRectangle(back, e.Bounds)
            End Using
            TextRenderer.DrawText(e.Graphics, TabPages(e.Index).Text, font, e.Bounds,
                                  If(selected, Color.White, Color.Black),
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The close and menu boxes of a SuperTabControl's strip.</summary>
    Public Class SuperTabControlBox
        Inherits BaseItem

        Public Sub New()
            Visible = True
        End Sub

        Public ReadOnly Property CloseBox As New BaseItem
        Public ReadOnly Property MenuBox As New BaseItem
        Public ReadOnly Property SubItems As New SubItemsCollection
    End Class

    ''' <summary>One page of a SuperTabControl.</summary>
    Public Class SuperTabControlPanel
        Inherits TabPage

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property PanelColor As Rendering.SuperTabPanelColorTable
        Public Property TabItem As SuperTabItem
    End Class

    ''' <summary>The tab of a SuperTabControlPanel: its Text is the page's tab text.</summary>
    Public Class SuperTabItem
        Inherits BaseItem

        Private _attachedControl As SuperTabControlPanel

        Public Property TabColor As Rendering.SuperTabItemColorTable

        Public Property AttachedControl As SuperTabControlPanel
            Get
                Return _attachedControl
            End Get
            Set(value As SuperTabControlPanel)
                _attachedControl = value
                OnTextChanged()
            End Set
        End Property

        Protected Overrides Sub OnTextChanged()
            If _attachedControl IsNot Nothing Then _attachedControl.Text = Text
        End Sub
    End Class

End Namespace
