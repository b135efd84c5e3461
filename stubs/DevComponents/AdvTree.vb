' Stand-in for DevComponents AdvTree (namespace DevComponents.AdvTree): the multi-column node table
' of the GENEVA client, as a ListView in Details view. A Node is a ListViewItem whose Cells mirror its
' sub-items, one per column (hidden columns get no width). Cell 0 carries the node's check box and
' its image, taken from the tree's ImageList. Editable cells are edited in place in a TextBox; the
' edit ends in AfterCellEditComplete.

Imports DevComponents.DotNetBar

Namespace AdvTree

    Public Enum eTreeAction
        Code
        Keyboard
        Mouse
    End Enum

    ''' <summary>
    ''' Only FullRowSelect exists in this stub, while AdvTree also offers other selection styles.
    ''' </summary>
    Public Enum eSelectionStyle
        FullRowSelect
    End Enum

    Public Class NodeConnector
        Public Property LineColor As Color
    End Class

    Public Class CellEditEventArgs
        Inherits EventArgs

        Public Sub New(cell As Cell, action As eTreeAction)
            Me.Cell = cell
            Me.Action = action
        End Sub

        Public ReadOnly Property Cell As Cell
        Public ReadOnly Property Action As eTreeAction
    End Class

    Public Delegate Sub CellEditEventHandler(sender As Object, e As CellEditEventArgs)

    ''' <summary>A column's width; Absolute is in pixels.</summary>
    Public Class ColumnWidth
        Private ReadOnly _column As ColumnHeader
        Private _absolute As Integer = 60

        Friend Sub New(column As ColumnHeader)
            _column = column
        End Sub

        Public Property Absolute As Integer
            Get
                Return _absolute
            End Get
            Set(value As Integer)
                _absolute = value
                _column.ApplyWidth()
            End Set
        End Property
    End Class

    ''' <summary>A column of an AdvTree; a hidden column (Visible False) is given no width.</summary>
    Public Class ColumnHeader
        Inherits System.Windows.Forms.ColumnHeader

        Private _visible As Boolean = True

        Public Sub New()
            Width = New ColumnWidth(Me)
            ApplyWidth()
        End Sub

        Public Property Editable As Boolean = True
        Public Property StretchToFill As Boolean
        Public Shadows ReadOnly Property Width As ColumnWidth

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                ApplyWidth()
            End Set
        End Property

        Friend Sub ApplyWidth()
            MyBase.Width = If(_visible, Width.Absolute, 0)
        End Sub
    End Class

    ''' <summary>The columns of an AdvTree, in display order.</summary>
    Public Class ColumnHeaderCollection

        Private ReadOnly _tree As AdvTree

        Friend Sub New(tree As AdvTree)
            _tree = tree
        End Sub

        Public Function Add(column As ColumnHeader) As Integer
            _tree.ListViewColumns.Add(column)
            Return _tree.ListViewColumns.Count - 1
        End Function

        Default Public ReadOnly Property Item(index As Integer) As ColumnHeader
            Get
                Return DirectCast(_tree.ListViewColumns(index), ColumnHeader)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _tree.ListViewColumns.Count
            End Get
        End Property

        Friend Function IndexOfName(name As String) As Integer
            For i As Integer = 0 To Count - 1
                If Item(i).Name = name Then Return i
            Next
            Return -1
        End Function
    End Class

    ''' <summary>The image of a cell, as an index into the tree's ImageList (-1 for none).</summary>
    Public Class CellImages
        Private ReadOnly _cell As Cell
        Private _imageIndex As Integer = -1

        Friend Sub New(cell As Cell)
            _cell = cell
        End Sub

        Public Property ImageIndex As Integer
            Get
                Return _imageIndex
            End Get
            Set(value As Integer)
                _imageIndex = value
                _cell.ShowImage()
            End Set
        End Property
    End Class

    ''' <summary>One cell of a Node: the text shown in its column.</summary>
    Public Class Cell
        Private _text As String
        Private _node As Node
        Private _index As Integer

        Public Sub New(text As String)
            _text = If(text, "")
            Images = New CellImages(Me)
        End Sub

        Public ReadOnly Property Images As CellImages

        Public ReadOnly Property Parent As Node
            Get
                Return _node
            End Get
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                If _node IsNot Nothing Then _node.ShowCell(_index, _text)
            End Set
        End Property

        ''' <summary>The node's check state: only the first cell has a check box.</summary>
        Public Property Checked As Boolean
            Get
                Return _node IsNot Nothing AndAlso _node.Checked
            End Get
            Set(value As Boolean)
                If _node IsNot Nothing Then _node.Checked = value
            End Set
        End Property

        ''' <summary>The column this cell is shown in, once its node is in a tree.</summary>
        Public ReadOnly Property ColumnHeader As ColumnHeader
            Get
                Dim tree As AdvTree = If(_node Is Nothing, Nothing, _node.Tree)
                If tree Is Nothing OrElse _index >= tree.Columns.Count Then Return Nothing
                Return tree.Columns(_index)
            End Get
        End Property

        Friend ReadOnly Property Index As Integer
            Get
                Return _index
            End Get
        End Property

        Friend Sub Attach(node As Node, index As Integer)
            _node = node
            _index = index
        End Sub

        Friend Sub ShowImage()
            If _node IsNot Nothing AndAlso _index = 0 Then _node.ShowImage(Images.ImageIndex)
        End Sub
    End Class

    ''' <summary>The cells of a Node, one per column in order.</summary>
    Public Class CellCollection

        Private ReadOnly _node As Node
        Private ReadOnly _cells As New List(Of Cell)

        Friend Sub New(node As Node)
            _node = node
        End Sub

        Public Function Add(cell As Cell) As Integer
            Dim index As Integer = _cells.Count
            _cells.Add(cell)
            cell.Attach(_node, index)
            _node.AddCell(index, cell.Text)
            Return index
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Cell
            Get
                Return _cells(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _cells.Count
            End Get
        End Property

        ''' <summary>The cell in the column whose Name is given, or Nothing.</summary>
        Public Function GetByColumnName(columnName As String) As Cell
            Dim tree As AdvTree = _node.Tree
            If tree Is Nothing Then Return Nothing
            Dim index As Integer = tree.Columns.IndexOfName(columnName)
            If index < 0 OrElse index >= _cells.Count Then Return Nothing
            Return _cells(index)
        End Function
    End Class

    ''' <summary>A row of an AdvTree: a ListViewItem with Cells.</summary>
    Public Class Node
        Inherits ListViewItem

        Private _selectedCell As Cell

        ''' <summary>
        ''' A Node here is a flat ListView row with no child nodes and no expand or collapse, unlike
        ''' the AdvTree Node, which holds its own Nodes collection of children.
        ''' </summary>
        Public Sub New(text As String)
            MyBase.New(If(text, ""))
            Cells = New CellCollection(Me)
            Cells.Add(New Cell(text))
        End Sub

        Public ReadOnly Property Cells As CellCollection
        Public Property CheckBoxVisible As Boolean
        Public Property Editable As Boolean = True
        Public Property Selectable As Boolean = True
        ''' <summary>Shown on a right-click on the node (a ContextMenuStrip or a ContextMenu).</summary>
        Public Property ContextMenu As Object

        Public Property CheckState As CheckState
            Get
                Return If(Checked, CheckState.Checked, CheckState.Unchecked)
            End Get
            Set(value As CheckState)
                Checked = (value = CheckState.Checked)
            End Set
        End Property

        Public ReadOnly Property IsSelected As Boolean
            Get
                Return Selected
            End Get
        End Property

        ''' <summary>The cell last clicked; the first cell until then.</summary>
        Public Property SelectedCell As Cell
            Get
                Return If(_selectedCell, Cells(0))
            End Get
            Friend Set(value As Cell)
                _selectedCell = value
            End Set
        End Property

        Friend ReadOnly Property Tree As AdvTree
            Get
                Return TryCast(ListView, AdvTree)
            End Get
        End Property

        ''' <summary>Starts editing the cell in the given column, with the given text.</summary>
        Public Overloads Sub BeginEdit(columnIndex As Integer, initialText As String)
            If Tree IsNot Nothing Then Tree.BeginCellEdit(Me, columnIndex, initialText)
        End Sub

        Public Shadows Sub Remove()
            Dim owner As AdvTree = Tree
            If owner Is Nothing Then Return
            owner.OnUiThread(Sub()
                                 owner.CancelCellEdit(Me)
                                 owner.Items.Remove(Me)
                             End Sub)
        End Sub

        Friend Sub AddCell(index As Integer, text As String)
            If index < SubItems.Count Then
                SubItems(index).Text = text
            Else
                SubItems.Add(text)
            End If
        End Sub

        Friend Sub ShowCell(index As Integer, text As String)
            If Tree Is Nothing Then
                SubItems(index).Text = text
            Else
                Tree.OnUiThread(Sub() SubItems(index).Text = text)
            End If
        End Sub

        Friend Sub ShowImage(index As Integer)
            If Tree Is Nothing Then
                ImageIndex = index
            Else
                Tree.OnUiThread(Sub() ImageIndex = index)
            End If
        End Sub
    End Class

    ''' <summary>The nodes of an AdvTree. Enumeration goes over a copy, so nodes may be removed meanwhile.</summary>
    Public Class NodeCollection
        Implements IEnumerable

        Private ReadOnly _tree As AdvTree

        Friend Sub New(tree As AdvTree)
            _tree = tree
        End Sub

        ''' <summary>Adds the node at the end and returns its index.</summary>
        Public Function Add(node As Node) As Integer
            Dim index As Integer = -1
            _tree.OnUiThread(Sub()
                                 _tree.Items.Add(node)
                                 index = _tree.Items.Count - 1
                             End Sub)
            Return index
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Node
            Get
                Return DirectCast(_tree.Items(index), Node)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _tree.Items.Count
            End Get
        End Property

        Friend Sub Clear()
            _tree.OnUiThread(Sub() _tree.Items.Clear())
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim copy(_tree.Items.Count - 1) As ListViewItem
            _tree.Items.CopyTo(copy, 0)
            Return copy.GetEnumerator()
        End Function
    End Class

    Public Class ElementStyleCollection
        Inherits List(Of ElementStyle)
    End Class

    ''' <summary>
    ''' The node table: a ListView in Details view with one column per ColumnHeader. A right-click
    ''' shows the node's ContextMenu; a double-click raises NodeDoubleClick and, when CellEdit is on
    ''' and the column is Editable, edits the cell.
    ''' </summary>
    Public Class AdvTree
        Inherits ListView
        Implements ISupportInitialize

        Private _editBox As TextBox
        Private _editCell As Cell

        Public Event AfterCellEditComplete As CellEditEventHandler
        Public Event NodeDoubleClick As EventHandler

        Public Sub New()
            View = View.Details
            FullRowSelect = True
            GridLines = True
            HideSelection = False
            MultiSelect = False
            Columns = New Global.DevComponents.AdvTree.ColumnHeaderCollection(Me)
            Nodes = New NodeCollection(Me)
        End Sub

        Public Shadows ReadOnly Property Columns As Global.DevComponents.AdvTree.ColumnHeaderCollection
        Public ReadOnly Property Nodes As NodeCollection
        Public ReadOnly Property BackgroundStyle As New ElementStyle
        Public ReadOnly Property Styles As New ElementStyleCollection
        Public Property CellEdit As Boolean
        ''' <summary>
        ''' These settings, through NodeStyle and PathSeparator below, are only stored and change
        ''' nothing in this stub, whereas AdvTree uses them for drag and drop, node layout and
        ''' drawing.
        ''' </summary>
        Public Property DragDropEnabled As Boolean
        Public Property DragDropNodeCopyEnabled As Boolean
        Public Property ExpandWidth As Integer
        Public Property Indent As Integer
        Public Property LicenseKey As String
        Public Property MultiNodeDragCountVisible As Boolean
        Public Property MultiNodeDragDropAllowed As Boolean
        Public Property NodesConnector As NodeConnector
        Public Property NodeStyle As ElementStyle
        Public Property PathSeparator As String = "\"
        ''' <summary>The control whose thread owns the nodes, when the tree is not on a form itself.</summary>
        Friend Property MarshalControl As Control

        Friend ReadOnly Property ListViewColumns As ListView.ColumnHeaderCollection
            Get
                Return MyBase.Columns
            End Get
        End Property

        Public Property ImageList As ImageList
            Get
                Return SmallImageList
            End Get
            Set(value As ImageList)
                SmallImageList = value
            End Set
        End Property

        Public ReadOnly Property SelectedNode As Node
            Get
                If SelectedItems.Count = 0 Then Return Nothing
                Return DirectCast(SelectedItems(0), Node)
            End Get
        End Property

        ''' <summary>
        ''' This method only closes any open edit and removes the nodes from the list; it does not
        ''' dispose them, unlike AdvTree's method of this name.
        ''' </summary>
        Public Sub ClearAndDisposeAllNodes()
            CancelCellEdit(Nothing)
            Nodes.Clear()
        End Sub

        ''' <summary>Runs the action on the thread that owns the tree (nodes may be changed from workers).</summary>
        Friend Sub OnUiThread(action As Action)
            Dim owner As Control = If(MarshalControl, Me)
            If owner.IsHandleCreated AndAlso owner.InvokeRequired Then
                owner.Invoke(action)
            Else
                action()
            End If
        End Sub

        Private Function ColumnAt(node As Node, x As Integer) As Integer
            Dim left As Integer = node.Bounds.Left
            For i As Integer = 0 To ListViewColumns.Count - 1
                left += ListViewColumns(i).Width
                If x < left Then Return i
            Next
            Return -1
        End Function

        Private Function NodeAt(location As Point, ByRef column As Integer) As Node
            Dim node As Node = TryCast(GetItemAt(location.X, location.Y), Node)
            column = -1
            If node IsNot Nothing Then
                column = ColumnAt(node, location.X)
                If column >= 0 AndAlso column < node.Cells.Count Then node.SelectedCell = node.Cells(column)
            End If
            Return node
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim column As Integer
            Dim node As Node = NodeAt(e.Location, column)
            If node IsNot Nothing AndAlso e.Button = MouseButtons.Right Then node.Selected = True
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button <> MouseButtons.Right Then Return
            Dim column As Integer
            Dim node As Node = NodeAt(e.Location, column)
            If node Is Nothing Then Return
            Dim strip As ContextMenuStrip = TryCast(node.ContextMenu, ContextMenuStrip)
            If strip IsNot Nothing Then strip.Show(Me, e.Location)
            Dim menu As ContextMenu = TryCast(node.ContextMenu, ContextMenu)
            If menu IsNot Nothing Then menu.Show(Me, e.Location)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim column As Integer
            Dim node As Node = NodeAt(e.Location, column)
            If node Is Nothing Then Return
            node.Selected = True
            RaiseEvent NodeDoubleClick(Me, EventArgs.Empty)
            If CellEdit AndAlso node.Editable AndAlso column >= 0 AndAlso column < node.Cells.Count _
               AndAlso Columns(column).Editable AndAlso node.ListView Is Me Then
                BeginCellEdit(node, column, node.Cells(column).Text)
            End If
        End Sub

        ''' <summary>Opens a TextBox over the cell; Enter or leaving it ends the edit, Escape cancels it.</summary>
        Friend Sub BeginCellEdit(node As Node, column As Integer, initialText As String)
            CancelCellEdit(Nothing)
            If column < 0 OrElse column >= node.Cells.Count OrElse Parent Is Nothing Then Return
            node.EnsureVisible()
            Dim rowBounds As Rectangle = node.Bounds
            Dim left As Integer = rowBounds.Left
            For i As Integer = 0 To column - 1
                left += ListViewColumns(i).Width
            Next
            Dim cellBounds As New Rectangle(left, rowBounds.Top, Math.Max(ListViewColumns(column).Width, 40), rowBounds.Height)
            _editCell = node.Cells(column)
            _editBox = New TextBox With {.Text = If(initialText, ""), .BorderStyle = BorderStyle.FixedSingle, .Font = Font}
            _editBox.Bounds = Parent.RectangleToClient(RectangleToScreen(cellBounds))
            AddHandler _editBox.KeyDown, AddressOf EditBoxKeyDown
            AddHandler _editBox.LostFocus, AddressOf EditBoxLostFocus
            Parent.Controls.Add(_editBox)
            _editBox.BringToFront()
            _editBox.Focus()
            _editBox.SelectionStart = _editBox.TextLength
        End Sub

        ''' <summary>Closes the edit box without a change (for every node when node is Nothing).</summary>
        Friend Sub CancelCellEdit(node As Node)
            If _editBox Is Nothing Then Return
            If node IsNot Nothing AndAlso _editCell.Parent IsNot node Then Return
            CloseEditBox()
        End Sub

        Private Function CloseEditBox() As String
            Dim box As TextBox = _editBox
            _editBox = Nothing
            RemoveHandler box.LostFocus, AddressOf EditBoxLostFocus
            RemoveHandler box.KeyDown, AddressOf EditBoxKeyDown
            If box.Parent IsNot Nothing Then box.Parent.Controls.Remove(box)
            box.Dispose()
            Return box.Text
        End Function

        Private Sub EndCellEdit(action As eTreeAction)
            If _editBox Is Nothing Then Return
            Dim cell As Cell = _editCell
            Dim text As String = CloseEditBox()
            cell.Text = text
            Focus()
            RaiseEvent AfterCellEditComplete(Me, New CellEditEventArgs(cell, action))
        End Sub

        Private Sub EditBoxKeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                EndCellEdit(eTreeAction.Keyboard)
            ElseIf e.KeyCode = Keys.Escape Then
                e.SuppressKeyPress = True
                CloseEditBox()
                Focus()
            End If
        End Sub

        Private Sub EditBoxLostFocus(sender As Object, e As EventArgs)
            EndCellEdit(eTreeAction.Mouse)
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, while AdvTree uses them to hold off
        ''' layout while designer code sets its properties.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
