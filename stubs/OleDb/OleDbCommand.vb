' Stand-in for the Jet 4.0 engine behind System.Data.OleDb, which Mono does not implement: an
' OleDbCommand runs on its connection's SQLite connection, after turning the few Jet statements
' SQLite refuses into SQLite ones and giving TEXT(n) columns Jet's size limit. Parameters ("?")
' are bound by position.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Inherits DbCommand

        ' SQLite has no table without columns, so "CREATE TABLE t" makes one with this column; the
        ' first ADD COLUMN then remakes the table with that column alone. Kept in the file, since
        ' each DDL call comes on a new connection.
        Private Const NoColumnsYet As String = "[no columns yet]"

        Private ReadOnly inner As New SqliteCommand()
        Private conn As OleDbConnection

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            conn = connection
        End Sub

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.Both
        Protected Overrides Property DbTransaction As DbTransaction

        Public Shadows Property Connection As OleDbConnection
            Get
                Return conn
            End Get
            Set(value As OleDbConnection)
                conn = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return conn
            End Get
            Set(value As DbConnection)
                conn = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As SqliteParameterCollection
            Get
                Return inner.Parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return inner.Parameters
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return inner.CreateParameter()
        End Function

        Public Overrides Sub Cancel()
            inner.Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Translated().ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using reader As OleDbDataReader = ExecuteReader(CommandBehavior.Default)
                Return If(reader.Read(), reader.GetValue(0), Nothing)
            End Using
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Return New OleDbDataReader(Translated().ExecuteReader(behavior))
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        Private Function Translated() As SqliteCommand
            Dim sql As String = Regex.Replace(CommandText, "@@IDENTITY", "last_insert_rowid()", RegexOptions.IgnoreCase)
            Dim m As Match = Regex.Match(sql, "^\s*CREATE\s+TABLE\s+(\w+)\s*$", RegexOptions.IgnoreCase)
            If m.Success Then sql = "CREATE TABLE " & m.Groups(1).Value & " (" & NoColumnsYet & ")"
            m = Regex.Match(sql, "^\s*ALTER\s+TABLE\s+(\w+)\s+ADD\s+COLUMN\s+(.*?)(COUNTER\s+PRIMARY\s+KEY)?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then
                ' A COUNTER key is an auto-increment key; SQLite only makes one as the table is made.
                Dim column As String = m.Groups(2).Value & If(m.Groups(3).Success, "INTEGER PRIMARY KEY AUTOINCREMENT", "")
                ' Jet refuses a text longer than its column's size; SQLite keeps any length.
                Dim size As Match = Regex.Match(column, "^\s*(\[[^\]]+\])\s*TEXT\s*\((\d+)\)\s*$", RegexOptions.IgnoreCase)
                If size.Success Then column &= " CHECK (length(" & size.Groups(1).Value & ") <= " & size.Groups(2).Value & ")"
                Dim table As Object = Run("SELECT name FROM sqlite_master WHERE type = 'table' AND name = '" & m.Groups(1).Value &
                                          "' COLLATE NOCASE AND sql LIKE '%(" & NoColumnsYet & ")'")
                If table Is Nothing Then
                    sql = "ALTER TABLE " & m.Groups(1).Value & " ADD COLUMN " & column
                Else
                    Run("DROP TABLE " & table)
                    sql = "CREATE TABLE " & table & " (" & column & ")"
                End If
            End If
            inner.Connection = conn.Sqlite
            inner.CommandText = sql
            Return inner
        End Function

        Private Function Run(sql As String) As Object
            Using command As New SqliteCommand(sql, conn.Sqlite)
                Return command.ExecuteScalar()
            End Using
        End Function

    End Class

End Namespace
