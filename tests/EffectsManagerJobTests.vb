' These tests drive the Effects Manager part of the main form the way a user would: through its
' toolbar tools, its grid and its dialogs. They check what ends up in the bound DataTable, in
' files on disk, on the clipboard and in the messages shown. The helpers at the top reach the
' grid's inner DataGridView, type into cells and press keys, so each test follows a user path:
' make or open an .efx, add rows through the add-row, then use a tool. Answers to dialogs are
' queued with Dialogs before the click that shows them, in the order the program asks.
' Dialogs.Seen gathers the message texts for the checks. Each test body runs inside Run.
Imports System.Data.Common
Imports System.IO
Imports System.Reflection
Imports FXGEN

Public Class EffectsManagerJobTests

    Private Shared ReadOnly Property View As DataGridView
        Get
            ' The Infragistics grid's first child control is cast to a DataGridView. Current cell,
            ' selection and row lookups all go through it, and the cast throws if that child is of
            ' another type.
            Return DirectCast(Main.UltraGrid1.Controls(0), DataGridView)
        End Get
    End Property

    Private Shared ReadOnly Property Rows As DataRowCollection
        Get
            ' Read fresh on each use, because opening or creating a file can bind a new table to
            ' globals.gridDataTable. A DataRow kept from before that is then no longer in this
            ' collection.
            Return globals.gridDataTable.Rows
        End Get
    End Property

    ' A new Effects Manager in a new folder, made through the program's New tool.
    Private Shared Function NewEM() As String
        ' NewFolder gives each file its own folder, so the file name em.efx can be the same in
        ' every test.
        Dim file = IO.Path.Combine(NewFolder(), "em.efx")
        Dialogs.GiveFile(file)
        ClickTool("MnuFXGEMNew")
        Return file
    End Function

    Private Shared Sub OpenEM(file As String)
        Dialogs.GiveFile(file)
        ClickTool("MnuFXGEMOpen")
    End Sub

    Private Shared Function ViewRow(r As DataRow) As DataGridViewRow
        ' The match is by reference on the row's Tag. First throws if no view row carries that
        ' DataRow, for example after the row was deleted or a reopened file replaced the table.
        Return View.Rows.Cast(Of DataGridViewRow)().First(Function(g) g.Tag Is r)
    End Function

    ' Types a value into a cell as the user does: the cell becomes current, enters edit mode, takes
    ' the text, and leaves edit mode.
    Private Shared Sub TypeInto(g As DataGridViewRow, column As String, text As String)
        ' The cell is made current first so that EnterEditMode acts on it. EditingControl exists
        ' only while edit mode is on, so the three steps must keep this order.
        View.CurrentCell = g.Cells(View.Columns(column).Index)
        Main.UltraGrid1.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
        View.EditingControl.Text = text
        Main.UltraGrid1.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
    End Sub

    ' A key pressed in the grid: it reaches the grid's KeyDown first, as the view passes it on.
    Private Shared Sub Press(key As Keys)
        ' Both methods are protected on DataGridView, so they are reached by reflection.
        ' ProcessCmdKey gets an empty Message and only the key data matters. OnKeyDown then raises
        ' KeyDown with the same key.
        GetType(DataGridView).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(View, {New Message(), key})
        GetType(DataGridView).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(View, {New KeyEventArgs(key)})
        Pump()
    End Sub

    ' Types a new row into the add-row and presses Enter; returns the new DataRow.
    Private Shared Function AddRow(column As String, text As String) As DataRow
        ' The helpers treat view row 1 as the add-row. Row 0 takes text that narrows the rows
        ' shown, as the fill-down test shows.
        TypeInto(View.Rows(1), column, text)
        Press(Keys.Enter)
        ' The new DataRow is taken as the table's last row, so this relies on Enter appending the
        ' committed row at the end.
        Return Rows(Rows.Count - 1)
    End Function

    Private Shared Function Cells(r As DataRow, ParamArray columns As String()) As String
        ' Values are joined with "|", and Convert.ToString turns DBNull into "". A row with
        ' EFFECTTYPE Comet and CAL 75 gives "Comet|75", and an empty CAL gives "Comet|".
        Return String.Join("|", columns.Select(Function(c) Convert.ToString(r(c))))
    End Function

    Private Shared Sub NewLibraryWithEffect()
        ' The private flag libraryIsModified is read by reflection. When it is set, a "No" is
        ' queued before New Library is clicked, so a question about the changed library is
        ' declined and the test can go on.
        If CBool(GetType(frm_Main).GetField("libraryIsModified", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main)) Then Dialogs.Press("No")
        ClickTool("MnuFXGNewLibrary")
        ClickTool("MnuCTFXGNewEffect")
    End Sub

    <Fact>
    Public Sub NewEffectsManagerOpensAnEmptyGridWithItsLayout()
        Run(Sub()
                Dim file = NewEM()
                Assert.True(IO.File.Exists(file))
                ' The grid must be bound to the very table in globals, since the other tests read
                ' rows through globals.gridDataTable.
                Assert.Same(globals.gridDataTable, Main.UltraGrid1.DataSource)
                Assert.Equal(0, Rows.Count)
                Dim band = Main.UltraGrid1.DisplayLayout.Bands(0)
                Assert.True(band.Columns("CAMERA").Hidden)
                Assert.Equal(0, band.Columns("CAL").DefaultCellValue)
                Assert.False(Main.UltraDockManager1.ControlPanes("EffectsManager").Closed)
                ' The identity command has to run on the new file's own connection.
                Assert.Same(globals.EffectManagerfile.connection, globals.cmdGetIdentity.Connection)
            End Sub)
    End Sub

    <Fact>
    Public Sub EditedAddedAndDeletedRowsAreInTheFileWhenReopened()
        Run(Sub()
                Dialogs.Reset()
                Dim file = NewEM()
                ' Two rows are added so that one can be edited and the other deleted. The reopened
                ' file must show the edit and must not show the deletion.
                Dim comet = AddRow("EFFECTTYPE", "Comet")
                Dim gone = AddRow("EFFECTTYPE", "Gone")
                TypeInto(ViewRow(comet), "CAL", "75")
                ' Column 1 of the row to delete is made current so that Delete acts on that row.
                View.CurrentCell = ViewRow(gone).Cells(1)
                Press(Keys.Delete)
                ' The last edit, a row still in the add-row, is written when another file opens.
                TypeInto(View.Rows(1), "EFFECTTYPE", "Last")
                ' Reopening the same file reloads it from disk. The rows then show what was
                ' written, and no message must appear on the way.
                OpenEM(file)
                Assert.Empty(Dialogs.Seen)
                ' "Last|0" shows that a row committed only by the file switch also gets CAL's
                ' default value of 0.
                Assert.Equal({"Comet|75", "Last|0"}, Rows.Cast(Of DataRow)().Select(Function(r) Cells(r, "EFFECTTYPE", "CAL")))
            End Sub)
    End Sub

    <Fact>
    Public Sub OpeningAnotherFileInTheShownWindowShowsItsRowsEvenInAShortPane()
        Run(Sub() Shown(Sub()
                            ' The first file gets two rows and the second gets three. After the
                            ' switch, exactly the first file's two rows must be bound, and the
                            ' grid must stay visible in the shortened area.
                            Dim other = NewEM()
                            AddRow("EFFECTTYPE", "Other")
                            AddRow("EFFECTTYPE", "Last")
                            NewEM()
                            For Each name In {"A", "B", "C"}
                                AddRow("EFFECTTYPE", name)
                            Next
                            ShortenArea(Main.UltraGrid1)
                            Dialogs.Reset()
                            OpenEM(other)
                            Assert.Empty(Dialogs.Seen)
                            Assert.Equal({"Other", "Last"}, Rows.Cast(Of DataRow)().Select(Function(r) Cells(r, "EFFECTTYPE")))
                            Assert.True(Main.UltraGrid1.Visible)
                        End Sub))
    End Sub

    ' A connection to a database file through the program's own Jet connection.
    Private Shared Function Connect(file As String) As DbConnection
        ' The database type passed decides how the connection is made. The caller owns the
        ' returned connection and disposes it with Using.
        Return DirectCast(New DataBasesManagement(file, DataBasesManagement.SD_DatabaseTypes.EFFECTMANAGER).connection, DbConnection)
    End Function

    ' An .efx of Show Director 5 (no FILEINFO), with one effect, made by the program's 5.10 export layout.
    Private Shared Function OldEM() As String
        Dim file = IO.Path.Combine(NewFolder(), "old.efx")
        ' The file gets the older table layout. Its Effects table has the columns used in the
        ' INSERT below.
        DbManagement.createEffectsDatabase510(file)
        Using conn = Connect(file)
            conn.Open()
            Dim cmd = conn.CreateCommand()
            cmd.CommandText = "INSERT INTO Effects (EffectId, CAL, TYPE, PFT, DUR, EffectDescription) VALUES (?, ?, ?, ?, ?, ?)"
            ' Parameters are added in the order of the placeholders: EffectId 0, CAL 100, TYPE
            ' Peony, PFT 5, DUR 215, and the description. The final conversion check shows PFT 5
            ' read back as 500 and DUR 215 as 2500.
            For Each v In New Object() {0, 100, "Peony", 5, 215, "Red peony"}
                Dim p = cmd.CreateParameter()
                p.Value = v
                cmd.Parameters.Add(p)
            Next
            cmd.ExecuteNonQuery()
        End Using
        Return file
    End Function

    <Fact>
    Public Sub OpeningAnOlderFileAsksToConvertItRefusesItselfAndOpensTheConversion()
        Run(Sub()
                Dim current = NewEM()
                Dim shown = globals.gridDataTable
                Dim old = OldEM()
                Dim converted = IO.Path.Combine(NewFolder(), "new.efx")
                Dialogs.Reset()
                ' First open: the answers decline the conversion, so nothing changes.
                Dialogs.GiveFile(old) : Dialogs.Press("OK") : Dialogs.Press("No")
                ClickTool("MnuFXGEMOpen")
                ' Second open: the old file itself is given as the conversion target. This brings
                ' up the refusal message, and the shown table must stay the same object.
                Dialogs.GiveFile(old) : Dialogs.Press("OK") : Dialogs.Press("Yes") : Dialogs.GiveFile(old) : Dialogs.Press("Yes") : Dialogs.Press("OK")
                ClickTool("MnuFXGEMOpen")
                Assert.Same(shown, globals.gridDataTable)
                ' Third open: a fresh file name is given, so the conversion is written there and
                ' then opened.
                Dialogs.GiveFile(old) : Dialogs.Press("OK") : Dialogs.Press("Yes") : Dialogs.GiveFile(converted)
                ClickTool("MnuFXGEMOpen")
                Assert.Contains("Obsolete file warning: The Selected Effects Manager is from show Director 5." & vbCr & "Do you want to convert it now ?" & vbCr & vbCr & "If you choose yes, you will be prompted for a new filename", Dialogs.Seen)
                Assert.Contains("FXGEN: Impossible to convert a file on itlself. please Select a different filename", Dialogs.Seen)
                ' The grid's Text carries the path of the opened file, so this shows that the
                ' converted file is the one displayed.
                Assert.Equal(converted, Main.UltraGrid1.Text)
                Assert.Equal("Peony|100|500|2500|Red peony", Cells(Rows(0), "EFFECTTYPE", "CAL", "PFT", "DUR", "EFFECTDESCRIPTION"))
            End Sub)
    End Sub

    ' Another program writing to a file: it waits a second at most for the locks held on it.
    Private Shared Sub WriteFromOutside(file As String)
        ' A separate SQLite connection stands in for another program. With CommandTimeout at 1, a
        ' lock left on the file makes the UPDATE throw instead of waiting, so the call passing
        ' proves the file is free.
        Using conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & file)
            conn.Open()
            Dim cmd = conn.CreateCommand()
            cmd.CommandTimeout = 1
            ' Changing VERSION in FILEINFO turns the file into one of another version. Opening it
            ' later asks whether to convert it.
            cmd.CommandText = "UPDATE FILEINFO SET VERSION = '1.3'"
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub OpeningAFileOfAnotherVersionOrNoDatabaseLeavesItUnlockedAndTheShownFileInPlace()
        Run(Sub()
                Dim other = NewEM()
                ' This first write also proves that NewEM left no lock on the file once a second
                ' file was made.
                WriteFromOutside(other)
                NewEM()
                Dim shown = globals.gridDataTable
                Dim text = IO.Path.Combine(NewFolder(), "text.efx")
                ' Plain text with no database inside gives the "no database" case.
                IO.File.WriteAllText(text, "Peony, Willow")
                Dialogs.Reset()
                ' Not converted: the file is left free for others.
                Dialogs.GiveFile(other) : Dialogs.Press("No")
                ClickTool("MnuFXGEMOpen")
                ' This succeeds only if the declined open closed its connection to the file.
                WriteFromOutside(other)
                ' No database: said so, and a conversion fails with its message.
                Dialogs.GiveFile(text) : Dialogs.Press("OK") : Dialogs.Press("No")
                ClickTool("MnuFXGEMOpen")
                Dialogs.GiveFile(text) : Dialogs.Press("OK") : Dialogs.Press("Yes") : Dialogs.GiveFile(IO.Path.Combine(NewFolder(), "new.efx")) : Dialogs.Press("OK")
                ClickTool("MnuFXGEMOpen")
                Assert.Same(shown, globals.gridDataTable)
                ' One message comes from each of the two opens of the text file. The last message
                ' seen is the failed conversion's.
                Assert.Equal(2, Dialogs.Seen.Where(Function(m) m = "ERROR: infalid file format").Count())
                Assert.StartsWith("FXGEN: PASSO 2:", Dialogs.Seen.Last())
            End Sub)
    End Sub

    <Fact>
    Public Sub AssignFillsTheActiveRowFromTheOpenEffectAndCopyPutsItsReferenceOnTheClipboard()
        Run(Sub()
                NewLibraryWithEffect()
                Dim name = globals.currentEffect.Name
                Dim file = NewEM()
                Dim row = AddRow("REF", "A1")
                ' The add-row is made current, and assigning there must leave the real row's
                ' VISUALREFERENCE empty.
                View.CurrentCell = View.Rows(1).Cells(1)
                ClickTool("MnuFXGEMAssign")
                Assert.Equal("", Cells(row, "VISUALREFERENCE"))
                View.CurrentCell = ViewRow(row).Cells(1)
                ClickTool("MnuFXGEMAssign")
                ClickTool("MnuFXGEMCopyToClipboard")
                ' The expected reference is built from the open effect's name and its color
                ' string, with two zero fields after them.
                Dim reference = "shoot(" & name & "*" & CheckControls.reBuildColorString(globals.currentEffect) & "*0*0)"
                Assert.Equal(reference, Clipboard.GetText())
                OpenEM(file)
                ' After reopening, the assigned row also holds the effect's name as EFFECTTYPE,
                ' along with the CAL and DUR values that Assign wrote.
                Assert.Equal(reference & "|" & name & "|150|2000", Cells(Rows(0), "VISUALREFERENCE", "EFFECTTYPE", "CAL", "DUR"))
            End Sub)
    End Sub

    <Fact>
    Public Sub FillDownCopiesTheFirstSelectedRowOrTheOneRowIntoTheRowsNotFilteredOut()
        Run(Sub()
                NewEM()
                ' Names are chosen so that a filter of "A" keeps A, Ad and (after the first fill)
                ' B, and leaves out Cx.
                Dim a = AddRow("EFFECTTYPE", "A")
                Dim b = AddRow("EFFECTTYPE", "B")
                Dim c = AddRow("EFFECTTYPE", "Cx")
                Dim d = AddRow("EFFECTTYPE", "Ad")
                TypeInto(ViewRow(a), "CAL", "50")
                View.ClearSelection()
                ViewRow(a).Selected = True
                ViewRow(b).Selected = True
                ' With two rows selected, the first selected row's values go into the other
                ' selected one. Cx is not selected, so it keeps CAL 0.
                ClickTool("MnuFXGEMFilldown")
                Assert.Equal("A|50", Cells(b, "EFFECTTYPE", "CAL"))
                Assert.Equal("Cx|0", Cells(c, "EFFECTTYPE", "CAL"))
                TypeInto(View.Rows(0), "EFFECTTYPE", "A")
                ' Pump lets the text typed in row 0 take effect before the next steps.
                Pump()
                TypeInto(ViewRow(a), "CAL", "60")
                View.ClearSelection()
                ViewRow(a).Selected = True
                ' A single-row fill down asks a question, so a "Yes" is queued before each one.
                ' The two-row fill above needed none.
                Dialogs.Press("Yes")
                ClickTool("MnuFXGEMFilldown")
                ' Only rows still shown after the filter are filled. Cx is filtered out and keeps
                ' CAL 0.
                Assert.Equal("A|60", Cells(b, "EFFECTTYPE", "CAL"))
                Assert.Equal("Cx|0", Cells(c, "EFFECTTYPE", "CAL"))
                ' From a row (or a cell) in the middle, only the rows below take its values.
                TypeInto(ViewRow(b), "CAL", "80")
                View.ClearSelection()
                ViewRow(b).Selected = True
                Dialogs.Press("Yes")
                ClickTool("MnuFXGEMFilldown")
                Assert.Equal({"A|60", "A|80"}, {Cells(a, "EFFECTTYPE", "CAL"), Cells(d, "EFFECTTYPE", "CAL")})
                TypeInto(ViewRow(b), "CAL", "90")
                View.ClearSelection()
                ' Only the CAL cell is selected, so only CAL moves down. Row d keeps EFFECTTYPE A
                ' from the earlier fill and takes CAL 90, while row a above stays at 60.
                ViewRow(b).Cells(View.Columns("CAL").Index).Selected = True
                Dialogs.Press("Yes")
                ClickTool("MnuFXGEMFilldown")
                Assert.Equal({"60", "90"}, {Cells(a, "CAL"), Cells(d, "CAL")})
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsWritesACopyOfTheOpenFileWithWhatTheGridShows()
        Run(Sub()
                NewLibraryWithEffect()
                NewEM()
                Dim row = AddRow("REF", "Kept")
                View.CurrentCell = ViewRow(row).Cells(1)
                ' Assign fills the row from the open effect, so the copy should hold both the
                ' typed REF and the effect's name.
                ClickTool("MnuFXGEMAssign")
                Dim copy = IO.Path.Combine(NewFolder(), "copy.efx")
                Dialogs.GiveFile(copy)
                ClickTool("MnuFXGEMSaveAs")
                OpenEM(copy)
                ' Reopening the copy proves that Save As wrote the grid's edits and not only the
                ' file as last saved.
                Assert.Equal("Kept|" & globals.currentEffect.Name, Cells(Rows(0), "REF", "EFFECTTYPE"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ExportToExcelWritesTheGridOrSaysThereIsNoEffectsManager()
        Run(Sub()
                Dialogs.Reset()
                ' As at start-up, no Effects Manager is bound.
                Main.UltraGrid1.DataSource = Nothing
                ClickTool("MnuFXGEMExportExcel")
                Assert.Equal({"ERROR: Unable to find a valid Effects Manager to Export"}, Dialogs.Seen)
                NewEM()
                AddRow("EFFECTTYPE", "Willow")
                Dim xls = IO.Path.Combine(NewFolder(), "em.xls")
                Dialogs.GiveFile(xls)
                ClickTool("MnuFXGEMExportExcel")
                Dim text = IO.File.ReadAllText(xls)
                ' The export is read back as text. Column names and values appear as element
                ' content between ">" and "<", and the hidden CAMERA column must not be written.
                Assert.Contains(">EFFECTTYPE<", text)
                Assert.Contains(">Willow<", text)
                Assert.DoesNotContain(">CAMERA<", text)
            End Sub)
    End Sub

    ' The Effects table of a file in the Show Director format, in EffectId order.
    Private Shared Function Effects510(file As String) As DataTable
        Dim t As New DataTable
        Using conn = Connect(file)
            conn.Open()
            Dim cmd = conn.CreateCommand()
            ' ORDER BY EffectId makes Rows(0) the effect with the lowest id. DataTable.Load fills
            ' the columns from the reader's schema.
            cmd.CommandText = "SELECT * FROM Effects ORDER BY EffectId"
            t.Load(cmd.ExecuteReader())
        End Using
        Return t
    End Function

    <Fact>
    Public Sub ExportFor510WritesTheConvertedEffectsThenFailsToStartDbfix()
        Run(Sub()
                NewEM()
                Dim row = AddRow("EFFECTTYPE", "Comet")
                ' The row has DUR 2500 and PFT 700, which the export writes as DUR 215 and PFT 7.
                TypeInto(ViewRow(row), "DUR", "2500")
                TypeInto(ViewRow(row), "PFT", "700")
                ' The user leaves the row, which commits its last edit.
                View.CurrentCell = View.Rows(1).Cells(1)
                Dim out = IO.Path.Combine(NewFolder(), "sd5.efx")
                Dialogs.Reset()
                Dialogs.GiveFile(out)
                ClickTool("MnuFXGEMExport505")
                ' Exactly one message appears, the failure to start dbfix. The effects are already
                ' written before it, as the file check below shows.
                Assert.Single(Dialogs.Seen)
                Assert.StartsWith("Error: ", Dialogs.Seen(0))
                Assert.Equal("0|Comet|215|7", Cells(Effects510(out).Rows(0), "EffectId", "TYPE", "DUR", "PFT"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ExportFor510SaysSoWhenAnEffectDoesNotFitItsLayout()
        Run(Sub()
                NewEM()
                ' TYPE holds 36 characters in the Show Director layout.
                AddRow("EFFECTTYPE", "Red peony with a crackling gold willow tail")
                View.CurrentCell = View.Rows(1).Cells(1)
                Dialogs.Reset()
                Dialogs.GiveFile(IO.Path.Combine(NewFolder(), "sd5.efx"))
                ClickTool("MnuFXGEMExport505")
                ' The first of the two messages comes from the writing step that fails on the long
                ' TYPE.
                Assert.Equal(2, Dialogs.Seen.Count)
                Assert.StartsWith("FXGEN: PASSO 3:", Dialogs.Seen(0))
            End Sub)
    End Sub

    ' Sets the dialog's fields, then clicks Create once the answer is done, so its messages are
    ' answered in turn.
    Private Shared Sub CreateFromLibrary(fill As Action(Of frm_EmFromLibrary))
        ' The handler fills the fields, then posts the click with BeginInvoke. Create therefore
        ' runs after the handler returns, and its messages can be answered by answers queued in
        ' the test.
        Dialogs.Handle(Function(f)
                           Dim d = DirectCast(f, frm_EmFromLibrary)
                           fill(d)
                           d.BeginInvoke(New MethodInvoker(AddressOf d.btn_create.PerformClick))
                           Return True
                       End Function)
    End Sub

    <Fact>
    Public Sub NewFromLibraryChecksItsFieldsThenWritesARowPerItemCaliberAndDuration()
        Run(Sub()
                NewLibraryWithEffect()
                Dim shell = globals.currentEffect.Name
                ClickTool("MnuCTFXGNewPattern")
                Dim file = IO.Path.Combine(NewFolder(), "lib.efx")
                Dim bar = 0
                Dialogs.Reset()
                ' An empty pattern caliber brings up the invalid-caliber message, which is
                ' answered OK.
                CreateFromLibrary(Sub(d) d.txt_Pcal.Text = "")
                Dialogs.Press("OK")
                CreateFromLibrary(Sub(d)
                                      ' A single aerial duration set against the aerial caliber
                                      ' list brings up the count mismatch message.
                                      d.txt_Pcal.Text = "100"
                                      d.txt_Adur.Text = "2000"
                                  End Sub)
                Dialogs.Press("OK")
                CreateFromLibrary(Sub(d)
                                      ' Aerial calibers and durations pair by position: 50 with
                                      ' 2000 and 75 with 3000. Each pair gives one row under the
                                      ' shell's name.
                                      d.txt_Acal.Text = "50,75" : d.txt_Adur.Text = "2000,3000"
                                      d.txt_Gcal.Text = "20" : d.txt_Gdur.Text = "1000"
                                      d.txt_Pcal.Text = "100" : d.txt_Pdur.Text = "2500"
                                      d.txt_filename.Text = file
                                      d.RadioButton2.Checked = True
                                  End Sub)
                ' The dialog is closed once Create has finished (the fill lets the answers run
                ' while it works); a message Create shows on the way is answered OK.
                Dim tries = 0
                ' closer is declared first so the lambda can refer to itself and register itself
                ' again.
                Dim closer As Func(Of Form, Boolean) = Nothing
                closer = Function(f)
                             Dim d = TryCast(f, frm_EmFromLibrary)
                             tries += 1
                             If d Is Nothing Then
                                 ' a message of Create's
                                 Dialogs.Handle(closer)
                                 Return Dialogs.Click(f, "OK")
                             End If
                             ' As long as Create is still running (button disabled or progress at
                             ' 0), the handler registers itself again and waits for the next form.
                             ' tries stops this after 100 rounds.
                             If tries < 100 AndAlso (Not d.btn_create.Enabled OrElse d.ProgressBar1.Value = 0) Then
                                 Dialogs.Handle(closer)
                                 Return True
                             End If
                             ' The progress value is kept for the check that Create ran to the
                             ' end.
                             bar = d.ProgressBar1.Value
                             f.Close()
                             Return True
                         End Function
                Dialogs.Handle(closer)
                ClickTool("MnuFXGEMNewFromLibrary")
                Assert.Equal({"FXGEN: Invalid Caliber Values", "FXGEN: Calibers and Durations number for Aerial effects doesn't match"}, Dialogs.Seen.Where(Function(m) m.StartsWith("FXGEN:")))
                Assert.Equal(100, bar)
                OpenEM(file)
                ' The rows are the two aerial pairs under the shell's name, then the pattern row.
                ' No row for the ground values 20 and 1000 appears.
                Assert.Equal({shell & "|50|2000", shell & "|75|3000", "PATTERN|100|2500"},
                             Rows.Cast(Of DataRow)().Select(Function(r) Cells(r, "EFFECTTYPE", "CAL", "DUR")))
                ' Create in either format with no file chosen: a message (in the second format,
                ' the retry message), and the button can be pressed again.
                For Each secondFormat In {True, False}
                    ' enabled records the Create button's state when the dialog next comes up
                    ' after the failed attempt.
                    Dim enabled = False
                    Dialogs.Reset()
                    CreateFromLibrary(Sub(d) d.RadioButton2.Checked = secondFormat)
                    Dialogs.Press("OK")
                    Dialogs.Handle(Function(f)
                                       enabled = DirectCast(f, frm_EmFromLibrary).btn_create.Enabled
                                       f.Close()
                                       Return True
                                   End Function)
                    ClickTool("MnuFXGEMNewFromLibrary")
                    ' The second format and the first report a missing file with different
                    ' messages. Exactly one must appear each time.
                    Assert.Single(Dialogs.Seen.Where(Function(m) m.StartsWith(If(secondFormat, "FXGEN: The file is currently in use", "Error: "))))
                    Assert.True(enabled)
                Next
                ' The dialog's own lists in the Show Director format: every pair, each duration
                ' as seconds then frames.
                Dim sd = IO.Path.Combine(NewFolder(), "sd.efx")
                ' The counter is reset so the closer gets its full 100 rounds again for this run.
                tries = 0
                CreateFromLibrary(Sub(d)
                                      d.txt_filename.Text = sd
                                      d.RadioButton1.Checked = True
                                  End Sub)
                Dialogs.Handle(closer)
                ClickTool("MnuFXGEMNewFromLibrary")
                ' Fifteen DUR values are expected, in EffectId order, each in the older format's
                ' duration encoding.
                Assert.Equal({"200", "215", "300", "300", "307", "315", "400", "500", "700", "215", "215", "300", "307", "315", "400"},
                             Effects510(sd).Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r("DUR"))))
            End Sub)
    End Sub

    <Fact>
    Public Sub NewFromLibrarySaysWhatItCouldNotWriteAndWritesTheRest()
        Run(Sub()
                NewLibraryWithEffect()
                ClickTool("MnuCTFXGNewPattern")
                ' The click runs inside the handler, and any exception is kept and thrown again
                ' after ClickTool returns. A failure inside the dialog then fails the test instead
                ' of being lost in the handler.
                Dim create = Sub(fill As Action(Of frm_EmFromLibrary))
                                 Dim failure As Exception = Nothing
                                 Dialogs.Reset()
                                 Dialogs.Handle(Function(f)
                                                    Dim d = DirectCast(f, frm_EmFromLibrary)
                                                    fill(d)
                                                    Try
                                                        d.btn_create.PerformClick()
                                                    Catch ex As Exception
                                                        failure = ex
                                                    End Try
                                                    d.Close()
                                                    Return True
                                                End Function)
                                 ClickTool("MnuFXGEMNewFromLibrary")
                                 If failure IsNot Nothing Then Throw failure
                             End Sub
                ' A pattern duration left out: the other rows are written.
                Dim file = IO.Path.Combine(NewFolder(), "lib.efx")
                create(Sub(d)
                           ' The second pattern caliber, 125, has an empty duration after the
                           ' comma. It brings up one step-3 message, and the rows before it are
                           ' still written.
                           d.txt_Pcal.Text = "100,125" : d.txt_Pdur.Text = "2500,"
                           d.txt_filename.Text = file
                           d.RadioButton2.Checked = True
                       End Sub)
                Assert.Single(Dialogs.Seen, Function(m) m.StartsWith("FXGEN: step 3:"))
                OpenEM(file)
                Dim written = Rows.Cast(Of DataRow)().Select(Function(r) Cells(r, "EFFECTTYPE", "CAL", "DUR"))
                ' The first aerial row comes from the dialog's own lists. The last row is the
                ' pattern at 100 with 2500, so nothing is written for 125.
                Assert.Equal({globals.currentEffect.Name & "|50|2000", "PATTERN|100|2500"}, {written.First(), written.Last()})
                ' A description longer than the 128 characters of the Show Director layout.
                globals.currentEffect.Description = New String("d"c, 129)
                create(Sub(d)
                           d.txt_filename.Text = IO.Path.Combine(NewFolder(), "sd.efx")
                           d.RadioButton1.Checked = True
                       End Sub)
                Assert.Single(Dialogs.Seen, Function(m) m.StartsWith("FXGEN: step 3:"))
            End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickTestsTheVisualReferenceOrShowsAMissingLinkedFile()
        Run(Sub()
                NewLibraryWithEffect()
                NewEM()
                Dim row = AddRow("VISUALREFERENCE", "shoot(Comet*FF0000*0*0)")
                TypeInto(ViewRow(row), "CAL", "100")
                TypeInto(ViewRow(row), "PICTURELINK", IO.Path.Combine(NewFolder(), "none.jpg"))
                ' OnDoubleClick is protected on Control, so it is invoked by reflection on the
                ' grid's DataGridView.
                Dim dbl = GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)
                View.CurrentCell = ViewRow(row).Cells(View.Columns("VISUALREFERENCE").Index)
                dbl.Invoke(View, {EventArgs.Empty})
                Assert.Equal(TestViewerParams.testing.EFFECTSMANAGER, globals.producerFrom)
                ' The private params field of the test viewer is read by reflection. It shows what
                ' the double-click passed on.
                Dim p = DirectCast(GetType(TestViewer.TestViewerControl).GetField("params", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main.TestViewerControl1), TestViewer.PlayerParams)
                ' The reference "shoot(Comet*FF0000*0*0)" gives the name Comet and the color
                ' FF0000. The caliber 100 comes from the row's CAL cell.
                Assert.Equal("Comet|FF0000|100", p.effectName & "|" & p.colorString & "|" & p.caliber)
                ' Edit mode is left before the current cell moves to the picture-link column.
                Main.UltraGrid1.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                Dialogs.Reset()
                View.CurrentCell = ViewRow(row).Cells(View.Columns("PICTURELINK").Index)
                ' none.jpg is in a fresh folder, so the linked file is missing and the error
                ' message is the only one seen.
                dbl.Invoke(View, {EventArgs.Empty})
                Assert.Equal({"ERROR: Unable to find the specified file"}, Dialogs.Seen)
            End Sub)
    End Sub

End Class
