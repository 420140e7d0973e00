' Fill-down commands for the main form's grid, writing values into globals.gridDataTable, the
' table behind it. FillDown picks a mode from the selection: several rows copy the first selected
' row onto the others, one row copies it down to the end, and cells copy text within their
' columns. Row copies go through changeRowValue and single cells through changeFieldValue.
Imports Infragistics.Win.UltraWinGrid

Module EMFunctions

    Sub FillDown()
        ''Chek selected cells
        Dim selectedColumns As ArrayList
        Dim selectedRowCount As Integer
        Select Case globals.frmMain.UltraGrid1.Selected.Rows.Count
            Case Is > 1
                selectedRowCount = globals.frmMain.UltraGrid1.Selected.Rows.Count
                Dim v As DataRow
                ' The grid row Index is used directly as the DataTable row position, so grid rows
                ' and table rows must stay in the same order.
                v = globals.gridDataTable.Rows(globals.frmMain.UltraGrid1.Selected.Rows(0).Index)
                ' The loop includes the source row itself; e.g. selecting rows 3, 5 and 7, with 3
                ' first in the selection, writes row 3's values into rows 5 and 7.
                For j = 0 To selectedRowCount - 1
                    changeRowValue(globals.frmMain.UltraGrid1.Selected.Rows(j).Index, v)
                Next
            Case 1 ''''single row selected
                If MsgBox("Do you want to set all the rows from here to the end to the selected row values?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Warning") = MsgBoxResult.Yes Then
                    massiveRowFillDown()
                End If
            Case Else
                selectedColumns = selectedCols(globals.frmMain.UltraGrid1.Selected)
                ' Equal counts mean at most one selected cell per column. Each cell's text then
                ' fills its column in every unfiltered row from the cell's row to the end.
                If globals.frmMain.UltraGrid1.Selected.Cells.Count = selectedColumns.Count Then
                    If MsgBox("Do you want to set all the rows from here to the end to the selected row values?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Warning") = MsgBoxResult.Yes Then

                        Dim val As String

                        For j = 0 To globals.frmMain.UltraGrid1.Selected.Cells.Count - 1
                            val = globals.frmMain.UltraGrid1.Selected.Cells(j).Text

                            For Each gridRow As UltraGridRow In globals.frmMain.UltraGrid1.Rows

                                If gridRow.IsFilteredOut = False And gridRow.Index >= globals.frmMain.UltraGrid1.Selected.Cells(j).Row.Index Then
                                    ' The header caption is passed on as the DataTable column
                                    ' name, so captions must match column names.
                                    changeFieldValue(gridRow.Index, globals.frmMain.UltraGrid1.Selected.Cells(j).Column.Header.Caption, val)
                                End If

                            Next
                        Next
                    End If
                Else
                    ' Some column has several selected cells, so only the selected cells receive
                    ' the first one's text; e.g. A2, A3 and B3 selected gives three cells in two
                    ' columns, and A2's text goes to A3 and B3.
                    Dim val As String = globals.frmMain.UltraGrid1.Selected.Cells(0).Text
                    For j = 0 To globals.frmMain.UltraGrid1.Selected.Cells.Count - 1
                        changeFieldValue(globals.frmMain.UltraGrid1.Selected.Cells(j).Row.Index, globals.frmMain.UltraGrid1.Selected.Cells(j).Column.Header.Caption, val)

                    Next
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Copies the first selected row into itself and every unfiltered row with an equal or higher
    ''' index.
    ''' </summary>
    Function massiveRowFillDown()
        Dim v As DataRow
        v = globals.gridDataTable.Rows(globals.frmMain.UltraGrid1.Selected.Rows(0).Index)
        For Each gridRow As UltraGridRow In globals.frmMain.UltraGrid1.Rows
            If gridRow.IsFilteredOut = False And gridRow.Index >= globals.frmMain.UltraGrid1.Selected.Rows(0).Index Then
                changeRowValue(gridRow.Index, v)
            End If
        Next

    End Function


    Function columnfillDown()

    End Function

    ''' <summary>
    ''' Returns the distinct header captions of the selected cells in first-seen order; cells in
    ''' columns Name, Name, Size give Name, Size.
    ''' </summary>
    Function selectedCols(ByVal selection As Selected) As ArrayList
        Dim cols As New ArrayList

        Dim exists As Boolean
        For j As Integer = 0 To selection.Cells.Count - 1
            exists = False
            If cols.Count > 0 Then
                For k As Integer = 0 To cols.Count - 1
                    If CStr(cols.Item(k)) = selection.Cells(j).Column.Header.Caption Then
                        exists = True
                        Exit For
                    End If
                Next
            End If
            If exists = False Then
                cols.Add(selection.Cells(j).Column.Header.Caption)
            End If
        Next
        Return cols
    End Function

    ''' <summary>
    ''' Copies by column position, so srcValues must share the table's layout; the ID column keeps
    ''' its value.
    ''' </summary>
    Sub changeRowValue(ByVal destRow As Integer, ByVal srcValues As DataRow)
        Dim targetRow As DataRow = globals.gridDataTable.Rows(destRow)
        targetRow.BeginEdit()
        Try
            For j As Integer = 0 To targetRow.Table.Columns.Count - 1
                If targetRow.Table.Columns(j).Caption <> "ID" Then targetRow.Item(j) = srcValues(j)
            Next
        Catch
            ' A failure stops the copy at that column; earlier columns keep their new values and
            ' EndEdit still runs.
            Beep()
        End Try
        targetRow.EndEdit()
    End Sub

    ''' <summary>
    ''' An unknown column or a value of the wrong type shows the error text instead; EndEdit still
    ''' runs.
    ''' </summary>
    Public Sub changeFieldValue(ByVal row As Integer, ByVal col As String, ByVal newvalue As Object)
        Dim targetRow As DataRow = globals.gridDataTable.Rows(row)

        targetRow.BeginEdit()
        Try
            targetRow.Item(col) = newvalue

        Catch : MsgBox(Err.Description)
        End Try
        targetRow.EndEdit()
    End Sub

End Module
