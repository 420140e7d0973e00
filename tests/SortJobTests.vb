Imports System.Reflection

''' <summary>
''' Effects sort files (.esr): new, open, edit sorts in the sort grid, apply a sort to the Effects
''' Manager through the FS toolbar's sort list, preview a sort's column order.
''' </summary>
Public Class SortJobTests

    ' The sort used throughout: DUR first, ascending; then CAL, descending.
    Private Shared ReadOnly DurUpCalDown As String() = {"DUR", "1", "CAL", "-2"}

    <Fact>
    Public Sub NewSortFileOpensEmptyInTheSortPaneBroughtToFrontWithAnEmptySortList()
        Run(Sub()
                Dim dir = NewFolder()
                Dim page = PageOf(Main.UltraGrid2)
                DirectCast(page.Parent, TabControl).SelectedTab = DirectCast(page.Parent, TabControl).TabPages.Cast(Of TabPage)().First(Function(p) p IsNot page)

                NewSortFile(IO.Path.Combine(dir, "new.esr"))

                Assert.True(IO.File.Exists(IO.Path.Combine(dir, "new.esr")))
                Assert.Same(page, DirectCast(page.Parent, TabControl).SelectedTab)
                Assert.Equal("ID NAME CAL EFFECTTYPE PFT DUR", String.Join(" ", ViewOf(Main.UltraGrid2).Columns.Cast(Of DataGridViewColumn)().Take(6).Select(Function(c) c.Name)))
                Assert.Empty(SortRows())
                Assert.True(Main.UltraToolbarsManager1.Toolbars("FSToolbar").Visible)
                Assert.Empty(SortNames())
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenSortFileShowsItsSortsInTheGridAndTheirNamesInTheSortList()
        ' In the shown window, with the sort grid's pane dragged short.
        Run(Sub() Shown(Sub()
                            Dim dir = NewFolder()
                            Dim file = IO.Path.Combine(dir, "show.esr")
                            NewSortFile(file)
                            ShortenArea(Main.UltraGrid2)
                            AddSort("Dur up cal down", DurUpCalDown)
                            AddSort("None")
                            NewSortFile(IO.Path.Combine(dir, "other.esr"))

                            OpenSortFile(file)

                            Assert.Equal({"Dur up cal down CAL=-2 DUR=1", "None"}, SortRows())
                            Assert.Equal({"Dur up cal down", "None"}, SortNames())
                            Assert.True(Main.UltraToolbarsManager1.Toolbars("FSToolbar").Visible)
                        End Sub))
    End Sub

    <Fact>
    Public Sub NewSortFileOverAnExistingOneReplacesIt()
        Run(Sub()
                Dim file = IO.Path.Combine(NewFolder(), "show.esr")
                NewSortFile(file)
                AddSort("Old", DurUpCalDown)
                Dialogs.Reset()
                Dialogs.GiveFile(file)
                Dialogs.Press("Yes")
                ClickTool("MnuFXGEMSortNew")
                Assert.Contains(Dialogs.Seen, Function(m) m.Contains("already exists"))

                Assert.Empty(SortRows())
                OpenSortFile(file)
                Assert.Empty(SortRows())
            End Sub)
    End Sub

    <Fact>
    Public Sub SortsAddedChangedAndDeletedInTheGridAreInTheFileWhenReopened()
        Run(Sub()
                Dim file = IO.Path.Combine(NewFolder(), "show.esr")
                NewSortFile(file)
                AddSort("Kept")
                Assert.Equal({"Kept"}, SortRows())
                AddSort("Dropped", "PFT", "1")
                TypeCell(Main.UltraGrid2, RowNamed("Kept"), "DUR", "-1")
                Dim v = ViewOf(Main.UltraGrid2)
                v.CurrentCell = v.Rows(RowNamed("Dropped")).Cells("NAME")
                PressKey(Main.UltraGrid2, Keys.Delete)
                MoveToAddRow()

                OpenSortFile(file)
                Assert.Equal({"Kept DUR=-1"}, SortRows())
            End Sub)
    End Sub

    <Fact>
    Public Sub MovingOnFromASortWithoutANameIsRefused()
        Run(Sub()
                NewSortFile(IO.Path.Combine(NewFolder(), "show.esr"))
                AddSort("Nameless", DurUpCalDown)
                Dim row = RowNamed("Nameless")
                TypeCell(Main.UltraGrid2, row, "NAME", "")
                Dialogs.Reset()

                PressKey(Main.UltraGrid2, Keys.Down)

                Assert.Equal({"FXGEN: Please enter a name for this column."}, Dialogs.Seen)
                Dim v = ViewOf(Main.UltraGrid2)
                Assert.Equal("NAME", v.Columns(v.CurrentCell.ColumnIndex).Name)
                Assert.True(v.IsCurrentCellInEditMode)
            End Sub)
    End Sub

    <Fact>
    Public Sub ArrowKeysInAnEmptySortGridAskForNoName()
        ' In the shown window: the add-row is current, then no row is.
        Run(Sub() Shown(Sub()
                            NewSortFile(IO.Path.Combine(NewFolder(), "empty.esr"))
                            Dialogs.Reset()
                            PressKey(Main.UltraGrid2, Keys.Down)
                            ViewOf(Main.UltraGrid2).CurrentCell = Nothing
                            PressKey(Main.UltraGrid2, Keys.Up)
                            Assert.Empty(Dialogs.Seen)
                        End Sub))
    End Sub

    <Fact>
    Public Sub ChoosingASortInTheSortListSortsTheEffectsManagerByItsRankedColumns()
        Run(Sub()
                Dim dir = NewFolder()
                NewEffectsManager(dir)
                Dim file = IO.Path.Combine(dir, "show.esr")
                NewSortFile(file)
                AddSort("Dur up cal down", DurUpCalDown)
                AddSort("None")
                OpenSortFile(file)

                ChooseSort("Dur up cal down")
                Assert.Equal("C B A D", EffectsOrder())

                ChooseSort("None")
                Assert.Equal("A B C D", EffectsOrder())
            End Sub)
    End Sub

    <Fact>
    Public Sub ActivatingASortShowsItsRankedColumnsFirstInRankOrder()
        Run(Sub()
                NewSortFile(IO.Path.Combine(NewFolder(), "show.esr"))
                AddSort("Dur up cal down", DurUpCalDown)
                AddSort("None")
                Dim v = ViewOf(Main.UltraGrid2)
                v.CurrentCell = v.Rows(RowNamed("None")).Cells("NAME")

                v.CurrentCell = v.Rows(RowNamed("Dur up cal down")).Cells("NAME")
                Assert.Equal("ID NAME DUR CAL", HeaderOrder(4))

                ' The add-row has no sort to preview and leaves the columns as they are.
                MoveToAddRow()
                Assert.Equal("ID NAME DUR CAL", HeaderOrder(4))
            End Sub)
    End Sub

    ' ---- user steps ----

    Private Shared Sub NewSortFile(file As String)
        Dialogs.GiveFile(file)
        ClickTool("MnuFXGEMSortNew")
        Pump()
    End Sub

    Private Shared Sub OpenSortFile(file As String)
        Dialogs.GiveFile(file)
        ClickTool("MnuFXGEMSortOpen")
        Pump()
    End Sub

    ' A new Effects Manager with four effects typed into its add-row: A (CAL 100, DUR 300),
    ' B (150, 300), C (100, 200), D (150, 500).
    Private Shared Sub NewEffectsManager(dir As String)
        Dialogs.GiveFile(IO.Path.Combine(dir, "show.efx"))
        ClickTool("MnuFXGEMNew")
        Pump()
        Dim v = ViewOf(Main.UltraGrid1)
        For Each effect In {"A 100 300", "B 150 300", "C 100 200", "D 150 500"}
            Dim f = effect.Split(" "c)
            TypeCell(Main.UltraGrid1, 1, "EFFECTDESCRIPTION", f(0))
            Pump()
            ' The new effect's row, wherever it is shown (committed when first left, it moves down).
            Dim row = Function() v.Rows.Cast(Of DataGridViewRow)().First(Function(g) CStr(g.Cells("EFFECTDESCRIPTION").Value) = f(0)).Index
            TypeCell(Main.UltraGrid1, row(), "CAL", f(1))
            TypeCell(Main.UltraGrid1, row(), "DUR", f(2))
        Next
        Dialogs.Reset()
    End Sub

    ' Types the name into the sort grid's add-row, then the ranks (column, value, ...) into the
    ' new sort, and moves on to the add-row.
    Private Shared Sub AddSort(name As String, ParamArray ranks As String())
        TypeCell(Main.UltraGrid2, 0, "NAME", name)
        Pump()
        For i = 0 To ranks.Length - 1 Step 2
            TypeCell(Main.UltraGrid2, RowNamed(name), ranks(i), ranks(i + 1))
        Next
        MoveToAddRow()
    End Sub

    Private Shared Sub MoveToAddRow()
        Dim v = ViewOf(Main.UltraGrid2)
        v.CurrentCell = v.Rows(0).Cells("NAME")
        Pump()
    End Sub

    ' Opens the sort list, picks the name and closes the list.
    Private Shared Sub ChooseSort(name As String)
        Dim combo = SortCombo()
        combo.ComboBox.DroppedDown = True
        combo.SelectedItem = name
        combo.ComboBox.DroppedDown = False
        Pump()
    End Sub

    ' The names the sort list shows when opened.
    Private Shared Function SortNames() As String()
        Dim combo = SortCombo()
        combo.ComboBox.DroppedDown = True
        Dim names = combo.Items.Cast(Of String)().ToArray()
        combo.ComboBox.DroppedDown = False
        Pump()
        Return names
    End Function

    Private Shared Function SortCombo() As ToolStripComboBox
        Return Main.Controls.OfType(Of ToolStrip)().SelectMany(Function(t) t.Items.OfType(Of ToolStripComboBox)()).First(Function(c) c.Name = "SortCombo")
    End Function

    ' Types text into a cell as the user does: the cell becomes current, its editor opens, the
    ' text is typed and the edit ends.
    Private Shared Sub TypeCell(grid As Control, viewRow As Integer, column As String, text As String)
        Dim v = ViewOf(grid)
        v.CurrentCell = v.Rows(viewRow).Cells(column)
        v.BeginEdit(True)
        v.EditingControl.Text = text
        v.EndEdit()
    End Sub

    ' A key pressed in the grid: the view's key handling, which raises the grid's KeyDown first.
    Private Shared Sub PressKey(grid As Control, key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ViewOf(grid), {New KeyEventArgs(key)})
        Pump()
    End Sub

    ' ---- what the user sees ----

    Private Shared Function ViewOf(grid As Control) As DataGridView
        Return grid.Controls.OfType(Of DataGridView)().First()
    End Function

    Private Shared Function DataRowsOf(grid As Control) As IEnumerable(Of DataGridViewRow)
        Return ViewOf(grid).Rows.Cast(Of DataGridViewRow)().Where(Function(g) TypeOf g.Tag Is DataRow)
    End Function

    Private Shared Function RowNamed(name As String) As Integer
        Return DataRowsOf(Main.UltraGrid2).First(Function(g) CStr(g.Cells("NAME").Value) = name).Index
    End Function

    ' Each sort as "NAME COLUMN=rank ..." with its non-zero ranks, in column order.
    Private Shared Function SortRows() As String()
        Return DataRowsOf(Main.UltraGrid2).Select(
            Function(g) String.Join(" ", {CStr(g.Cells("NAME").Value)}.Concat(
                g.Cells.Cast(Of DataGridViewCell)().Skip(2).Where(Function(c) CStr(c.Value) <> "0").
                    Select(Function(c) g.DataGridView.Columns(c.ColumnIndex).Name & "=" & CStr(c.Value))))).ToArray()
    End Function

    Private Shared Function EffectsOrder() As String
        Return String.Join(" ", DataRowsOf(Main.UltraGrid1).Select(Function(g) CStr(g.Cells("EFFECTDESCRIPTION").Value)))
    End Function

    Private Shared Function HeaderOrder(count As Integer) As String
        Return String.Join(" ", ViewOf(Main.UltraGrid2).Columns.Cast(Of DataGridViewColumn)().
            OrderBy(Function(c) c.DisplayIndex).Take(count).Select(Function(c) c.Name))
    End Function

    Private Shared Function PageOf(c As Control) As TabPage
        Do Until TypeOf c Is TabPage
            c = c.Parent
        Loop
        Return DirectCast(c, TabPage)
    End Function

End Class
