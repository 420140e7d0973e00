' Wraps one OLE DB connection to a Jet database file and one data adapter built from a table
' query. Either pass a path to the first constructor, or use the type-only constructor, set
' filename and then call Init. GetRecords builds the adapter and fills a fresh DataSet.
' UpdateRowsValues writes changes back through that same adapter, so GetRecords has to run first.
Imports System.Data.OleDb
Imports Infragistics.Win.UltraWinGrid
Public Class DataBasesManagement
    ''' <summary>
    ''' Kind of database this object is for; it is stored in dataBaseType.
    ''' </summary>
    Public Enum SD_DatabaseTypes As Integer
        SCRIPTMANAGER
        EFFECTMANAGER
        EFFECTFILTERMANGER
    End Enum

    Private v_filename As String
    Private v_databaseType As SD_DatabaseTypes
    Private v_connection As OleDb.OleDbConnection
    Private v_cmd As OleDb.OleDbCommand
    Private v_dataAdapter As OleDb.OleDbDataAdapter
    Private v_dataset As DataSet

    Public Property filename() As String
        Get
            Return v_filename
        End Get
        Set(ByVal Value As String)
            v_filename = Value
        End Set
    End Property

    Public Property dataBaseType() As SD_DatabaseTypes
        Get
            Return v_databaseType
        End Get
        Set(ByVal Value As SD_DatabaseTypes)
            v_databaseType = Value
        End Set
    End Property

    Public ReadOnly Property connection()
        Get
            Return v_connection
        End Get
    End Property

    Public ReadOnly Property dataAdapter() As OleDbDataAdapter
        Get
            Return v_dataAdapter

        End Get
    End Property
    Public ReadOnly Property dataSet() As DataSet
        Get
            Return v_dataset
        End Get
    End Property
    ''' <summary>
    ''' Replaces the adapter and DataSet on each call, so later updates go to the table read most
    ''' recently.
    ''' </summary>
    Public Function GetRecords(ByVal table As String) As DataSet
        Dim selectQuery As String = "Select * From " & table
        Dim command As New OleDbCommand(selectQuery, connection)
        v_dataAdapter = New OleDbDataAdapter(command)
        ' The command builder derives the insert, delete and update SQL from the select. If that
        ' fails, for example when the table returns no key column, the error is shown in a message
        ' box and the rows are still loaded.
        Dim builder As New OleDbCommandBuilder(v_dataAdapter)
        Try
            v_dataAdapter.InsertCommand = builder.GetInsertCommand()
            v_dataAdapter.DeleteCommand = builder.GetDeleteCommand()
            v_dataAdapter.UpdateCommand = builder.GetUpdateCommand()
        Catch
            MsgBox(Err.Description)
        End Try
        v_dataset = New DataSet()
        ' Fill opens the connection itself if it is closed and closes it again afterwards.
        v_dataAdapter.Fill(v_dataset)
        Return v_dataset

    End Function
    Public Sub close()
        v_connection.Close()
    End Sub
    ''' <summary>
    ''' The connection string is built from the given path; the connection is not opened here.
    ''' </summary>
    Public Sub New(ByVal filepath As String, ByVal type As SD_DatabaseTypes)
        dataBaseType = type
        filename = filepath
        Dim connectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + filename + ";;Jet OLEDB:Engine Type=4"
        v_connection = New OleDbConnection(connectionString)
    End Sub
    ''' <summary>
    ''' Leaves the connection unset until filename is assigned and Init is called.
    ''' </summary>
    Public Sub New(ByVal type As SD_DatabaseTypes)
        dataBaseType = type

    End Sub

    Public Sub Init()
        Dim connectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + filename + ";;Jet OLEDB:Engine Type=4"
        v_connection = New OleDbConnection(connectionString)
    End Sub
    ''' <summary>
    ''' Relies on the adapter and update commands made by the last GetRecords call. Any failure
    ''' shows up as a message box instead of being thrown.
    ''' </summary>
    Public Function UpdateRowsValues(ByRef grid As UltraGrid)
        Try
            v_dataAdapter.Update(gridDataTable)
        Catch
            MsgBox("UpdateRowsValues: " & Err.Description)
        End Try
    End Function
End Class
