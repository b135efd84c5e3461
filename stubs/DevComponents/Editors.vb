' Stand-in for DevComponents Editors (namespace DevComponents.Editors): the integer and IP address
' inputs the GENEVA client uses, as thin subclasses of NumericUpDown and TextBox.

Imports DevComponents.DotNetBar

Namespace Editors

    ''' <summary>Settings of one of an input's buttons; only Visible has an effect.</summary>
    Public Class InputButtonSettings
        Private _visible As Boolean

        Friend VisibleChanged As Action

        Public Property Shortcut As eShortcut
        Public Property SymbolColor As Color

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If VisibleChanged IsNot Nothing Then VisibleChanged()
            End Set
        End Property
    End Class

    ''' <summary>Whole-number input: a NumericUpDown with an Integer Value between MinValue and MaxValue.</summary>
    Public Class IntegerInput
        Inherits NumericUpDown

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property ButtonFreeText As New InputButtonSettings

        Public Shadows Property Value As Integer
            Get
                Return CInt(MyBase.Value)
            End Get
            Set(value As Integer)
                MyBase.Value = Math.Min(Maximum, Math.Max(Minimum, value))
            End Set
        End Property

        Public Property MinValue As Integer
            Get
                Return CInt(Minimum)
            End Get
            Set(value As Integer)
                Minimum = value
            End Set
        End Property

        Public Property MaxValue As Integer
            Get
                Return CInt(Maximum)
            End Get
            Set(value As Integer)
                Maximum = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' IPv4 address input: a TextBox whose Value is the address as "a.b.c.d". TextChanged is raised
    ''' only while the text is a whole address. The custom button (shown when ButtonCustom.Visible)
    ''' raises ButtonCustomClick; SelectNextInputField then selects the following octet.
    ''' </summary>
    Public Class IpAddressInput
        Inherits TextBox
        Implements ISupportInitialize

        Private ReadOnly _customButton As New Button With {.Text = "...", .Dock = DockStyle.Right, .Width = 20, .Visible = False, .TabStop = False, .FlatStyle = FlatStyle.Flat, .Padding = Padding.Empty, .Font = New Font(FontFamily.GenericSansSerif, 6.0F)}
        Private _field As Integer

        Public Event ButtonCustomClick As EventHandler

        Public Sub New()
            Controls.Add(_customButton)
            AddHandler _customButton.Click, AddressOf CustomButtonClick
            ButtonCustom.VisibleChanged = Sub() _customButton.Visible = ButtonCustom.Visible
        End Sub

        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property ButtonCustom As New InputButtonSettings
        Public ReadOnly Property ButtonFreeText As New InputButtonSettings
        Public Property AllowEmptyState As Boolean = True
        Public Property AutoOverwrite As Boolean
        Public Property Style As eDotNetBarStyle

        Public Property Value As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public Property IsInputReadOnly As Boolean
            Get
                Return [ReadOnly]
            End Get
            Set(value As Boolean)
                [ReadOnly] = value
            End Set
        End Property

        ''' <summary>Selects the next of the four octets.</summary>
        Public Sub SelectNextInputField()
            Dim parts As String() = Text.Split("."c)
            _field = Math.Min(_field + 1, parts.Length - 1)
            Dim start As Integer = 0
            For i As Integer = 0 To _field - 1
                start += parts(i).Length + 1
            Next
            Focus()
            [Select](start, parts(_field).Length)
        End Sub

        Private Sub CustomButtonClick(sender As Object, e As EventArgs)
            _field = 0
            Focus()
            RaiseEvent ButtonCustomClick(Me, EventArgs.Empty)
        End Sub

        Private Shared Function IsAddress(text As String) As Boolean
            Dim parts As String() = text.Split("."c)
            If parts.Length <> 4 Then Return False
            For Each part As String In parts
                Dim n As Integer
                If Not Integer.TryParse(part, n) OrElse n < 0 OrElse n > 255 Then Return False
            Next
            Return True
        End Function

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            If IsAddress(Text) Then MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = "."c OrElse Char.IsControl(e.KeyChar)) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
