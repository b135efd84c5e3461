' Stand-in for the controls of DevComponents DotNetBar (DevComponents.DotNetBar.Controls) that the
' GENEVA client uses, each a thin subclass of the nearest Windows Forms control.

Imports DevComponents.DotNetBar

Namespace DotNetBar.Controls

    Public Class TextBoxX
        Inherits TextBox

        Public ReadOnly Property Border As New ElementStyle
        Public Property DisabledBackColor As Color
        Public Property PreventEnterBeep As Boolean
        Public Property WatermarkEnabled As Boolean = True

        ''' <summary>Setting the text forgets the undo step, as the Windows edit control does.</summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                ClearUndo()
            End Set
        End Property
    End Class

    Public Class RichTextBoxEx
        Inherits RichTextBox

        Public ReadOnly Property BackgroundStyle As New ElementStyle
    End Class

    Public Class CheckBoxX
        Inherits CheckBox

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property FocusCuesEnabled As Boolean = True
        Public Property Style As eDotNetBarStyle
    End Class

    ''' <summary>On/off switch: a push-button CheckBox whose Value is its Checked state.</summary>
    Public Class SwitchButton
        Inherits CheckBox

        Public Event ValueChanged As EventHandler

        Public Sub New()
            Appearance = Appearance.Button
            TextAlign = ContentAlignment.MiddleCenter
            Text = "OFF"
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property FocusCuesEnabled As Boolean = True
        Public Property OffBackColor As Color
        Public Property SwitchBackColor As Color
        Public Property Style As eDotNetBarStyle

        Public Property Value As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            Text = If(Checked, "ON", "OFF")
            MyBase.OnCheckedChanged(e)
            RaiseEvent ValueChanged(Me, e)
        End Sub
    End Class

    ''' <summary>Progress indicator: a ProgressBar from 0 to 100.</summary>
    Public Class CircularProgress
        Inherits ProgressBar

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public Property FocusCuesEnabled As Boolean = True
        ''' <summary>
        ''' ProgressBarType is only stored here. The control stays a standard linear ProgressBar,
        ''' whereas DotNetBar draws CircularProgress as a circular indicator.
        ''' </summary>
        Public Property ProgressBarType As eCircularProgressType
        Public Property ProgressTextVisible As Boolean
        Public Shadows Property Style As eDotNetBarStyle
    End Class

    ''' <summary>
    ''' Drop-down list of nodes: a button that opens, below itself, an AdvTree holding Nodes (with
    ''' their check boxes). PopupClose is raised when the drop-down closes.
    ''' </summary>
    Public Class ComboTree
        Inherits Button

        Private ReadOnly _tree As New AdvTree.AdvTree With {.CheckBoxes = True, .HeaderStyle = ColumnHeaderStyle.None, .GridLines = False}
        Private ReadOnly _dropDown As New ToolStripDropDown With {.AutoClose = True, .AutoSize = False, .Padding = Padding.Empty}
        Private ReadOnly _host As ToolStripControlHost
        Private _watermarkText As String = ""

        Public Event PopupClose As EventHandler

        Public Sub New()
            TextAlign = ContentAlignment.MiddleLeft
            FlatStyle = FlatStyle.Flat
            _tree.Columns.Add(New AdvTree.ColumnHeader With {.Name = "Marque"})
            _tree.MarshalControl = Me
            _host = New ToolStripControlHost(_tree) With {.Margin = Padding.Empty, .Padding = Padding.Empty, .AutoSize = False, .ControlAlign = ContentAlignment.TopLeft}
            _dropDown.Items.Add(_host)
            AddHandler _dropDown.Closed, Sub(s, e) RaiseEvent PopupClose(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property ButtonDropDown As New Editors.InputButtonSettings
        Public Property DropDownHeight As Integer = 200
        Public Property KeyboardSearchEnabled As Boolean
        Public Property KeyboardSearchNoSelectionAllowed As Boolean
        Public Property LicenseKey As String
        Public Property SelectionBoxStyle As AdvTree.eSelectionStyle
        Public Property SelectionClosesPopup As Boolean
        Public Property Style As eDotNetBarStyle

        Public ReadOnly Property Nodes As AdvTree.NodeCollection
            Get
                Return _tree.Nodes
            End Get
        End Property

        Public Property WatermarkText As String
            Get
                Return _watermarkText
            End Get
            Set(value As String)
                _watermarkText = value
                Text = value
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            If _dropDown.Visible Then
                _dropDown.Close()
                Return
            End If
            Dim size As New Size(Width, DropDownHeight)
            _tree.Size = size
            _tree.Font = Font
            _tree.Columns(0).Width.Absolute = Width - SystemInformation.VerticalScrollBarWidth - 4
            _host.Size = size
            _dropDown.Size = size
            _dropDown.Show(Me, New Point(0, Height))
            _tree.Focus()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim x As Integer = Width - 16, y As Integer = Height \ 2 - 2
            Using arrow As New SolidBrush(If(Enabled, ForeColor, SystemColors.GrayText))
                e.Graphics.FillPolygon(arrow, {New Point(x, y), New Point(x + 9, y), New Point(x + 4, y + 5)})
            End Using
        End Sub
    End Class

End Namespace
