' Stand-in for the commercial UltraGrid data grid control, which can't be had here: a Control
' wrapping a DataGridView. The stand-in fills the DataGridView's rows itself from the bound
' DataTable (a DataSet shows Tables(0)): a filter row when AllowRowFiltering is on, an add-row
' when AllowAddNew is set, then the data rows in sort order without the filtered-out ones. Each
' view row's Tag is its DataRow (or a marker for the two special rows). Edits, inserts and
' deletes go to the DataTable and raise the grid events FXGEN handles.
Imports System.ComponentModel
Imports System.Data

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize

        Friend Shared ReadOnly AddTag As New Object, FilterTag As New Object
        Friend ReadOnly View As GridView
        Private source As Object
        Private table As DataTable
        ' Above zero while the stand-in itself changes the view, which then raises no grid events.
        Private busy As Integer
        ' The row whose finished cell edit still owes an AfterRowUpdate (raised when leaving the row).
        Private pendingRow As DataRow
        Private lastRowTag As Object
        ' The row new from the add-row while its insert is raised and its typed value stored.
        Private inserting As DataRow
        Private ReadOnly filters As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Event InitializeLayout As EventHandler(Of InitializeLayoutEventArgs)
        Public Event BeforeRowInsert As EventHandler(Of BeforeRowInsertEventArgs)
        Public Event AfterRowInsert As EventHandler(Of RowEventArgs)
        Public Event AfterRowUpdate As EventHandler(Of RowEventArgs)
        Public Event BeforeCellUpdate As EventHandler(Of BeforeCellUpdateEventArgs)
        Public Event AfterCellUpdate As EventHandler(Of CellEventArgs)
        Public Event AfterRowsDeleted As EventHandler
        Public Event AfterRowActivate As EventHandler
        Public Event BeforeRowDeactivate As CancelEventHandler
        Public Event BeforeCellDeactivate As CancelEventHandler

        Public Sub New()
            View = New GridView(Me) With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False, .RowHeadersWidth = 24}
            ' Mono's DataGridView fails to move to a row while no whole row is shown (it scrolls from
            ' row -1), so the view keeps room for its headers, a row and a scroll bar; a shorter
            ' pane clips it.
            View.MinimumSize = New Size(0, View.ColumnHeadersHeight + View.RowTemplate.Height + SystemInformation.HorizontalScrollBarHeight)
            DisplayLayout = New UltraGridLayout(Me)
            Controls.Add(View)
            AddHandler View.CellValueChanged, AddressOf ViewCellValueChanged
            AddHandler View.CurrentCellChanged, AddressOf ViewCurrentCellChanged
            AddHandler View.EditingControlShowing, AddressOf ViewEditingControlShowing
            AddHandler View.KeyDown, AddressOf ForwardKeyDown
            AddHandler View.KeyUp, AddressOf ForwardKeyUp
            AddHandler View.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler View.DoubleClick, AddressOf ForwardDoubleClick
        End Sub

        Public ReadOnly Property DisplayLayout As UltraGridLayout
        Public Property SupportThemes As Boolean
        ' Every finished cell edit commits its row (OnCellChange) whatever is set here.
        Public Property UpdateMode As UpdateMode

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' A DataTable, or a DataSet whose Tables(0) is shown. Each assignment rebuilds the columns,
        ' raises InitializeLayout and fills the rows.
        Public Property DataSource As Object
            Get
                Return source
            End Get
            Set(value As Object)
                If table IsNot Nothing Then
                    RemoveHandler table.RowChanged, AddressOf TableRowChanged
                    RemoveHandler table.RowDeleted, AddressOf TableRowDeleted
                    RemoveHandler table.TableCleared, AddressOf TableCleared
                End If
                source = value
                table = If(TypeOf value Is DataSet, DirectCast(value, DataSet).Tables(0), TryCast(value, DataTable))
                filters.Clear()
                pendingRow = Nothing
                lastRowTag = Nothing
                Dim band = DisplayLayout.Bands(0)
                band.SortedColumns.Clear()
                band.Columns.List.Clear()
                busy += 1
                View.CurrentCell = Nothing
                View.Rows.Clear()
                View.Columns.Clear()
                If table IsNot Nothing Then
                    For Each dc As DataColumn In table.Columns
                        Dim c = View.Columns(View.Columns.Add(dc.ColumnName, dc.ColumnName))
                        c.SortMode = DataGridViewColumnSortMode.NotSortable
                        band.Columns.List.Add(New UltraGridColumn(c))
                    Next
                    AddHandler table.RowChanged, AddressOf TableRowChanged
                    AddHandler table.RowDeleted, AddressOf TableRowDeleted
                    AddHandler table.TableCleared, AddressOf TableCleared
                End If
                busy -= 1
                If table IsNot Nothing Then RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs())
                Rebuild()
            End Set
        End Property

        Public ReadOnly Property Rows As RowsCollection
            Get
                Return New RowsCollection(Me)
            End Get
        End Property

        ' The row of the current cell: a data row or the add-row (Nothing on the filter row).
        Public Property ActiveRow As UltraGridRow
            Get
                Return RowOf(View.CurrentRow)
            End Get
            Set(value As UltraGridRow)
                Dim g = If(value Is Nothing, Nothing, FindViewRow(If(value.Data, AddTag)))
                If g Is Nothing Then
                    View.CurrentCell = Nothing
                Else
                    Dim col = If(View.CurrentCell Is Nothing, FirstVisibleColumn(), View.CurrentCell.ColumnIndex)
                    View.CurrentCell = g.Cells(col)
                End If
            End Set
        End Property

        Public Property ActiveCell As UltraGridCell
            Get
                Dim r = ActiveRow
                Return If(r Is Nothing, Nothing, r.Cells(View.CurrentCell.ColumnIndex))
            End Get
            Set(value As UltraGridCell)
                Dim g = If(value Is Nothing, Nothing, FindViewRow(If(value.Row.Data, AddTag)))
                View.CurrentCell = If(g Is Nothing, Nothing, g.Cells(value.Column.Index))
            End Set
        End Property

        ' Selected data rows, top to bottom; Cells are selected cells outside selected rows.
        Public ReadOnly Property Selected As Selected
            Get
                Dim s As New Selected()
                For Each g As DataGridViewRow In View.Rows
                    If TypeOf g.Tag Is DataRow Then
                        If g.Selected Then
                            s.Rows.Add(New UltraGridRow(Me, DirectCast(g.Tag, DataRow)))
                        Else
                            For Each c As DataGridViewCell In g.Cells
                                If c.Selected Then s.Cells.Add(New UltraGridRow(Me, DirectCast(g.Tag, DataRow)).Cells(c.ColumnIndex))
                            Next
                        End If
                    End If
                Next
                Return s
            End Get
        End Property

        Public Function PerformAction(action As UltraGridAction, Optional shift As Boolean = False, Optional ctrl As Boolean = False) As Boolean
            Dim cur = View.CurrentCell
            Select Case action
                Case UltraGridAction.EnterEditMode
                    Return cur IsNot Nothing AndAlso View.BeginEdit(False)
                Case UltraGridAction.ExitEditMode
                    Return View.EndEdit()
                Case UltraGridAction.CommitRow
                    View.EndEdit()
                    CommitRow(Nothing)
                    Return True
                Case UltraGridAction.SortMulti
                    Rebuild()
                    Return True
            End Select
            If cur Is Nothing Then Return False
            Dim row = cur.RowIndex
            Dim cols As New List(Of DataGridViewColumn)
            For Each c As DataGridViewColumn In View.Columns
                If c.Visible Then cols.Add(c)
            Next
            cols.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Dim pos = cols.IndexOf(View.Columns(cur.ColumnIndex))
            Select Case action
                Case UltraGridAction.AboveCell : row -= 1
                Case UltraGridAction.BelowCell : row += 1
                Case UltraGridAction.NextCellByTab : pos += 1
                Case UltraGridAction.PrevCellByTab : pos -= 1
            End Select
            If pos >= cols.Count Then row += 1 : pos = 0
            If pos < 0 Then row -= 1 : pos = cols.Count - 1
            If row < 0 OrElse row >= View.Rows.Count Then Return False
            View.CurrentCell = View.Rows(row).Cells(cols(pos).Index)
            Return True
        End Function

        ' Ends the edit in progress and commits the rows' pending changes.
        Public Sub UpdateData()
            View.EndEdit()
            CommitRow(Nothing)
        End Sub

        ' Commits a row (Nothing: the row with the last finished edit); that row raises AfterRowUpdate.
        ' A row new from the add-row joins the table here.
        Friend Sub CommitRow(r As DataRow)
            If r IsNot Nothing AndAlso r.RowState <> DataRowState.Detached Then r.EndEdit()
            If pendingRow Is Nothing OrElse (r IsNot Nothing AndAlso r IsNot pendingRow) Then Return
            Dim done = pendingRow
            pendingRow = Nothing
            If done.RowState = DataRowState.Detached Then
                busy += 1
                table.Rows.Add(done)
                busy -= 1
                If done IsNot inserting Then RebuildLater()
            End If
            RaiseEvent AfterRowUpdate(Me, New RowEventArgs(New UltraGridRow(Me, done)))
        End Sub

        ' The live rows of the bound table, in table order or in the SortedColumns order.
        Friend Function DataRows(sorted As Boolean) As List(Of DataRow)
            Dim list As New List(Of DataRow)
            If table Is Nothing Then Return list
            Dim sort = DisplayLayout.Bands(0).SortedColumns.SortText()
            If sorted AndAlso sort <> "" Then
                For Each v As DataRowView In New DataView(table, "", sort, DataViewRowState.CurrentRows)
                    list.Add(v.Row)
                Next
            Else
                For Each r As DataRow In table.Rows
                    If r.RowState <> DataRowState.Deleted Then list.Add(r)
                Next
            End If
            Return list
        End Function

        ' The filter row keeps rows whose text contains each filter text, ignoring case.
        Friend Function IsFilteredOut(r As DataRow) As Boolean
            For Each f In filters
                If f.Value <> "" AndAlso Convert.ToString(r(f.Key)).IndexOf(f.Value, StringComparison.OrdinalIgnoreCase) < 0 Then Return True
            Next
            Return False
        End Function

        Private Function FirstVisibleColumn() As Integer
            Dim first = 0
            For Each c As DataGridViewColumn In View.Columns
                If c.Visible AndAlso (Not View.Columns(first).Visible OrElse c.DisplayIndex < View.Columns(first).DisplayIndex) Then first = c.Index
            Next
            Return first
        End Function

        Friend Function FindViewRow(tag As Object) As DataGridViewRow
            For Each g As DataGridViewRow In View.Rows
                If g.Tag Is tag Then Return g
            Next
            Return Nothing
        End Function

        Private Function RowOf(g As DataGridViewRow) As UltraGridRow
            If g Is Nothing OrElse g.Tag Is FilterTag Then Return Nothing
            Return New UltraGridRow(Me, TryCast(g.Tag, DataRow))
        End Function

        ' Refills the view's rows, keeping the current row and column.
        Friend Sub Rebuild()
            View.EndEdit()
            Dim keepTag = If(View.CurrentRow Is Nothing, Nothing, View.CurrentRow.Tag)
            Dim keepCol = If(View.CurrentCell Is Nothing, -1, View.CurrentCell.ColumnIndex)
            busy += 1
            Try
                View.CurrentCell = Nothing
                View.Rows.Clear()
                If table Is Nothing OrElse View.Columns.Count = 0 Then Return
                Dim o = DisplayLayout.Override
                Dim list As New List(Of DataGridViewRow)
                If o.AllowRowFiltering = DefaultableBoolean.True Then list.Add(MakeRow(FilterTag, Color.LightYellow))
                If o.AllowAddNew = AllowAddNew.FixedAddRowOnTop Then list.Add(MakeRow(AddTag, Color.Gainsboro))
                For Each r In DataRows(True)
                    If Not IsFilteredOut(r) Then list.Add(MakeRow(r, Color.Empty))
                Next
                View.Rows.AddRange(list.ToArray())
                ' Without a current row before, the first data row becomes current, not the add-row.
                Dim g = If(keepTag Is Nothing, Nothing, FindViewRow(keepTag))
                If g Is Nothing Then g = list.Find(Function(x) TypeOf x.Tag Is DataRow)
                If keepCol < 0 OrElse Not View.Columns(keepCol).Visible Then keepCol = FirstVisibleColumn()
                If g IsNot Nothing Then View.CurrentCell = g.Cells(keepCol)
                lastRowTag = If(View.CurrentRow Is Nothing, Nothing, View.CurrentRow.Tag)
            Finally
                busy -= 1
            End Try
        End Sub

        Private Function MakeRow(tag As Object, back As Color) As DataGridViewRow
            Dim g As New DataGridViewRow With {.Tag = tag}
            g.CreateCells(View)
            If Not back.IsEmpty Then g.DefaultCellStyle.BackColor = back
            Dim r = TryCast(tag, DataRow)
            g.ReadOnly = r IsNot Nothing AndAlso DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False
            For i = 0 To View.Columns.Count - 1
                If r IsNot Nothing Then
                    g.Cells(i).Value = Convert.ToString(r(i))
                ElseIf tag Is FilterTag AndAlso filters.ContainsKey(View.Columns(i).Name) Then
                    g.Cells(i).Value = filters(View.Columns(i).Name)
                End If
            Next
            Return g
        End Function

        ' Shows a DataRow's current values in its view row.
        Private Sub RefreshRow(r As DataRow)
            Dim g = FindViewRow(r)
            If g Is Nothing OrElse r.RowState = DataRowState.Deleted OrElse r.RowState = DataRowState.Detached Then Return
            busy += 1
            For i = 0 To View.Columns.Count - 1
                g.Cells(i).Value = Convert.ToString(r(i))
            Next
            busy -= 1
        End Sub

        ' Rows are refilled outside of the view's own event handling, where it is safe.
        Private Sub RebuildLater()
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Rebuild)) Else Rebuild()
        End Sub

        Private Sub TableRowChanged(sender As Object, e As DataRowChangeEventArgs)
            If busy > 0 Then Return
            If e.Action = DataRowAction.Add Then Rebuild() Else RefreshRow(e.Row)
        End Sub

        Private Sub TableRowDeleted(sender As Object, e As DataRowChangeEventArgs)
            If busy > 0 Then Return
            Dim g = FindViewRow(e.Row)
            If g Is Nothing Then Return
            busy += 1
            View.Rows.Remove(g)
            busy -= 1
        End Sub

        Private Sub TableCleared(sender As Object, e As DataTableClearEventArgs)
            If busy = 0 Then Rebuild()
        End Sub

        ' A finished edit in the view: a filter text, a new row typed into the add-row, or a cell edit.
        Private Sub ViewCellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If busy > 0 OrElse e.RowIndex < 0 Then Return
            Dim g = View.Rows(e.RowIndex)
            Dim text = Convert.ToString(g.Cells(e.ColumnIndex).Value)
            If g.Tag Is FilterTag Then
                filters(View.Columns(e.ColumnIndex).Name) = text
                RebuildLater()
            ElseIf g.Tag Is AddTag Then
                If text <> "" Then InsertRow(g, e.ColumnIndex, text)
            Else
                UpdateCell(DirectCast(g.Tag, DataRow), e.ColumnIndex, text)
            End If
        End Sub

        ' BeforeCellUpdate (cancelable), the value is written, AfterCellUpdate, the row is committed;
        ' AfterRowUpdate follows when the row is left, committed or updated.
        Private Sub UpdateCell(r As DataRow, col As Integer, text As String)
            If text = Convert.ToString(r(col)) Then Return
            Dim column = DisplayLayout.Bands(0).Columns(col)
            Dim cell = New UltraGridRow(Me, r).Cells(col)
            Dim value As Object = text
            Try
                If text = "" Then
                    value = If(column.Nullable = Nullable.EmptyString, CObj(""), DBNull.Value)
                ElseIf table.Columns(col).DataType IsNot GetType(String) Then
                    value = Convert.ChangeType(text, table.Columns(col).DataType)
                End If
            Catch ex As Exception
                RefreshRow(r)
                Return
            End Try
            Dim e As New BeforeCellUpdateEventArgs(cell, value)
            RaiseEvent BeforeCellUpdate(Me, e)
            If e.Cancel Then
                RefreshRow(r)
                Return
            End If
            r.BeginEdit()
            r(col) = value
            RaiseEvent AfterCellUpdate(Me, New CellEventArgs(cell))
            r.EndEdit()
            pendingRow = r
        End Sub

        ' Typing into the add-row makes a row filled with the columns' DefaultCellValue, raises
        ' AfterRowInsert, then stores the typed value as a cell edit of the new row. As a bound
        ' list's new row, it joins the table only when committed (CommitRow).
        Private Sub InsertRow(g As DataGridViewRow, col As Integer, text As String)
            Dim b As New BeforeRowInsertEventArgs()
            RaiseEvent BeforeRowInsert(Me, b)
            If b.Cancel Then
                RebuildLater()
                Return
            End If
            Dim r = table.NewRow()
            For Each c In DisplayLayout.Bands(0).Columns
                If c.DefaultCellValue IsNot Nothing Then r(c.Index) = c.DefaultCellValue
            Next
            g.Tag = r
            lastRowTag = r
            ' The new row joins the table when it is committed (Row.Update or leaving it).
            pendingRow = r
            inserting = r
            RaiseEvent AfterRowInsert(Me, New RowEventArgs(New UltraGridRow(Me, r)))
            UpdateCell(r, col, text)
            inserting = Nothing
            ' Committed meanwhile (Row.Update): the rows are refilled once the typed value is stored.
            If r.RowState <> DataRowState.Detached Then RebuildLater()
        End Sub

        ' Delete on selected data rows (AllowDelete): they leave the table, then AfterRowsDeleted.
        Friend Sub DeleteSelectedRows()
            If DisplayLayout.Override.AllowDelete = DefaultableBoolean.False Then Return
            Dim gone As New List(Of DataGridViewRow)
            For Each g As DataGridViewRow In View.Rows
                If g.Selected AndAlso TypeOf g.Tag Is DataRow Then gone.Add(g)
            Next
            If gone.Count = 0 Then Return
            busy += 1
            For Each g In gone
                If g.Tag Is pendingRow Then pendingRow = Nothing
                DirectCast(g.Tag, DataRow).Delete()
                View.Rows.Remove(g)
            Next
            lastRowTag = If(View.CurrentRow Is Nothing, Nothing, View.CurrentRow.Tag)
            busy -= 1
            RaiseEvent AfterRowsDeleted(Me, EventArgs.Empty)
        End Sub

        ' Called before the current cell moves: a finished edit is committed first, then
        ' BeforeCellDeactivate and, when the row changes, BeforeRowDeactivate and AfterRowUpdate.
        Friend Sub BeforeCurrentCellMove(col As Integer, row As Integer)
            Dim cur = View.CurrentCell
            If busy > 0 OrElse cur Is Nothing OrElse (cur.ColumnIndex = col AndAlso cur.RowIndex = row) Then Return
            Dim target = If(row >= 0 AndAlso row < View.Rows.Count, View.Rows(row).Tag, Nothing)
            If View.IsCurrentCellInEditMode Then View.EndEdit()
            If ActiveCell IsNot Nothing Then RaiseEvent BeforeCellDeactivate(Me, New CancelEventArgs())
            If View.CurrentCell Is Nothing OrElse View.CurrentRow.Tag Is target Then Return
            If ActiveRow IsNot Nothing Then RaiseEvent BeforeRowDeactivate(Me, New CancelEventArgs())
            CommitRow(Nothing)
        End Sub

        Private Sub ViewCurrentCellChanged(sender As Object, e As EventArgs)
            If busy > 0 Then Return
            Dim tag = If(View.CurrentRow Is Nothing, Nothing, View.CurrentRow.Tag)
            If tag Is lastRowTag Then Return
            lastRowTag = tag
            If ActiveRow IsNot Nothing Then RaiseEvent AfterRowActivate(Me, EventArgs.Empty)
        End Sub

        ' Key and mouse events reach the grid's handlers also from the cell editor.
        Private Sub ViewEditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
            RemoveHandler e.Control.KeyDown, AddressOf ForwardKeyDown
            RemoveHandler e.Control.KeyUp, AddressOf ForwardKeyUp
            RemoveHandler e.Control.DoubleClick, AddressOf ForwardDoubleClick
            AddHandler e.Control.KeyDown, AddressOf ForwardKeyDown
            AddHandler e.Control.KeyUp, AddressOf ForwardKeyUp
            AddHandler e.Control.DoubleClick, AddressOf ForwardDoubleClick
        End Sub

        Private Sub ForwardKeyDown(sender As Object, e As KeyEventArgs)
            If View.KeyRaised Then View.KeyRaised = False Else OnKeyDown(e)
        End Sub

        Friend Sub RaiseKeyDown(e As KeyEventArgs)
            OnKeyDown(e)
        End Sub

        Private Sub ForwardKeyUp(sender As Object, e As KeyEventArgs)
            OnKeyUp(e)
        End Sub

        Private Sub ForwardDoubleClick(sender As Object, e As EventArgs)
            OnDoubleClick(e)
        End Sub

    End Class

    ' The wrapped DataGridView. Keys go to the grid's KeyDown before the view or its cell editor
    ' acts on them (Enter and the arrows included); Delete removes the selected rows.
    Friend Class GridView
        Inherits DataGridView
        Private ReadOnly grid As UltraGrid
        Friend KeyRaised As Boolean

        Friend Sub New(grid As UltraGrid)
            Me.grid = grid
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            Dim e As New KeyEventArgs(keyData)
            grid.RaiseKeyDown(e)
            KeyRaised = True
            Return e.Handled OrElse MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Protected Overrides Function SetCurrentCellAddressCore(columnIndex As Integer, rowIndex As Integer, setAnchorCellAddress As Boolean, validateCurrentCell As Boolean, throughMouseClick As Boolean) As Boolean
            Dim target = If(rowIndex >= 0 AndAlso rowIndex < Rows.Count, Rows(rowIndex), Nothing)
            grid.BeforeCurrentCellMove(columnIndex, rowIndex)
            ' Committing the row left may refill the rows (at once, with no window handle to post
            ' to): the move still goes to the row it was made to.
            If target IsNot Nothing AndAlso (rowIndex >= Rows.Count OrElse Rows(rowIndex) IsNot target) Then
                Dim g = grid.FindViewRow(target.Tag)
                If g IsNot Nothing Then rowIndex = g.Index
            End If
            Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Delete AndAlso Not IsCurrentCellInEditMode Then grid.DeleteSelectedRows()
        End Sub
    End Class

End Namespace
