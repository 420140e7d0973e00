' Stand-in for the commercial PureComponents TreeView control, which can't be had here: the
' library, layers and components trees. It is the Windows Forms TreeView with the program's
' own members on top: nodes keyed by a string found live with GetNodeByKey, Nodes.Add(text, key),
' a per-node Image, label editing started by BeginEdit, events with the program's signatures,
' and (with AutoDragDrop) moving a node by dragging it onto another node or onto its edge.
Imports System.ComponentModel

Namespace PureComponents.TreeView

    Public Class TreeView
        Inherits System.Windows.Forms.TreeView

        Public Shadows Event BeforeLabelEdit(oNode As Node, e As CancelEventArgs)
        Public Shadows Event AfterLabelEdit(oNode As Node)
        Public Event AfterNodeSelect(oNode As Node)
        Public Shadows Event NodeMouseClick(e As EventArgs, oNode As Node)
        Public Event NodeMouseDblClick(e As EventArgs, oNode As Node)
        Public Event BeforeNodePositionChange(oNode As Node)
        Public Event AfterNodePositionChange(oNode As Node)

        ' Stored only: the tree has no built-in menus or check boxes of its own.
        Public Property AllowAdding As Boolean
        Public Property AllowArranging As Boolean
        Public Property AllowDeleting As Boolean
        Public Property AllowEditing As Boolean
        Public Property AutoDragDrop As Boolean
        Public Property ContextMenuArranging As Boolean
        Public Property ContextMenuEditing As Boolean
        Public Property ContextMenuXmlOperations As Boolean
        Public Property ContextMenuStrings As New ContextMenuStrings
        Public Property ExpandOnDblClick As Boolean
        Public Property Flags As Boolean
        Public Shadows Property LabelEdit As Boolean
        Public Shadows Property ImageList As ImageList
        Public Property Multiline As Boolean
        Public Property NodeAutoNumbering As Boolean
        Public Property SelectionMode As SelectionMode
        Public Property Style As New TreeViewStyle
        Public Property TooltipPopDelay As Integer

        Private ReadOnly images As New ImageList
        Private ReadOnly imageIndexes As New Dictionary(Of Image, Integer)
        Private userSelecting As Boolean
        Private editBox As TextBox
        Private editNode As Node
        Private dragNode As Node
        Private dragStart As Point
        Private dragging As Boolean

        Public Sub New()
            HideSelection = False
            images.ColorDepth = ColorDepth.Depth32Bit
            images.ImageSize = New Size(16, 16)
            ' Index 0 is blank, for the nodes that have no image.
            images.Images.Add(New Bitmap(16, 16))
            MyBase.ImageList = images
        End Sub

        Public Shadows ReadOnly Property Nodes As NodeCollection
            Get
                Return New NodeCollection(MyBase.Nodes)
            End Get
        End Property

        ' Nothing once the selected node has left the tree (removed, or the tree cleared).
        Public Shadows Property SelectedNode As Node
            Get
                Dim n As Node = CType(MyBase.SelectedNode, Node)
                Return If(n IsNot Nothing AndAlso n.TreeView Is Me, n, Nothing)
            End Get
            Set(value As Node)
                MyBase.SelectedNode = value
            End Set
        End Property

        ' Looks the key up in the live tree, depth first in tree order; Nothing when no node has it.
        Public Function GetNodeByKey(key As String) As Node
            Return FindKey(MyBase.Nodes, key)
        End Function

        Private Function FindKey(items As TreeNodeCollection, key As String) As Node
            For Each n As Node In items
                If n.Key = key Then Return n
                Dim found As Node = FindKey(n.ChildNodes, key)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        ' Keys are not indexed (GetNodeByKey searches the tree), so there is nothing to forget.
        Public Sub ClearNodeKeys()
        End Sub

        Friend Function IndexOfImage(img As Image) As Integer
            If img Is Nothing Then Return 0
            If Not imageIndexes.ContainsKey(img) Then
                images.Images.Add(img)
                imageIndexes(img) = images.Images.Count - 1
            End If
            Return imageIndexes(img)
        End Function

        ' AfterNodeSelect reports what the user selects (mouse, keys), never code or removals.
        Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            If e.Node IsNot Nothing AndAlso (userSelecting OrElse e.Action <> TreeViewAction.Unknown) Then
                RaiseEvent AfterNodeSelect(CType(e.Node, Node))
            End If
        End Sub

        ' Any button selects the node under the mouse first, so the click handlers and the
        ' context menu act on it.
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            FinishEdit(False)
            Dim n As Node = CType(GetNodeAt(e.Location), Node)
            If n IsNot Nothing Then
                If n IsNot MyBase.SelectedNode Then
                    userSelecting = True
                    MyBase.SelectedNode = n
                    userSelecting = False
                End If
                RaiseEvent NodeMouseClick(e, n)
            End If
            dragNode = If(AutoDragDrop AndAlso e.Button = MouseButtons.Left AndAlso n IsNot Nothing AndAlso n.Parent IsNot Nothing, n, Nothing)
            dragStart = e.Location
            dragging = False
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If dragNode Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
            If Not dragging AndAlso (Math.Abs(e.X - dragStart.X) > SystemInformation.DragSize.Width OrElse
                                     Math.Abs(e.Y - dragStart.Y) > SystemInformation.DragSize.Height) Then
                dragging = True
                Cursor = Cursors.Hand
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If dragging Then
                Cursor = Cursors.Default
                DropAt(dragNode, e.Location)
            End If
            dragNode = Nothing
            dragging = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim n As Node = CType(GetNodeAt(e.Location), Node)
            If n IsNot Nothing Then RaiseEvent NodeMouseDblClick(e, n)
        End Sub

        ' Dropped on the upper or lower quarter of a node, the dragged node goes before or after
        ' it; elsewhere on the node it becomes its last child. No drop on itself or below itself.
        Private Sub DropAt(moved As Node, p As Point)
            Dim target As TreeNode = GetNodeAt(p)
            Dim a As TreeNode = target
            While a IsNot Nothing
                If a Is moved Then Return
                a = a.Parent
            End While
            If target Is Nothing Then Return
            RaiseEvent BeforeNodePositionChange(moved)
            Dim offset As Integer = p.Y - target.Bounds.Top, quarter As Integer = target.Bounds.Height \ 4
            moved.Remove()
            Dim siblings As TreeNodeCollection = If(target.Parent Is Nothing, MyBase.Nodes, target.Parent.Nodes)
            If offset < quarter Then
                siblings.Insert(target.Index, moved)
            ElseIf offset >= target.Bounds.Height - quarter Then
                siblings.Insert(target.Index + 1, moved)
            Else
                target.Nodes.Add(moved)
                target.Expand()
            End If
            MyBase.SelectedNode = moved
            RaiseEvent AfterNodePositionChange(moved)
        End Sub

        ' Label editing: BeforeLabelEdit may cancel; Enter or leaving the box commits, Esc
        ' cancels. The new text is in the node before AfterLabelEdit, which may change it back
        ' or rebuild the tree.
        Friend Sub StartEdit(n As Node)
            FinishEdit(False)
            Dim e As New CancelEventArgs
            RaiseEvent BeforeLabelEdit(n, e)
            If e.Cancel OrElse n.TreeView IsNot Me Then Return
            MyBase.SelectedNode = n
            n.EnsureVisible()
            editNode = n
            editBox = New TextBox With {.Text = n.Text}
            Dim r As Rectangle = n.Bounds
            editBox.SetBounds(r.X, r.Y, Math.Max(r.Width + 40, 100), r.Height)
            AddHandler editBox.KeyDown, AddressOf EditKeyDown
            AddHandler editBox.LostFocus, Sub() FinishEdit(False)
            Controls.Add(editBox)
            editBox.Focus()
            editBox.SelectAll()
        End Sub

        Private Sub EditKeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape Then
                e.SuppressKeyPress = True
                FinishEdit(e.KeyCode = Keys.Escape)
            End If
        End Sub

        Friend Sub FinishEdit(cancel As Boolean)
            If editBox Is Nothing Then Return
            Dim box As TextBox = editBox, n As Node = editNode, text As String = editBox.Text
            editBox = Nothing
            editNode = Nothing
            Controls.Remove(box)
            box.Dispose()
            If cancel OrElse text = n.Text OrElse n.TreeView IsNot Me Then Return
            n.Text = text
            Focus()
            RaiseEvent AfterLabelEdit(n)
        End Sub

    End Class

    ' A tree node with the program's key; Parent and Nodes give the program's types.
    Public Class Node
        Inherits TreeNode

        Private imageValue As Image

        Public Property Key As String

        Public Shadows ReadOnly Property Parent As Node
            Get
                Return CType(MyBase.Parent, Node)
            End Get
        End Property

        Public Shadows ReadOnly Property Nodes As NodeCollection
            Get
                Return New NodeCollection(MyBase.Nodes)
            End Get
        End Property

        Friend ReadOnly Property ChildNodes As TreeNodeCollection
            Get
                Return MyBase.Nodes
            End Get
        End Property

        Public Property Image As Image
            Get
                Return imageValue
            End Get
            Set(value As Image)
                imageValue = value
                Dim tree As Global.PureComponents.TreeView.TreeView = TryCast(TreeView, Global.PureComponents.TreeView.TreeView)
                If tree IsNot Nothing Then
                    ImageIndex = tree.IndexOfImage(value)
                    SelectedImageIndex = ImageIndex
                End If
            End Set
        End Property

        Public Shadows Sub BeginEdit()
            Dim tree As Global.PureComponents.TreeView.TreeView = TryCast(TreeView, Global.PureComponents.TreeView.TreeView)
            If tree IsNot Nothing Then tree.StartEdit(Me)
        End Sub

        ' Ends a label edit begun with BeginEdit, as Enter (False) or Esc (True) would.
        Public Shadows Sub EndEdit(cancel As Boolean)
            Dim tree As Global.PureComponents.TreeView.TreeView = TryCast(TreeView, Global.PureComponents.TreeView.TreeView)
            If tree IsNot Nothing Then tree.FinishEdit(cancel)
        End Sub
    End Class

    ' The children of the tree or of a node, 0-based.
    Public Class NodeCollection
        Private ReadOnly items As TreeNodeCollection

        Friend Sub New(items As TreeNodeCollection)
            Me.items = items
        End Sub

        ' Text first, key second.
        Public Function Add(text As String, key As String) As Node
            Dim n As New Node With {.Text = text, .Key = key}
            items.Add(n)
            Return n
        End Function

        Default Public ReadOnly Property Item(index As Integer) As Node
            Get
                Return CType(items(index), Node)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public Sub Clear()
            items.Clear()
        End Sub
    End Class

End Namespace
