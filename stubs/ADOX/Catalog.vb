' Stand-in for ADOX (ADO Extensions), whose Catalog.Create makes a new Jet database file. Here it
' makes an empty file, which SQLite (behind the OleDb stand-in) takes as an empty database.
Imports System.Data.Common
Imports System.IO

Namespace ADOX

    Public Class Catalog

        ' Fails when the file already exists, as Jet's does. Native SQLite does not see MONO_IOMAP,
        ' so "\" becomes "/" here as in the OleDb stand-in.
        Public Function Create(connectString As String) As Object
            Dim builder As New DbConnectionStringBuilder With {.ConnectionString = connectString}
            File.Open(CStr(builder("Data Source")).Replace("\", "/"), FileMode.CreateNew).Dispose()
            Return Nothing
        End Function

    End Class

End Namespace
