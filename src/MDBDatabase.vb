' Creates and modifies Jet 4.0 database files through ADOX and OLE DB, then seeds and checks them.
' The path value is the target file: create(path) sets it on success, and create(), addTable,
' addColumn and addKey all build their connection string from it, so it must be set before those
' calls. Each of those methods opens its own connection, runs a single statement and closes it
' again, so no connection is held between calls. checkVersion and addInitScriptData take their own
' filename instead of using the stored path. convertEM asks the user for a new file, copies a
' template to it and passes the old and new names to an import routine.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports ADOX
Imports VB = Microsoft.VisualBasic

Public Class MDBDatabase
#Region " Properties "
    ''' <summary>
    ''' Backing store for path. It is set by the path property and by create(path), but only after a
    ''' successful create.
    ''' </summary>
    Private v_path As String
#End Region

    Public Property path() As String
        Get
            Return v_path
        End Get
        Set(ByVal Value As String)
            v_path = Value
        End Set
    End Property

#Region " Creating database "
    ''' <summary>
    ''' Any existing file at the given path is deleted before the attempt, so a False return means
    ''' the old file is gone and v_path still holds its previous value.
    ''' </summary>
    Function create(ByVal path As String) As Boolean

        Dim cat As ADOX.Catalog = New ADOX.Catalog

        If File.Exists(path) Then
            File.Delete(path)
        End If

        Try
            ' The Jet connection string asks ADOX for an engine type 4 file. Closing
            ' ActiveConnection straight afterwards releases the new file so that later
            ' OleDbConnection calls can open it.
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + path + ";" + ";Jet OLEDB:Engine Type=4")
            cat.ActiveConnection.Close()
            v_path = path
        Catch ex As Exception
            Return False
        End Try

        cat = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Works like create(path) but uses the stored path. The File.Exists check reads the property
    ''' and the data source reads v_path, and both hold the same value.
    ''' </summary>
    Function create() As Boolean

        Dim cat As ADOX.Catalog = New ADOX.Catalog

        If File.Exists(path) Then
            File.Delete(path)
        End If

        Try
            cat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + v_path + ";" + ";Jet OLEDB:Engine Type=4")
            cat.ActiveConnection.Close()
        Catch ex As Exception
            Return False
        End Try

        cat = Nothing
        Return True

    End Function
