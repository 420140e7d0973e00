' Stand-in for the object model of the commercial UltraWinGrid data grid (layout, bands, columns,
' rows, cells, selection, event arguments and enums), which can't be had here. Only what FXGEN
' calls; the grid control itself is in Grid.vb. Appearance and scrolling settings are plain
' properties.
Imports System.ComponentModel
Imports System.Data

Namespace Infragistics.Win.UltraWinGrid

    Public Enum AllowAddNew
        [Default]
        FixedAddRowOnTop
    End Enum

    Public Enum AllowColMoving
        [Default]
        NotAllowed
        WithinBand
        WithinGroup
    End Enum

    Public Enum CellClickAction
        [Default]
        RowSelect
    End Enum

    Public Enum FixedHeaderIndicator
        [Default]
        Button
    End Enum

    Public Enum HeaderClickAction
        [Default]
        [Select]
    End Enum

    Public Enum Nullable
        [Default]
        EmptyString
    End Enum

    Public Enum ScrollStyle
        [Default]
        Immediate
    End Enum

    Public Enum Scrollbars
        [Default]
        Both
    End Enum

    Public Enum UpdateMode
        [Default]
        OnCellChange
    End Enum

    Public Enum UseScrollWindow
        [Default]
        None
    End Enum

    Public Enum UltraGridAction
        AboveCell
        BelowCell
        NextCellByTab
        PrevCellByTab
        EnterEditMode
        ExitEditMode
        CommitRow
        SortMulti
    End Enum

    ''' <summary>
    ''' Empty here, while the Infragistics arguments also give the Layout being initialized.
    ''' </summary>
    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
    End Class

    Public Class RowEventArgs
        Inherits EventArgs
        Public Sub New(row As UltraGridRow)
            Me.Row = row
        End Sub
        Public ReadOnly Property Row As UltraGridRow
    End Class

    Public Class CellEventArgs
        Inherits EventArgs
        Public Sub New(cell As UltraGridCell)
            Me.Cell = cell
        End Sub
        Public ReadOnly Property Cell As UltraGridCell
    End Class

    Public Class BeforeCellUpdateEventArgs
        Inherits CancelEventArgs
        Public Sub New(cell As UltraGridCell, newValue As Object)
            Me.Cell = cell
            Me.NewValue = newValue
        End Sub
        Public ReadOnly Property Cell As UltraGridCell
        Public ReadOnly Property NewValue As Object
    End Class

    Public Class BeforeRowInsertEventArgs
        Inherits CancelEventArgs
    End Class

    Public Class UltraGridLayout
        Private ReadOnly grid As UltraGrid

        Friend Sub New(grid As UltraGrid)
            Me.grid = grid
            Override = New UltraGridOverride(grid)
            Bands.Add(New UltraGridBand() With {.Layout = Me})
        End Sub

        Public ReadOnly Property Override As UltraGridOverride
        ' Flat grids only: Bands(0) holds the bound table's columns.
        Public ReadOnly Property Bands As New List(Of UltraGridBand)
        Public ReadOnly Property BandsSerializer As New List(Of UltraGridBand)
        Public Property Scrollbars As Scrollbars
        Public Property UseFixedHeaders As Boolean
        Public Property ScrollStyle As ScrollStyle
        Public Property UseScrollWindow As UseScrollWindow
        Public Property PriorityScrolling As Boolean
        Public Property MaxBandDepth As Integer

        Public ReadOnly Property ActiveRow As UltraGridRow
            Get
                Return grid.ActiveRow
            End Get
        End Property
    End Class

    ' The grid-wide override (DisplayLayout.Override) drives the grid; a band's own is inert.
    Public Class UltraGridOverride
        Private ReadOnly grid As UltraGrid
        Private addNew As AllowAddNew
        Private filtering, update As DefaultableBoolean
        Private click As CellClickAction

        Friend Sub New(grid As UltraGrid)
            Me.grid = grid
        End Sub

        Public Property AllowAddNew As AllowAddNew
            Get
                Return addNew
            End Get
            Set(value As AllowAddNew)
                addNew = value
                grid?.Rebuild()
            End Set
        End Property

        Public Property AllowRowFiltering As DefaultableBoolean
            Get
                Return filtering
            End Get
            Set(value As DefaultableBoolean)
                filtering = value
                grid?.Rebuild()
            End Set
        End Property

        Public Property AllowUpdate As DefaultableBoolean
            Get
                Return update
            End Get
            Set(value As DefaultableBoolean)
                update = value
                grid?.Rebuild()
            End Set
        End Property

        Public Property CellClickAction As CellClickAction
            Get
                Return click
            End Get
            Set(value As CellClickAction)
                click = value
                If grid IsNot Nothing Then
                    grid.View.SelectionMode = If(value = CellClickAction.RowSelect,
                        DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
                End If
            End Set
        End Property

        Public Property AllowDelete As DefaultableBoolean
        Public Property CellPadding As Integer
        Public Property CellSpacing As Integer
        Public ReadOnly Property CellAppearance As New Appearance
        Public ReadOnly Property RowAppearance As New Appearance
        Public Property AllowColMoving As AllowColMoving
        Public Property HeaderClickAction As HeaderClickAction
    End Class

    Public Class UltraGridBand
        ''' <summary>
        ''' Both arguments are dropped here and the band has no Key, whereas Infragistics keeps the
        ''' key and the parent band's index for the band it builds.
        ''' </summary>
        Public Sub New(Optional key As String = "", Optional parentIndex As Integer = -1)
        End Sub

        Public Property AddButtonCaption As String
        Public ReadOnly Property Columns As New ColumnsCollection
        Public ReadOnly Property SortedColumns As New SortedColumnsCollection(Me)
        Public ReadOnly Property Override As New UltraGridOverride(Nothing)
        Public Property Layout As UltraGridLayout
    End Class

    Public Class ColumnsCollection
        Implements IEnumerable(Of UltraGridColumn)
        Friend ReadOnly List As New List(Of UltraGridColumn)

        ' Keys compare case-insensitively; an unknown key throws.
        Default Public ReadOnly Property Item(key As String) As UltraGridColumn
            Get
                Dim c = List.Find(Function(x) String.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase))
                If c Is Nothing Then Throw New ArgumentException("No column " & key)
                Return c
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As UltraGridColumn
            Get
                Return List(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of UltraGridColumn) Implements IEnumerable(Of UltraGridColumn).GetEnumerator
            Return List.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ' Sort keys are applied by PerformAction(SortMulti) and on every later refill of the rows.
    Public Class SortedColumnsCollection
        Private ReadOnly band As UltraGridBand
        Friend ReadOnly List As New List(Of KeyValuePair(Of UltraGridColumn, Boolean))

        Friend Sub New(band As UltraGridBand)
            Me.band = band
        End Sub

        Public Sub Clear()
            List.Clear()
        End Sub

        Public Function Add(columnKey As String, descending As Boolean) As UltraGridColumn
            Dim c = band.Columns(columnKey)
            List.RemoveAll(Function(p) p.Key Is c)
            List.Add(New KeyValuePair(Of UltraGridColumn, Boolean)(c, descending))
            Return c
        End Function

        Friend Function SortText() As String
            Return String.Join(", ", List.ConvertAll(Function(p) "[" & p.Key.Key & "]" & If(p.Value, " DESC", " ASC")))
        End Function
    End Class

    Public Class UltraGridColumn
        Friend ReadOnly View As DataGridViewColumn

        Friend Sub New(view As DataGridViewColumn)
            Me.View = view
            Header = New ColumnHeader(view)
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return View.Name
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return View.Index
            End Get
        End Property

        Public ReadOnly Property Header As ColumnHeader
        ' Filled into new rows typed into the add-row.
        Public Property DefaultCellValue As Object
        ' EmptyString stores a cleared cell as "" instead of DBNull.
        Public Property Nullable As Nullable

        Public Property Hidden As Boolean
            Get
                Return Not View.Visible
            End Get
            Set(value As Boolean)
                View.Visible = Not value
            End Set
        End Property
    End Class

    Public Class ColumnHeader
        Private ReadOnly view As DataGridViewColumn

        Friend Sub New(view As DataGridViewColumn)
            Me.view = view
        End Sub

        ' Defaults to the column key (the DataColumn name).
        Public Property Caption As String
            Get
                Return view.HeaderText
            End Get
            Set(value As String)
                view.HeaderText = value
            End Set
        End Property

        Public Property VisiblePosition As Integer
            Get
                Return view.DisplayIndex
            End Get
            Set(value As Integer)
                Dim wanted = Math.Max(0, Math.Min(value, view.DataGridView.Columns.Count - 1))
                view.DisplayIndex = wanted
                ' Mono breaks a tie in DisplayIndex by column index, which can leave the column one
                ' place late: the order is then made by moving each column in turn past the end.
                If view.DisplayIndex <> wanted Then
                    Dim cols = view.DataGridView.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(c) c.DisplayIndex).ToList()
                    cols.Remove(view)
                    cols.Insert(wanted, view)
                    For Each c In cols
                        c.DisplayIndex = cols.Count
                    Next
                End If
            End Set
        End Property

        Public Property FixedHeaderIndicator As FixedHeaderIndicator
    End Class

    ' The data rows of the bound table in table order, filtered-out rows included.
    Public Class RowsCollection
        Implements IEnumerable(Of UltraGridRow)
        Private ReadOnly list As New List(Of UltraGridRow)

        Friend Sub New(grid As UltraGrid)
            For Each r In grid.DataRows(False)
                list.Add(New UltraGridRow(grid, r))
            Next
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As UltraGridRow
            Get
                Return list(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of UltraGridRow) Implements IEnumerable(Of UltraGridRow).GetEnumerator
            Return list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class UltraGridRow
        Friend ReadOnly Grid As UltraGrid
        ' Nothing for the add-row.
        Friend ReadOnly Data As DataRow

        Friend Sub New(grid As UltraGrid, data As DataRow)
            Me.Grid = grid
            Me.Data = data
        End Sub

        ' Position of the row in the bound table's Rows; -1 for the add-row.
        Public ReadOnly Property Index As Integer
            Get
                Return If(Data Is Nothing, -1, Data.Table.Rows.IndexOf(Data))
            End Get
        End Property

        Public ReadOnly Property Cells As New CellsCollection(Me)

        Public ReadOnly Property IsAddRow As Boolean
            Get
                Return Data Is Nothing
            End Get
        End Property

        Public ReadOnly Property IsFilteredOut As Boolean
            Get
                Return Data IsNot Nothing AndAlso Grid.IsFilteredOut(Data)
            End Get
        End Property

        ' Commits the row; a row with a finished cell edit then raises AfterRowUpdate.
        Public Function Update() As Boolean
            ' Returns True whatever the commit did, whereas the Infragistics method returns False
            ' when the row's update does not go through.
            Grid.CommitRow(Data)
            Return True
        End Function
    End Class

    Public Class CellsCollection
        Private ReadOnly row As UltraGridRow

        Friend Sub New(row As UltraGridRow)
            Me.row = row
        End Sub

        Default Public ReadOnly Property Item(key As String) As UltraGridCell
            Get
                ' A new cell object is made on each lookup, so two reads of one cell never give
                ' the same object, whereas Infragistics hands back the cell object it keeps for
                ' that row and column.
                Return New UltraGridCell(row, row.Grid.DisplayLayout.Bands(0).Columns(key))
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As UltraGridCell
            Get
                Return New UltraGridCell(row, row.Grid.DisplayLayout.Bands(0).Columns(index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return row.Grid.DisplayLayout.Bands(0).Columns.Count
            End Get
        End Property
    End Class

    Public Class UltraGridCell
        Friend Sub New(row As UltraGridRow, column As UltraGridColumn)
            Me.Row = row
            Me.Column = column
        End Sub

        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property Column As UltraGridColumn

        ' Reads and writes the bound DataRow directly (no update events); the add-row keeps its
        ' values in the grid.
        Public Property Value As Object
            Get
                If Row.Data IsNot Nothing Then Return Row.Data(Column.Key)
                Dim g = Row.Grid.FindViewRow(UltraGrid.AddTag)
                Return If(g Is Nothing, Nothing, g.Cells(Column.Index).Value)
            End Get
            Set(value As Object)
                If Row.Data IsNot Nothing Then
                    Row.Data(Column.Key) = If(value, DBNull.Value)
                Else
                    ' The add-row gets the value as text, and Nothing becomes an empty string,
                    ' whereas Infragistics keeps the value itself.
                    Row.Grid.FindViewRow(UltraGrid.AddTag).Cells(Column.Index).Value = Convert.ToString(value)
                End If
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return Convert.ToString(Value)
            End Get
        End Property
    End Class

    Public Class Selected
        Public ReadOnly Property Rows As New SelectedRowsCollection
        Public ReadOnly Property Cells As New SelectedCellsCollection
    End Class

    Public Class SelectedRowsCollection
        Inherits List(Of UltraGridRow)
    End Class

    Public Class SelectedCellsCollection
        Inherits List(Of UltraGridCell)
    End Class

End Namespace
