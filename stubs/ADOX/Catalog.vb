' Stand-in for ADOX (ADO Extensions), whose Catalog.Create makes a new Jet database file. Here it
' makes an empty file, which SQLite (behind the OleDb stand-in) takes as an empty database.
Imports System.Data.Common
Imports System.IO

Namespace ADOX

    Public Class Catalog

        ' As ADOX's, the catalog keeps the new file open on its ActiveConnection, which Create also
        ' returns, until that is closed.
        Public Property ActiveConnection As Object

        ' Fails when the file already exists, as Jet's does. Native SQLite does not see MONO_IOMAP,
        ' so "\" becomes "/" here as in the OleDb stand-in.
        Public Function Create(connectString As String) As Object
            Dim builder As New DbConnectionStringBuilder With {.ConnectionString = connectString}
            ActiveConnection = File.Open(CStr(builder("Data Source")).Replace("\", "/"), FileMode.CreateNew, FileAccess.ReadWrite, FileShare.ReadWrite)
            Return ActiveConnection
        End Function

    End Class

End Namespace
