' Stand-in for the Jet 4.0 engine behind System.Data.OleDb, which Mono does not implement: an
' OleDbConnection owns one SQLite connection (Mono.Data.Sqlite), shared by all its commands.
' Only the Data Source of the Jet connection string counts.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits DbConnection

        Private connString As String
        Friend ReadOnly Sqlite As New SqliteConnection()

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return connString
            End Get
            Set(value As String)
                connString = value
                ' As with Jet, opening a missing file fails: only ADOX.Catalog.Create makes one.
                Sqlite.ConnectionString = "Data Source=" & DataSource & ";FailIfMissing=True"
            End Set
        End Property

        ' Native SQLite does not see MONO_IOMAP, so "\" becomes "/".
        Public Overrides ReadOnly Property DataSource As String
            Get
                Dim builder As New DbConnectionStringBuilder With {.ConnectionString = connString}
                Dim value As Object = Nothing
                Return If(builder.TryGetValue("Data Source", value), CStr(value).Replace("\", "/"), "")
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        ' As Jet's, a file that is not a database is refused as it is opened, not at its first
        ' statement as SQLite would.
        Public Overrides Sub Open()
            Sqlite.Open()
            Try
                Using check As New SqliteCommand("SELECT count(*) FROM sqlite_master", Sqlite)
                    check.ExecuteScalar()
                End Using
            Catch
                Sqlite.Close()
                Throw
            End Try
        End Sub

        Public Overrides Sub Close()
            Sqlite.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Throw New NotSupportedException()
        End Function

        ' The command builder makes its commands through here.
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Sqlite.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
