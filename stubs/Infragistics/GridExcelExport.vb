' Stand-in for the commercial grid-to-Excel exporter, which can't be had here: it writes the
' grid's visible columns (header captions, in display order) and its shown data rows, in display
' order, as a SpreadsheetML 2003 workbook, which spreadsheet programs open; no Excel is needed.
Imports System.Data
Imports System.Globalization
Imports System.Xml

Namespace Infragistics.Win.UltraWinGrid.ExcelExport

    Public Class UltraGridExcelExporter
        Inherits System.ComponentModel.Component

        ''' <summary>
        ''' Infragistics' Export returns the Workbook it built and writes the file in an Excel
        ''' workbook format, while this one returns nothing and writes SpreadsheetML XML whatever
        ''' the file name's extension.
        ''' </summary>
        Public Sub Export(grid As UltraGrid, fileName As String)
            Const ns = "urn:schemas-microsoft-com:office:spreadsheet"
            Dim cols As New List(Of DataGridViewColumn)
            For Each c As DataGridViewColumn In grid.View.Columns
                If c.Visible Then cols.Add(c)
            Next
            cols.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Using w = XmlWriter.Create(fileName, New XmlWriterSettings With {.Indent = True})
                w.WriteStartDocument()
                w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                w.WriteStartElement("", "Workbook", ns)
                w.WriteAttributeString("xmlns", "ss", Nothing, ns)
                w.WriteStartElement("", "Worksheet", ns)
                w.WriteAttributeString("ss", "Name", ns, "Sheet1")
                w.WriteStartElement("", "Table", ns)
                w.WriteStartElement("", "Row", ns)
                For Each c In cols
                    WriteCell(w, c.HeaderText)
                Next
                w.WriteEndElement()
                For Each g As DataGridViewRow In grid.View.Rows
                    Dim r = TryCast(g.Tag, DataRow)
                    If r Is Nothing Then Continue For
                    w.WriteStartElement("", "Row", ns)
                    For Each c In cols
                        WriteCell(w, r(c.Index))
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndDocument()
            End Using
        End Sub

        Private Shared Sub WriteCell(w As XmlWriter, value As Object)
            Const ns = "urn:schemas-microsoft-com:office:spreadsheet"
            w.WriteStartElement("", "Cell", ns)
            If Not IsDBNull(value) AndAlso value IsNot Nothing Then
                Dim number = TypeOf value Is Integer OrElse TypeOf value Is Short OrElse TypeOf value Is Long OrElse
                    TypeOf value Is Byte OrElse TypeOf value Is Single OrElse TypeOf value Is Double OrElse TypeOf value Is Decimal
                w.WriteStartElement("", "Data", ns)
                w.WriteAttributeString("ss", "Type", ns, If(number, "Number", "String"))
                w.WriteString(Convert.ToString(value, CultureInfo.InvariantCulture))
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub
    End Class

End Namespace