#End Region
#Region " Tables "

    ''' <summary>
    ''' The return type is not declared, so the Boolean result comes back as Object. conn.Open sits
    ''' outside the Try, so a failure to open raises an exception to the caller instead of returning
    ''' False.
    ''' </summary>
    Function addTable(ByVal tableName As String)

        Dim cmd As OleDbCommand
        Dim conn As OleDbConnection
        Dim str As String

        str = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + v_path + ";" + ";Jet OLEDB:Engine Type=4"

        conn = New OleDbConnection(str)
        conn.Open()

        str = "CREATE TABLE " + tableName

        cmd = New OleDbCommand(str, conn)

        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            conn.Close()
            Return False
        End Try

        conn.Close()

        Return True

    End Function
#End Region
#Region " Columns "
    ''' <summary>
    ''' dataType is Jet SQL type text added after the bracketed column name. For example,
    ''' ("EFFECTS", "CAL", "DOUBLE") gives ALTER TABLE EFFECTS ADD COLUMN [CAL] DOUBLE. The table
    ''' name is added without brackets.
    ''' </summary>
    Function addColumn(ByVal tablename As String, ByVal columnName As String, ByVal dataType As String) As Boolean

        Dim cmd As OleDbCommand
        Dim conn As OleDbConnection
        Dim str As String

        str = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + v_path + ";" + ";Jet OLEDB:Engine Type=4"

        conn = New OleDbConnection(str)
        conn.Open()

        str = "ALTER TABLE " + tablename + " ADD COLUMN [" + columnName + "] " + dataType

        cmd = New OleDbCommand(str, conn)

        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            conn.Close()
            MsgBox(Err.Description)
            Return False
        End Try

        conn.Close()

        Return True

    End Function
    ''' <summary>
    ''' Same statement as addColumn with PRIMARY KEY appended. For example, ("T", "ID", "LONG") runs
    ''' ALTER TABLE T ADD COLUMN [ID] LONG PRIMARY KEY. Unlike addColumn, a failure shows no message
    ''' box.
    ''' </summary>
    Function addKey(ByVal tablename As String, ByVal columnName As String, ByVal datatype As String) As Boolean
        Dim cmd As OleDbCommand
        Dim conn As OleDbConnection
        Dim str As String

        str = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + v_path + ";" + ";Jet OLEDB:Engine Type=4"

        conn = New OleDbConnection(str)
        conn.Open()

        str = "ALTER TABLE " + tablename + " ADD COLUMN [" + columnName + "] " + datatype + " PRIMARY KEY"
        cmd = New OleDbCommand(str, conn)

        Try
            cmd.ExecuteNonQuery()
        Catch ex As System.Exception
            conn.Close()
            Return False
        End Try

        conn.Close()

        Return True

    End Function
#End Region
#Region " Data manipulation "
    Function checkVersion(ByVal filename As String, ByVal version As String) As Boolean
        Dim cmd As OleDbCommand
        Dim conn As OleDbConnection
        Dim strConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + filename + ";" + ";Jet OLEDB:Engine Type=4"
        Dim dtr As OleDbDataReader
        Dim str As String = "SELECT * FROM FILEINFO"

        conn = New OleDbConnection(strConn)
        cmd = New OleDbCommand(str, conn)

        Try
            conn.Open()
            ' Only the first FILEINFO row is read. If the table is empty, Read returns False and
            ' the Item lookup throws, so an empty, missing or unreadable table lands in the Catch
            ' and gives False.
            dtr = cmd.ExecuteReader(CommandBehavior.SingleRow)
            dtr.Read()
            If dtr.Item("VERSION") <> version Then
                dtr.Close()
                conn.Close()
                Return False

            End If

        Catch ex As Exception
            MsgBox("infalid file format", MsgBoxStyle.Critical, "ERROR")
            conn.Close()
            Return False
        End Try
        conn.Close()

        Return True

    End Function
    ''' <summary>
    ''' With versionOnly True, only the FILEINFO version row is written. Otherwise a blank EFFECTS
    ''' row is inserted first, and if that insert fails, the version row is not written.
    ''' </summary>
    Function addInitScriptData(ByVal filename As String, ByVal fileType As String, ByVal versionOnly As Boolean) As Boolean

        Dim cmd As OleDbCommand
        Dim conn As OleDbConnection
        Dim strConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + filename + ";" + ";Jet OLEDB:Engine Type=4"

        conn = New OleDbConnection(strConn)

        Dim str As String = ""
        Dim strFileInfo As String = ""
        ' For "SCX" there are no statements to run, so nothing is written.
        If fileType = "SCX" Then
            Return True
        Else
            str = "INSERT INTO EFFECTS (CAL, DUR, PFT, EFFECTDESCRIPTION, EFFECTTYPE, REF, MFG, MAGAZINE, PRICE1, PRICE2," + _
          "PRICE3, CUSTOM1, CUSTOM2, VISUALREFERENCE,CAMERA,BEAM,PICTURELINK,VIDEOLINK) VALUES " + _
          "(0,0,0,' ',' ',' ', 0, 0, 0,0,0,' ',' ',' ',' ',' ',' ',' ')"
            ' currentEMFileVersion is inserted directly into the SQL text between single quotes.
            strFileInfo = "INSERT INTO FILEINFO (VERSION) VALUES ('" & currentEMFileVersion & "')"

        End If

        If Not versionOnly Then
            cmd = New OleDbCommand(str, conn)

            conn.Open()

            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox(Err.Description)
                conn.Close()
                Return False
            End Try
            conn.Close()
        End If


        cmd = New OleDbCommand(strFileInfo, conn)
        conn.Open()
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(Err.Description)
            conn.Close()
            Return False
        End Try
        conn.Close()

        conn = Nothing

        Return True

    End Function
    Function convertEM(ByVal oldFilename As String) As String

        ' ShowDialog's result is not checked. A cancelled dialog leaves FileName empty, and that
        ' is what gets tested below.
        Dim dlg As New SaveFileDialog
        With dlg
            .Filter = messages.getMessage("SDFileFiltersEMFiles") & " " & "(*.efx)|*.efx"
            .Title = messages.getMessage("SDTitlesSaveEMAs")
            .OverwritePrompt = True
            .ValidateNames = True
            .DereferenceLinks = True
            .ShowDialog()


            If .FileName <> "" Then

                If .FileName <> oldFilename Then

                    ' OverwritePrompt has already confirmed the overwrite with the user. The file
                    ' is deleted because File.Copy without its overwrite flag throws when the
                    ' target already exists.
                    If File.Exists(.FileName) Then
                        File.Delete(.FileName)
                    End If
                    File.Copy(Global.FXGEN.Path.AppPath() & "\resources\templates\efx.dt", .FileName)
                    ' If the import returns False, no Return is reached, so the function yields
                    ' Nothing instead of the empty string returned on the other failure paths.
                    If DbManagement.importEffectsDataBase(oldFilename, .FileName) Then
                        Return .FileName
                    End If
                Else
                    MsgBox("Impossible to convert a file on itlself. please Select a different filename", MsgBoxStyle.OkOnly)
                    Return ""
                End If


            Else
                Return ""
            End If
        End With
    End Function

#End Region

End Class
