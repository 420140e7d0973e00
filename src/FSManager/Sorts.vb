' Wraps a Jet database file holding effect or script sort records. The constructor only builds the
' connection; GetRecords, or GetSorts which calls it, loads the matching table into a fresh
' DataSet and generates insert, update and delete commands for it. The lookups read that cached
' DataSet, so a load must come first, and UpdateRowsValues writes edits to its first table back
' through the same adapter.
Imports Infragistics.Win.UltraWinGrid

Namespace FSManager


    Public Class Sorts

        Private v_filename As String
        Public Property filename() As String
            Get
                Return v_filename
            End Get
            Set(ByVal Value As String)
                v_filename = Value
            End Set
        End Property


        Private v_FSType As FS_TYPES
        Public Property FStype() As FS_TYPES
            Get
                Return v_FSType
            End Get
            Set(ByVal Value As FS_TYPES)
                v_FSType = Value
            End Set
        End Property

        Private v_connection As System.Data.OleDb.OleDbConnection
        Private v_cmd As System.Data.OleDb.OleDbCommand
        Private v_dataAdapter As System.Data.OleDb.OleDbDataAdapter
        Private v_datatable As New DataTable
        ''' <summary>
        ''' Replaced on each GetRecords call and Nothing before the first; every lookup reads its
        ''' Tables(0).
        ''' </summary>
        Private v_dataset As DataSet
        Private SortDataTable As New DataTable


        Public ReadOnly Property dataset() As DataSet
            Get
                Return v_dataset
            End Get
        End Property

        Public ReadOnly Property connection()
            Get
                Return v_connection
            End Get
        End Property

        Public ReadOnly Property dataAdapter() As System.Data.OleDb.OleDbDataAdapter
            Get
                Return v_dataAdapter
            End Get
        End Property

        Public ReadOnly Property dataTable()
            Get
                Return v_datatable
            End Get
        End Property

        Public Function GetRecords(ByVal sortType As FS_TYPES) As DataSet
            v_dataset = New DataSet()
            v_dataAdapter = New System.Data.OleDb.OleDbDataAdapter

            With v_dataAdapter

                Dim selectCmd As New System.Data.OleDb.OleDbCommand
                selectCmd.CommandType = System.Data.CommandType.Text

                ' Any type other than EFFECTSORT reads SCRIPTSORTS.
                If sortType = FS_TYPES.EFFECTSORT Then
                    selectCmd.CommandText = "SELECT * FROM EFFECTSSORTS"
                Else
                    selectCmd.CommandText = "SELECT * FROM SCRIPTSORTS"
                End If

                selectCmd.Connection = Me.connection
                .SelectCommand = selectCmd

                ' The builder derives the commands from the SELECT's schema; if that fails the
                ' message is shown and the fill still runs, without those commands.
                Dim cmdBuilder As New System.Data.OleDb.OleDbCommandBuilder(v_dataAdapter)

                Try
                    .InsertCommand = cmdBuilder.GetInsertCommand()
                    .DeleteCommand = cmdBuilder.GetDeleteCommand()
                    .UpdateCommand = cmdBuilder.GetUpdateCommand()
                Catch
                    MsgBox(Err.Description)
                End Try

                ' Fill opens the connection if it is closed and closes it again, putting the rows
                ' into Tables(0).
                .Fill(v_dataset)

            End With
            Return v_dataset
        End Function

        Public Function GetSorts(ByVal sortType As FS_TYPES) As DataSet
            Return GetRecords(sortType)
        End Function

        ''' <summary>
        ''' sortType is not read; names come from column position 1 of the table loaded last.
        ''' </summary>
        Function GetSortsNames(ByVal sortType As FS_TYPES) As ArrayList
            Dim Sorts As DataSet = v_dataset
            Dim SortsNames As New ArrayList
            For j As Integer = 0 To Sorts.Tables(0).Rows.Count - 1
                SortsNames.Add(Sorts.Tables(0).Rows(j).Item(1))
            Next
            Return SortsNames
        End Function

        Public Function GetSort(ByVal name As String, ByVal sortType As FS_TYPES) As DataRow
            ' Quotes are doubled so a name such as Don't becomes Name='Don''t'; with no match,
            ' rows(0) raises IndexOutOfRangeException.
            Dim rows() As DataRow = v_dataset.Tables(0).Select("Name='" & Replace(name, "'", "''") & "'")
            Return rows(0)
        End Function

        Public Function GetSort(ByVal id As Integer, ByVal sortType As FS_TYPES) As DataRow
            Dim rows() As DataRow = v_dataset.Tables(0).Select("ID=" & id)
            Return rows(0)
        End Function

        ''' <summary>
        ''' Sends added, changed and deleted rows of Tables(0) to the database; errors are only
        ''' shown in a message box.
        ''' </summary>
        Public Function UpdateRowsValues(ByRef grid As UltraGrid)

            Try
                v_dataAdapter.Update(v_dataset.Tables(0))
            Catch
                MsgBox("ERROR:" & Err.Description)
            End Try

        End Function


        Public Sub New(ByVal filepath As String, ByVal type As FS_TYPES, ByVal create As Boolean)
            ' With create True no field is set and the connection stays Nothing.
            If Not create Then
                filename = filepath
                FStype = type
                v_connection = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filename)
            End If
        End Sub

    End Class

End Namespace
