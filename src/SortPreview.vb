' Value-type record of a column index, its name and a position; assignment copies every field.
Imports System.IO.File
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinToolbars
Imports Microsoft.VisualBasic

Public Structure SortPreview
    Public Column As Integer
    Public ColumnName As String
    Public Position As Integer
End Structure
