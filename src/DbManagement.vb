' Copies effect tables between Access (Jet) database files over OLE DB. It creates empty files in
' three layouts or from a template, converts rows between the internal EFFECTS layout and the
' "505"/"510" Effects layouts, and fills a file from the current shell and pattern libraries.
' Export and import are inverse conversions: durations in milliseconds become seconds*100+frames
' at 30 frames per second and back, and PFT is divided or multiplied by 100. Each transfer routine
' reads the whole destination table into a DataSet through an adapter whose insert command comes
' from an OleDbCommandBuilder. It then adds the new rows in memory and writes them with a single
' Update. Most errors are shown in message boxes and turned into a False result.
Imports System.Data.OleDb
Imports VSDSupport
Module DbManagement

    ''' <summary>
    ''' Replaces the caller's variable with a fresh command that reads the last autonumber on
    ''' EffectManagerfile's connection. The command is neither run nor opened here, so the caller
    ''' must execute it on that connection after an insert.
    ''' </summary>
    Sub createIdentityCommand(ByRef cmd As OleDbCommand)
        cmd = New OleDbCommand
        cmd.CommandText = "SELECT @@IDENTITY"
        cmd.Connection = EffectManagerfile.connection
    End Sub

    Function getLastIdentity(ByVal em As DataBasesManagement) As Integer
        Dim cmd As OleDbCommand
        ' @@IDENTITY is scoped to the connection, so it reflects only inserts made on that same
        ' open connection: an open one is used as it is, a closed one is opened just for this and
        ' gives 0.
        cmd = New OleDbCommand
        cmd.CommandText = "SELECT @@IDENTITY"
        cmd.Connection = em.connection
        Dim opened As Boolean = (cmd.Connection.State = ConnectionState.Closed)
        If opened Then cmd.Connection.Open()
        ' The scalar is parsed from its string form, so a result that is not a whole number in
        ' Integer range makes Parse throw.
        Dim result As Integer = Integer.Parse(cmd.ExecuteScalar.ToString())
        ' Only a connection opened here is closed again, so a caller's open connection is left as
        ' it was.
        If opened Then cmd.Connection.Close()
        Return result

    End Function

    ''' <summary>
    ''' Builds a new file in the 505 layout: one Effects table with a plain INTEGER EffectId column
    ''' in place of an autonumber key, a 36-character TYPE column and a 128-character description.
    ''' </summary>
    Function createEffectsDatabase505(ByVal path As String) As Boolean
        Dim m As New MDBDatabase
        m.path = path
        m.create()
        m.addTable("Effects")
        m.addColumn("effects", "EffectId", "INTEGER")
        m.addColumn("effects", "CAL", "INTEGER")
        m.addColumn("effects", "TYPE", "TEXT(36)")
        m.addColumn("effects", "PFT", "INTEGER")
        m.addColumn("effects", "DUR", "INTEGER")
        m.addColumn("effects", "EFFECTDESCRIPTION", "TEXT(128)")
        m.addColumn("effects", "REF", "TEXT(16)")
        m.addColumn("effects", "MFG", "TEXT(255)")
        m.addColumn("effects", "MAGAZINE", "TEXT(64)")
        m.addColumn("effects", "PRICE1", "REAL")
        m.addColumn("effects", "PRICE2", "REAL")
        m.addColumn("effects", "PRICE3", "REAL")
        m.addColumn("effects", "CUSTOM1", "TEXT(128)")
        m.addColumn("effects", "CUSTOM2", "TEXT(128)")
    End Function

    ''' <summary>
    ''' Same columns as the 505 layout plus four 255-character text columns; fillEffectsDatabase
    ''' writes VISUALREFERENCE among them.
    ''' </summary>
    Function createEffectsDatabase510(ByVal path As String) As Boolean

        Dim m As New MDBDatabase
        m.path = path
        m.create()
        m.addTable("Effects")
        m.addColumn("effects", "EffectId", "INTEGER")
        m.addColumn("effects", "CAL", "INTEGER")
        m.addColumn("effects", "TYPE", "TEXT(36)")
        m.addColumn("effects", "PFT", "INTEGER")
        m.addColumn("effects", "DUR", "INTEGER")
        m.addColumn("effects", "EffectDescription", "TEXT(128)")
        m.addColumn("effects", "REF", "TEXT(16)")
        m.addColumn("effects", "MFG", "TEXT(255)")
        m.addColumn("effects", "MAGAZINE", "TEXT(64)")
        m.addColumn("effects", "PRICE1", "REAL")
        m.addColumn("effects", "PRICE2", "REAL")
        m.addColumn("effects", "PRICE3", "REAL")
        m.addColumn("effects", "CUSTOM1", "TEXT(128)")
        m.addColumn("effects", "CUSTOM2", "TEXT(128)")
        m.addColumn("effects", "VISUALREFERENCE", "TEXT(255)")
        m.addColumn("effects", "BEAM", "TEXT(255)")
        m.addColumn("effects", "PICTURELINK", "TEXT(255)")
        m.addColumn("effects", "VIDEOLINK", "TEXT(255)")
    End Function

    Function exportEffectsDataBase(ByVal src As String, ByVal dest As String) As Boolean

        Dim strConn1 As String = ("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & src)
        Dim strConn2 As String = ("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dest)
        Dim conacc As OleDbConnection = New OleDbConnection(strConn1)
        Dim conacc2 As OleDbConnection = New OleDbConnection(strConn2)

        ' Both connections stay open until the end, and the early return below closes both first.
        conacc2.Open()
        conacc.Open()

        Dim cmd As OleDbCommand
        Dim da, da2 As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder
        Dim ds1 As DataSet = New DataSet
        Dim ds2 As DataSet = New DataSet
        Dim cnt As Integer
        Dim cmdtxt, cmdtxt2 As String

        ' Both tables are read in full. Reading the destination gives ds2 its schema, so NewRow
        ' makes rows with the destination's columns, and rows already there are kept and not
        ' re-sent.
        cmdtxt = "Select * from EFFECTS"
        cmdtxt2 = "Select * from EFFECTS"
        da2 = New OleDbDataAdapter(cmdtxt, conacc)
        cmd = New OleDbCommand
        cmd = New OleDbCommand(cmdtxt2, conacc2)
        da = New OleDbDataAdapter(cmd)
        cb = New OleDbCommandBuilder(da)
        Try
            ' Failure to build the commands is ignored here, and the later Update then fails.
            da.InsertCommand = cb.GetInsertCommand()
            da.UpdateCommand = cb.GetUpdateCommand()
        Catch
        End Try

        Try
            da2.Fill(ds1)
            da.Fill(ds2)

        Catch
            MsgBox("PASSO 2:" & Err.Description)
            conacc.Close()
            conacc2.Close()
            Return False
        End Try

        cnt = 0
        Dim x As Integer
        Dim dr As DataRow
        Dim dc As DataColumn

        ' One destination row per source row, in source order.
        For x = 0 To ds1.Tables(0).Rows.Count - 1

            dr = ds2.Tables(0).NewRow

            ' EffectId is numbered from 0 on each export, independent of the source ID, which is
            ' skipped below.
            dr("EffectId") = cnt
            cnt = cnt + 1

            For Each dc In ds1.Tables(0).Columns
                ' Writing a column the destination lacks throws, which sends that value to the
                ' renaming cases in the Catch.
                Try

                    If dc.ColumnName <> "ID" Then
                        Select Case dc.ColumnName
                            Case "PFT"
                                ' Integer division drops the remainder: 250 gives 2 and 199 gives
                                ' 1.
                                dr(dc.ColumnName) = CInt(ds1.Tables(0).Rows(x)(dc.ColumnName)) \ 100
                            Case "DUR"
                                ' Milliseconds become seconds and frames at 30 per second, and the
                                ' zero padding makes the number equal seconds*100+frames. For
                                ' 2500, s1=2 and s2=(500*30)\1000=15, giving 215; for 1050, s2=1,
                                ' giving "101". s1 is a Byte, so 256 s or more overflows into the
                                ' Catch, where DUR has no case and stays unset.
                                Dim s As Integer = ds1.Tables(0).Rows(x)(dc.ColumnName)
                                Dim s1 As Byte = s \ 1000
                                Dim s2 As Byte = ((s Mod 1000) * 30) \ 1000
                                Dim cad As String
                                If (s2 < 10) Then
                                    cad = (s1 & "0" & s2)
                                Else
                                    cad = s1 & s2
                                End If
                                dr(dc.ColumnName) = CInt(cad)
                            Case Else
                                dr(dc.ColumnName) = ds1.Tables(0).Rows(x)(dc.ColumnName)
                        End Select
                    End If
                Catch
                    ' Only these two renames exist; any other failing column is left empty in the
                    ' new row.
                    Select Case UCase(dc.ColumnName)
                        Case "EFFECTTYPE"
                            dr("TYPE") = ds1.Tables(0).Rows(x)("EFFECTTYPE")
                        Case "EFFECTDESCRIPTION"
                            dr("Effect Description") = ds1.Tables(0).Rows(x)("EffectDescription")
                    End Select
                End Try
            Next

            ' Rows.Add marks the row as added, so the single Update below inserts it.
            ds2.Tables(0).Rows.Add(dr)

        Next
        Dim exported As Boolean = True
        Try
            ' All converted rows are written here in one call. An error is shown and False is
            ' returned.
            da.Update(ds2.Tables(0))
        Catch
            MsgBox("PASSO 3:" & Err.Description)
            exported = False
        End Try

        ' Both connections are closed whether or not the Update succeeded.
        conacc.Close()
        conacc2.Close()

        Return exported

    End Function


    ''' <summary>
    ''' For each shell, then each pattern, in currentLibrary, it adds one row per entry of the
    ''' matching caliber array. The duration array at the same index gives that row's duration, and
    ''' mode "510" selects the packed duration and EffectId numbering.
    ''' </summary>
    Function fillEffectsDatabase(ByVal mode As String, ByVal filename As String, ByVal acal() As String, ByVal adur() As String, ByVal gcal() As String, ByVal gdur() As String, ByVal pcal() As String, ByVal pdur() As String, ByVal pb As Infragistics.Win.UltraWinProgressBar.UltraProgressBar) As Boolean
        Dim count As Integer
        Dim patternIndex As Integer = 0
        ' One progress step per shell and per pattern; the division only runs inside the loops, so
        ' this total is at least 1 there.
        Dim maxcount As Integer = currentLibrary.ShellLibrary.GetShellCount + currentLibrary.PatternLibrary.GetPatternCount
        Dim shellIndex As Integer
        count = 0


        Dim strConn2 As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + filename
        Dim nextEffectId As Integer
        Dim idx As Integer
        Dim conacc2 As OleDbConnection = New OleDbConnection(strConn2)
        conacc2.Open()
        Dim cmd As OleDbCommand
        ' The last error met while rows are built or written; it is shown once at the end.
        Dim fillError As String = ""



        Dim ds2 As DataSet = New DataSet
        Dim cmdtxt2 As String
        Dim dr As DataRow
        cmdtxt2 = "Select * from EFFECTS"
        Dim da As OleDbDataAdapter
        cmd = New OleDbCommand
        cmd = New OleDbCommand(cmdtxt2, conacc2)
        da = New OleDbDataAdapter(cmd)


        Dim cb As OleDbCommandBuilder = New OleDbCommandBuilder(da)

        Try

            da.InsertCommand = cb.GetInsertCommand
            da.UpdateCommand = cb.GetUpdateCommand

        Catch
        End Try
        Try
            ' Existing rows are kept; only the rows added below are inserted by the Update.
            da.Fill(ds2)

        Catch
            MsgBox("step 2:" & Err.Description)
        End Try

        nextEffectId = 0

        Dim s As Shell = New Shell
        For shellIndex = 0 To currentLibrary.ShellLibrary.GetShellCount() - 1
            Try

                s = currentLibrary.ShellLibrary.GetShell(shellIndex)
                Dim calibers() As String
                Dim durations() As String
                ' ShellType 0 takes the a arrays, every other type the g arrays. A duration array
                ' shorter than its caliber array throws at the missing index, dropping the shell's
                ' remaining rows.
                If (s.ShellType = 0) Then
                    calibers = acal
                    durations = adur
                Else
                    calibers = gcal
                    durations = gdur
                End If

                ' A zero-length caliber array gives no rows for that shell.
                For idx = 0 To UBound(calibers)

                    dr = ds2.Tables(0).NewRow
                    ' nextEffectId keeps counting across shells and patterns, so EffectIds stay distinct
                    ' over the whole fill. In other modes EffectId is left unset.
                    If (mode = "510") Then
                        dr("EffectId") = nextEffectId
                    End If

                    nextEffectId = nextEffectId + 1
                    Dim cur As DataColumn
                    Dim durstring As String
                    For Each cur In ds2.Tables(0).Columns
                        If cur.ColumnName <> "ID" Then
                            Select Case UCase(cur.ColumnName)
                                Case "PFT"
                                    ' PFT is always 0 for generated rows.
                                    dr(cur.ColumnName) = 0
                                Case "DUR"
                                    If mode = "510" Then
                                        Dim d1 As Integer
                                        If durations(idx) = "" Then

                                            d1 = 0
                                        Else
                                            d1 = CInt(durations(idx))
                                        End If
                                        Dim seconds, frames As Byte
                                        ' Same seconds-and-frames packing as the export, e.g. 1100
                                        ' ms gives "103". seconds is a Byte, so 256 s or more throws.
                                        seconds = d1 \ 1000
                                        frames = ((d1 Mod 1000) * 30) \ 1000
                                        If (frames < 10) Then
                                            durstring = (seconds & "0" & frames)
                                        Else
                                            durstring = (seconds & frames)
                                        End If

                                    Else
                                        ' Outside mode "510", an empty duration makes CInt throw.
                                        ' The Try around it then drops that shell's remaining
                                        ' rows, and the fill reports it at the end.
                                        durstring = durations(idx)
                                    End If
                                    ' Outside mode "510" the duration text is stored as given, so
                                    ' it must already be in the target column's units.
                                    dr(cur.ColumnName) = CInt(durstring)
                                Case "TYPE"
                                    ' Names are cut to 35 characters, within the 36-character TYPE
                                    ' column of the 505/510 layouts, while EFFECTTYPE below gets
                                    ' the full name.
                                    If s.Name.Length > 35 Then
                                        dr(cur.ColumnName) = s.Name.Substring(0, 35)
                                    Else
                                        dr(cur.ColumnName) = s.Name
                                    End If
                                Case "EFFECTTYPE"
                                    dr(cur.ColumnName) = s.Name
                                Case "CAL"
                                    ' An empty caliber is stored as 0; any other text is left for
                                    ' the column type to convert.
                                    If calibers(idx) = "" Then

                                        dr(cur.ColumnName) = 0
                                    Else
                                        dr(cur.ColumnName) = calibers(idx)
                                    End If
                                Case "EFFECTDESCRIPTION"
                                    dr(cur.ColumnName) = s.Description
                                Case "VISUALREFERENCE"
                                    ' A shell named A gives "shoot(A*" followed by its rebuilt
                                    ' colour string and "*0*0)".
                                    dr(cur.ColumnName) = "shoot(" + s.Name + "*" + CheckControls.reBuildColorString(s) + "*0*0)"

                            End Select
                        End If
                    Next

                    ds2.Tables(0).Rows.Add(dr)

                Next
            Catch
                fillError = Err.Description
            End Try
            ' The counter advances even when the shell failed, so the bar still reaches 100.
            count += 1
            Try
                ' With 3 shells and 1 pattern, after the second shell the bar shows (100*2)\4 =
                ' 50. Errors from the bar are ignored, and DoEvents lets the window repaint during
                ' the long loop.
                pb.Value = (100 * count) \ maxcount
                Application.DoEvents()
            Catch
            End Try

        Next
        Dim p As Pattern = New Pattern
        For patternIndex = 0 To currentLibrary.PatternLibrary.GetPatternCount() - 1

            p = currentLibrary.PatternLibrary.GetPattern(patternIndex)
            Dim calibers() As String
            Dim durations() As String
            ' Every pattern uses the same pcal/pdur arrays, so each pattern gets the same set of
            ' calibers and durations.
            calibers = pcal
            durations = pdur

            ' As for shells, an error drops the pattern's remaining rows, and the fill reports it at
            ' the end.
            Try
                For idx = 0 To UBound(calibers)
                    dr = ds2.Tables(0).NewRow
                    If (mode = "510") Then
                        dr("EffectId") = nextEffectId
                    End If

                    nextEffectId = nextEffectId + 1
                    Dim cur As DataColumn
                    Dim durstring As String
                    For Each cur In ds2.Tables(0).Columns
                        If cur.ColumnName <> "ID" Then
                            Select Case UCase(cur.ColumnName)
                                Case "PFT"
                                    dr(cur.ColumnName) = 0
                                Case "DUR"
                                    If mode = "510" Then
                                        Dim d1 As Integer
                                        If durations(idx) = "" Then

                                            d1 = 0
                                        Else
                                            d1 = CInt(durations(idx))
                                        End If
                                        Dim seconds, frames As Byte
                                        seconds = d1 \ 1000
                                        frames = ((d1 Mod 1000) * 30) \ 1000
                                        If (frames < 10) Then
                                            durstring = (seconds & "0" & frames)
                                        Else
                                            durstring = (seconds & frames)
                                        End If

                                    Else
                                        durstring = durations(idx)
                                    End If
                                    dr(cur.ColumnName) = CInt(durstring)
                                Case "TYPE", "EFFECTTYPE"
                                    ' Both type columns hold the literal PATTERN, so patterns are
                                    ' told apart only by their description.
                                    dr(cur.ColumnName) = "PATTERN"
                                Case "CAL"
                                    If calibers(idx) = "" Then

                                        dr(cur.ColumnName) = 0
                                    Else
                                        dr(cur.ColumnName) = calibers(idx)
                                    End If
                                Case "EFFECTDESCRIPTION"
                                    dr(cur.ColumnName) = p.Name
                                Case "VISUALREFERENCE"

                                    ' Patterns get the fixed colour field 000000 where shells get
                                    ' their rebuilt colour string.
                                    dr(cur.ColumnName) = "shoot(" + p.Name + "*" + "000000" + "*0*0)"
                            End Select
                        End If

                    Next

                    ds2.Tables(0).Rows.Add(dr)


                Next
            Catch
                fillError = Err.Description
            End Try
            count = count + 1
            Try

                pb.Value = (100 * count) \ maxcount
                Application.DoEvents()
            Catch
            End Try
        Next
        Try
            ' All accumulated rows are sent in one call. An error here is reported below with
            ' the others.
            da.Update(ds2.Tables(0))
        Catch
            fillError = Err.Description
        End Try
        ' The adapter, data set and connection are released whether or not the Update succeeded.
        da.Dispose()
        ds2.Dispose()
        conacc2.Close()
        conacc2.Dispose()
        Beep()
        If fillError <> "" Then
            MsgBox("step 3:" & fillError)
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Builds the internal layout: a FILEINFO table for the version and an EFFECTS table keyed by
    ''' an autonumber ID. Unlike the 505/510 layouts it has EFFECTTYPE instead of TYPE, no EffectId,
    ''' 255-character text, MONEY prices and a CAMERA column. importEffectsDataBase writes into this
    ''' layout.
    ''' </summary>
    Function createEffectsDatabase(ByVal path As String, ByVal add1stLine As Boolean) As Boolean
        Dim m As New MDBDatabase
        m.path = path
        m.create()
        m.addTable("FILEINFO")
        m.addColumn("FILEINFO", "VERSION", "TEXT(10)")
        m.addTable("EFFECTS")
        m.addKey("EFFECTS", "ID", "COUNTER")
        m.addColumn("EFFECTS", "CAL", "INTEGER")
        m.addColumn("EFFECTS", "EFFECTTYPE", "TEXT(255)")
        m.addColumn("EFFECTS", "PFT", "INTEGER")
        m.addColumn("EFFECTS", "DUR", "INTEGER")
        m.addColumn("EFFECTS", "EFFECTDESCRIPTION", "TEXT(255)")
        m.addColumn("EFFECTS", "REF", "TEXT(255)")
        m.addColumn("EFFECTS", "MFG", "TEXT(255)")
        m.addColumn("EFFECTS", "MAGAZINE", "TEXT(255)")
        m.addColumn("EFFECTS", "PRICE1", "MONEY")
        m.addColumn("EFFECTS", "PRICE2", "MONEY")
        m.addColumn("EFFECTS", "PRICE3", "MONEY")
        m.addColumn("EFFECTS", "CUSTOM1", "TEXT(255)")
        m.addColumn("EFFECTS", "CUSTOM2", "TEXT(255)")
        m.addColumn("EFFECTS", "VISUALREFERENCE", "TEXT(255)")
        m.addColumn("EFFECTS", "CAMERA", "TEXT(255)")
        m.addColumn("EFFECTS", "BEAM", "TEXT(255)")
        m.addColumn("EFFECTS", "PICTURELINK", "TEXT(255)")
        m.addColumn("EFFECTS", "VIDEOLINK", "TEXT(255)")

        ' addInitScriptData always receives the opposite of add1stLine.
        If add1stLine Then
            m.addInitScriptData(path, "EFX", False)
        Else
            m.addInitScriptData(path, "EFX", True)
        End If
    End Function

    ''' <summary>
    ''' Returns the path of a new file copied from the template, or "" when no name was chosen.
    ''' </summary>
    Function newEM() As String
        Dim d As New SaveFileDialog
        With d
            .Filter = messages.getMessage("SDFileFiltersEMFiles") + " (*.efx)|*.efx"
            .Title = messages.getMessage("SDTitlesSaveEMAs")
            .OverwritePrompt = True
            .ValidateNames = True
            .DereferenceLinks = True
            .ShowDialog()
            ' The dialog's result is not checked; an empty name, as after a cancel, leads to the
            ' message and the final "".
            If (.FileName <> "") Then
                If (IO.File.Exists(.FileName)) Then
                    ' File.Copy without overwrite fails on an existing target, so a file the user
                    ' already agreed to replace is deleted first.
                    IO.File.Delete(.FileName)
                End If
                ' The new file starts as a copy of the template under the application folder's
                ' resources.
                IO.File.Copy(Path.AppPath & "\resources\templates\efx.dt", .FileName)
                Return .FileName
            Else
                MsgBox("Impossible to create a new Effects Manager. Please Select a different filename")
            End If

        End With
        Return ""

    End Function

    ''' <summary>
    ''' Reverses exportEffectsDataBase, copying rows from a 505/510-layout file into the internal
    ''' EFFECTS layout at dest.
    ''' </summary>
    Function importEffectsDataBase(ByVal src As String, ByVal dest As String) As Boolean

        Dim strConn1 As String = ("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & src)
        Dim strConn2 As String = ("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dest)
        Dim conacc As OleDbConnection = New OleDbConnection(strConn1)
        Dim conacc2 As OleDbConnection = New OleDbConnection(strConn2)
        conacc2.Open()
        ' A FILEINFO row with the current version goes in first on its own command, and later
        ' failures do not remove it. Appending "" turns the version into text.
        Dim cmd As OleDbCommand = New OleDbCommand("INSERT INTO FILEINFO (VERSION) VALUES (?)", conacc2)
        cmd.Parameters.AddWithValue("@VERSION", currentEMFileVersion & "")
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            conacc2.Close()
            MsgBox("Step 1  Error:" & Err.Description)
            Return False
        End Try

        Dim da, da2 As OleDbDataAdapter
        Dim cb As OleDbCommandBuilder
        Dim ds1 As DataSet = New DataSet
        Dim ds2 As DataSet = New DataSet
        Dim cmdtxt, cmdtxt2 As String

        cmdtxt = "Select * from EFFECTS"
        cmdtxt2 = "Select * from EFFECTS"
        ' The source adapter's connection is opened only inside the Try below, which closes both
        ' on failure.
        da2 = New OleDbDataAdapter(cmdtxt, conacc)
        cmd = New OleDbCommand(cmdtxt2, conacc2)
        da = New OleDbDataAdapter(cmd)
        cb = New OleDbCommandBuilder(da)
        Try
            da.InsertCommand = cb.GetInsertCommand()
            da.DeleteCommand = cb.GetDeleteCommand()
            da.UpdateCommand = cb.GetUpdateCommand()
        Catch
            MsgBox("Error in creating the command:" & Err.Description)
        End Try
        Try
            conacc.Open()
            da2.Fill(ds1)
            da.Fill(ds2)
        Catch
            MsgBox("PASSO 2:" & Err.Description)
            conacc.Close()
            conacc2.Close()
            Return False
        End Try
        Dim x As Integer
        Dim dr As DataRow
        Dim dc As DataColumn

        ' Unlike export, no column is skipped and no EffectId is numbered; every source column is
        ' tried by name.
        For x = 0 To ds1.Tables(0).Rows.Count - 1

            dr = ds2.Tables(0).NewRow

            For Each dc In ds1.Tables(0).Columns
                Try

                    Select Case dc.ColumnName
                        Case "DUR"
                            ' Unpacks seconds*100+frames back to milliseconds at 1000/30 ms per
                            ' frame. 215 gives 2000+Round(500)=2500, which round-trips, but 1050
                            ' exports as 101 and comes back as 1000+Round(33.3)=1033.
                            Dim s As Integer = ds1.Tables(0).Rows(x)(dc.ColumnName)
                            Dim res1, res2 As Integer
                            res1 = s \ 100
                            res2 = s Mod 100
                            dr(dc.ColumnName) = CInt(res1 * 1000 + Math.Round(res2 * 33.333333333333336))
                        Case "PFT"
                            ' PFT is multiplied by 100, undoing export's integer division only up
                            ' to the lost remainder: 250 exports as 2 and returns as 200.
                            dr(dc.ColumnName) = ds1.Tables(0).Rows(x)(dc.ColumnName) * 100
                        Case Else
                            dr(dc.ColumnName) = ds1.Tables(0).Rows(x)(dc.ColumnName)

                    End Select

                Catch
                    ' The renames, compared in upper case, map the export-layout names back: TYPE
                    ' to EFFECTTYPE and "Effect Description" to EFFECTDESCRIPTION.
                    Select Case UCase(dc.ColumnName)
                        Case "TYPE"
                            dr("EFFECTTYPE") = ds1.Tables(0).Rows(x)("TYPE")
                        Case "EFFECT DESCRIPTION"
                            dr("EFFECTDESCRIPTION") = ds1.Tables(0).Rows(x)("Effect Description")
                    End Select
                End Try
            Next
            ds2.Tables(0).Rows.Add(dr)
        Next
        Dim imported As Boolean = True
        Try
            ' The whole import is sent in one Update. An error is shown and False is returned.
            da.Update(ds2.Tables(0))
        Catch
            MsgBox("PASSO 3:" & Err.Description)
            imported = False
        End Try
        ' Both connections are closed after the Update, whatever its outcome.
        conacc.Close()
        conacc2.Close()
        Return imported

    End Function

End Module
