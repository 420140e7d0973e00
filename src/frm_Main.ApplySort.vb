' Applies a saved multi-column sort to the grid, resets layer-tree keys, and handles two tree
' events. ApplySort reads a settings row whose columns from the third onward hold signed sort
' positions. It orders those positions by magnitude, rebuilds the sorted columns of band 0, then
' triggers a multi-column sort. RestoreNodesKeys walks a layer subtree and rebuilds each node's
' key from its tag. The layer tree ignores '&' keystrokes, and double-clicking a library node
' opens an effect unless the node is a fixed category node.
Imports Infragistics.Win.UltraWinToolbars
Imports VSDSupport
Imports VSDComponents
Imports System.Data.SqlClient
Imports System.Resources
Imports PureComponents.TreeView
Imports Infragistics.Win.UltraWinGrid

Partial Public Class frm_Main
    Inherits System.Windows.Forms.Form

#Region "selective layer:sorting selections"
    Public Sub ApplySort(ByVal row As DataRow)
        Dim n As Integer
        Dim m As Integer
        Dim previews() As SortPreview
        Dim ActualCount As Integer = 0
        Dim b As Boolean
        Dim temp As SortPreview
        '
        'save
        For n = 2 To row.Table.Columns.Count - 1
            ' Columns 0 and 1 are skipped, and a zero value means the column takes no part in the
            ' sort. The array is filled from index 1, so slot 0 stays unused.
            If row(n) <> 0 Then
                ActualCount += 1
                ReDim Preserve previews(ActualCount)
                previews(ActualCount).ColumnName = row.Table.Columns(n).ColumnName
                previews(ActualCount).Position = CInt(row(n))
            End If
        Next n
        Dim i As Integer
        Dim j As Integer
        '
        'sort selection array upon position (no. of column)
        For i = 1 To ActualCount - 1
            For j = i + 1 To ActualCount
                ' This exchange sort compares absolute values, so the sign never changes the
                ' order: positions 3 and -1 place the -1 column first.
                If Math.Abs(previews(i).Position) > Math.Abs(previews(j).Position) Then
                    temp = previews(i)
                    previews(i) = previews(j)
                    previews(j) = temp
                End If
            Next j
        Next i
        '
        'preview update
        UltraGrid1.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.WithinBand
        UltraGrid1.DisplayLayout.Bands(0).SortedColumns.Clear()
        For m = 1 To ActualCount
            ' A positive position sorts ascending and a negative one descending, so -1 adds its
            ' column as the first key, descending.
            If previews(m).Position > 0 Then
                b = False 'descending ,ascending
            Else
                b = True
            End If
            ' If adding a column fails, for example because band 0 has no column of that name, the
            ' error is swallowed and that column is left out.
            Try
                UltraGrid1.DisplayLayout.Bands(0).SortedColumns.Add(previews(m).ColumnName, b)
                UltraGrid1.DisplayLayout.Bands(0).Override.HeaderClickAction = HeaderClickAction.Select
            Catch
            End Try
        Next m
        UltraGrid1.ActiveRow = UltraGrid1.Rows(0)
        UltraGrid1.ActiveCell = UltraGrid1.Rows(0).Cells(0)
        '
        'performing sort now
        UltraGrid1.PerformAction(UltraGridAction.SortMulti, False, False)
    End Sub
#End Region
#Region "print tree(testing)"
    Public Sub PrintEffect(ByVal l As VSDSupport.Layer, ByVal base As Integer)
    End Sub
    Public Sub PrintTree(ByVal oNode As PureComponents.TreeView.Node, ByVal base As Integer)
    End Sub
    'When loading conformity table, sorting occurs and tree nodes keys should be reset
    Public Sub RestoreNodesKeys(ByVal onode As PureComponents.TreeView.Node)
        Dim i As Integer
        ' Preorder recursion sets this node's key first, then the key of every descendant.
        onode.Key = onode.Tag.layerid 'e.g 4_1#
        For i = 0 To onode.Nodes.Count - 1
            RestoreNodesKeys(onode.Nodes(i))
        Next i
    End Sub

    Private Sub Layers_Tree_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Layers_Tree.KeyPress
        If e.KeyChar = "&"c Then
            e.Handled = True
            Exit Sub
        End If
    End Sub
#End Region

#Region "Library operations"
    Private Sub Library_tree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Library_tree.DoubleClick
        If Not IsNothing(Library_tree.SelectedNode) Then
            ' Category nodes are excluded, so only other nodes reach the open call.
            If Library_tree.SelectedNode.Key <> "ROOT" And Library_tree.SelectedNode.Key <> "EFFECTS" And Library_tree.SelectedNode.Key <> "PATTERNS" Then
                Call EffectsManagement.OpenEffectFromLibraryMngmnt()
            End If
        End If
    End Sub
#End Region

End Class
