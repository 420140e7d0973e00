' Drives the main window's test viewer, producer window, dock layouts, pane captions, about box
' and web-site tools through toolbar clicks and reflected events. Most tests start from NewEffect,
' which makes a new library holding one effect, types its test caliber, duration and colours into
' the Testing Parameters grid and opens it. Results are read back from the viewer's private params
' and state fields and from the label text of the producer's modal window. Layouts are compared as
' arrangement strings, and the tests that touch the shared default.fxl restore it afterwards and
' check the next start in a separate application domain.
Imports System.IO
Imports System.Reflection
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinStatusBar
Imports G = FXGEN.globals

''' <summary>
''' Test viewer, its controls, producer, layouts, pane captions, about, web sites
''' and user guide.
''' </summary>
Public Class ViewerJobTests

    ' ---- Test (MnuFXGTest, library tree click, Effects Manager row) ----

    <Fact>
    Public Sub TestPlaysTheOpenEffectWithItsTestValuesAndUsedColours()
        Run(Sub()
                NewEffect(200, 3500)
                ClickTool("MnuFXGTest")
                ' Reads the viewer's private params field, so the checks see what the Test tool
                ' handed the player.
                Dim p = ViewerParams()
                Assert.Equal(G.currentEffect.Name, p.effectName)
                Assert.Same(G.currentLibrary, p.effectLibrary)
                Assert.Equal(200.0, p.caliber)
                Assert.Equal(3500, p.duration)
                ' Slot 1 stays zero between two used colours; the zero slots after slot 2 go.
                Assert.Equal("FF0000-000000-0000FF", p.colorString)
                Assert.Equal("Playing", ViewerState())
            End Sub)
    End Sub

    <Fact>
    Public Sub ClickOnALibraryEffectPlaysItsStoredTestValuesAndTheProducerGetsThem()
        Run(Sub()
                NewEffect(200, 3500)
                ' The first effect's name is kept before a second new effect becomes current, so
                ' the click below has to load the first effect's stored test values, not the open
                ' effect's.
                Dim first = G.currentEffect.Name
                ClickTool("MnuCTFXGNewEffect")
                ClickNode(first)
                Dim p = ViewerParams()
                Assert.Equal(first, p.effectName)
                Assert.Equal(200.0, p.caliber)
                Assert.Equal(3500, p.duration)
                Assert.Equal("FF0000-000000-0000FF", p.colorString)
                Assert.Equal("Playing", ViewerState())
                Dim shown = Produce()
                Assert.Contains("Effect: " & first & vbLf, shown)
                Assert.Contains("Caliber: 200" & vbLf, shown)
                ' 3500 ms is 3 s plus 500 ms, and the 500 ms show as frame 15.
                Assert.Contains("Duration (hh:mm:ss:ff): 00:00:03:15", shown)
                Assert.Contains("Colours: FF0000-000000-0000FF", shown)
                ' An effect and a pattern stored without test values play and produce with the
                ' defaults: the base caliber and 3000 ms, 100 and 2000 ms.
                Dim bare As New VSDSupport.EffectLibrary
                bare.ShellLibrary.AddShell(New VSDSupport.Shell With {.Name = "Bare", .BaseCaliber = 75})
                bare.PatternLibrary.AddPattern(New VSDSupport.Pattern With {.Name = "Plain"})
                Dim file = IO.Path.Combine(NewFolder(), "bare.lib")
                bare.Save(file)
                ' The No is queued before the tool is clicked, so a question asked while opening
                ' gets it instead of waiting.
                Dialogs.Press("No")
                Dialogs.GiveFile(file)
                ClickTool("MnuFXGOpenLibrary")
                ' Each entry is name:caliber:duration:hh:mm:ss:ff, so after the split v(3) to v(6)
                ' are the four time fields; joined again with colons they give, for Bare,
                ' 00:00:03:00.
                For Each played In {"Bare:75:3000:00:00:03:00", "Plain:100:2000:00:00:02:00"}
                    Dim v = played.Split(":"c)
                    ClickNode(v(0))
                    p = ViewerParams()
                    ' An item stored without colours reaches the viewer as the single zero colour
                    ' 000000.
                    Assert.Equal({v(0), v(1), v(2), "000000"}, {p.effectName, CStr(p.caliber), CStr(p.duration), p.colorString})
                    Assert.Contains("Caliber: " & v(1) & vbLf & "Duration (hh:mm:ss:ff): " & String.Join(":", v, 3, 4), Produce())
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub ClickOnALibraryPatternPlaysItWithTheFirstTestColourAndTheProducerGetsIt()
        Run(Sub()
                NewEffect(150, 2000)
                ClickTool("MnuCTFXGNewPattern")
                Dim name = G.currentPattern.Name
                ClickNode(name)
                Dim p = ViewerParams()
                Assert.Equal(name, p.effectName)
                ' The pattern plays at caliber 100, not the 150 typed for the effect, so its
                ' values are not taken from the open effect.
                Assert.Equal(100.0, p.caliber)
                Assert.Equal(2000, p.duration)
                ' Only slot 0's red is passed; the blue typed into slot 2 is left off.
                Assert.Equal("FF0000", p.colorString)
                Dim shown = Produce()
                Assert.Contains("Effect: " & name & vbLf, shown)
                Assert.Contains("Caliber: 100" & vbLf, shown)
                Assert.Contains("Duration (hh:mm:ss:ff): 00:00:02:00", shown)
                ' Patterns carry no colours: the producer gets a single zero colour.
                Assert.Contains("Colours: 000000" & vbLf, shown)
            End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickOnAVisualReferencePlaysItsEffectAndAnUnreadableOneIsIgnored()
        Run(Sub()
                NewEffect(150, 2000)
                NewEm()
                ' The text inside shoot() is read as name*colours*...: Comet becomes the effect
                ' name and FF0000-00FF00 the colours, while the row's CAL and DUR give caliber and
                ' duration.
                Dim good = TypeRow("shoot(Comet*FF0000-00FF00*0*0)", "75", "2500")
                ' No asterisk, so this text lacks the name*colours form the double-click reads.
                Dim bad = TypeRow("no reference", "80", "1000")
                DoubleClickReference(good)
                Dim p = ViewerParams()
                Assert.Equal("Comet", p.effectName)
                Assert.Equal(75.0, p.caliber)
                Assert.Equal(2500, p.duration)
                Assert.Equal("FF0000-00FF00", p.colorString)
                ' The double-click leaves the cell in edit mode; with no window handle here the
                ' stand-in grid's current cell then moves to its filter row: click the cell again.
                SelectReference(good)
                Dim shown = Produce()
                Assert.Contains("Effect: Comet" & vbLf, shown)
                Assert.Contains("Caliber: 75" & vbLf, shown)
                ' 2500 ms shows as 2 s and frame 15.
                Assert.Contains("Duration (hh:mm:ss:ff): 00:00:02:15", shown)
                Assert.Contains("Colours: FF0000-00FF00" & vbLf, shown)
                ' A cell without "name*colours" leaves the viewer as it was.
                ClickPanel("pause")
                DoubleClickReference(bad)
                ' Same checks the very params object, so even an identical replacement would fail.
                Assert.Same(p, ViewerParams())
                Assert.Equal("Paused", ViewerState())
            End Sub)
    End Sub

    ' ---- Viewer controls ----

    <Fact>
    Public Sub StatusBarPanelsUnderTheViewerDriveIt()
        Run(Sub()
                NewEffect(150, 2000)
                ClickTool("MnuFXGTest")
                ' Each pair is a panel key and the state text the viewer must hold after that
                ' panel's click, checked one click at a time.
                For Each pair In {"pause:Paused", "play:Playing", "stop:Stopped", "snapshot:Snapshot (nothing rendered)"}
                    ClickPanel(pair.Split(":"c)(0))
                    Assert.Equal(pair.Split(":"c)(1), ViewerState())
                Next
                ' The camera is moved off zero so that the reset is visible.
                Main.TestViewerControl1.GetCamera().x = 12
                ClickPanel("resetCamera")
                Assert.Equal(0.0, Main.TestViewerControl1.GetCamera().x)
            End Sub)
    End Sub

    ' ---- Producer ----

    <Fact>
    Public Sub ProducerGetsTheTestedEffectTimeColoursFrameAndViewerCamera()
        Run(Sub()
                NewEffect(200, 3500)
                ClickTool("MnuFXGTest")
                Dim cam = Main.TestViewerControl1.GetCamera()
                ' Six different values, so a field printed in the wrong place in the Camera line
                ' would be caught.
                cam.x = 1 : cam.y = 2 : cam.z = 3 : cam.rx = 4 : cam.ry = 5 : cam.rz = 6
                Dim shown = Produce()
                Assert.Contains("Effect: " & G.currentEffect.Name & vbLf, shown)
                Assert.Contains("Caliber: 200" & vbLf, shown)
                Assert.Contains("Duration (hh:mm:ss:ff): 00:00:03:15", shown)
                Assert.Contains("Frames: 256 x 256 at 30 fps", shown)
                Assert.Contains("Colours: FF0000-000000-0000FF" & vbLf, shown)
                Assert.Contains("Camera: 1, 2, 3, 4, 5, 6", shown)
            End Sub)
    End Sub

    ' ---- Layouts ----

    <Fact>
    Public Sub SavedLayoutOpensAgainAsSavedAndTheBuiltInOnesOpen()
        Run(Sub()
                Dialogs.Reset()
                Dim file = IO.Path.Combine(NewFolder(), "mine.fxl")
                Dim seen As New List(Of String)
                ' Clicked in the order 1, 3, 2, so seen(2) holds layout 2, which is the
                ' arrangement current when the layout is saved.
                For Each tool In {"MnuFXGLayout1", "MnuFXGLayout3", "MnuFXGLayout2"}
                    ClickTool(tool)
                    seen.Add(Arrangement())
                    ' In every built-in layout, no pane may be closed by the user.
                    Assert.All(Main.UltraDockManager1.ControlPanes.Cast(Of DockableControlPane)(), Sub(pane) Assert.Equal(Infragistics.Win.DefaultableBoolean.False, pane.Settings.AllowClose))
                Next
                ' Three different strings show that the built-in layouts differ, so the reopen
                ' check cannot pass by chance.
                Assert.Equal(3, seen.Distinct().Count())
                Dialogs.GiveFile(file)
                ClickTool("MnuFXGSaveLayout")
                ' Switching to layout 1 first means the open has to change the arrangement back,
                ' so the match with seen(2) comes from the file.
                ClickTool("MnuFXGLayout1")
                Dialogs.GiveFile(file)
                ClickTool("MnuFXGOpenLayout")
                Assert.Equal(seen(2), Arrangement())
            End Sub)
    End Sub

    <Fact>
    Public Sub DefaultLayoutIsReplacedOnlyAfterYesAndTheNextStartOpensIt()
        WithDefaultLayoutKept(Sub(file)
                                  ' The bytes are kept so the No answer can be shown to leave
                                  ' default.fxl untouched.
                                  Dim before = IO.File.ReadAllBytes(file)
                                  Dim wanted As String = Nothing
                                  Run(Sub()
                                          Dialogs.Reset()
                                          ClickTool("MnuFXGLayout3")
                                          wanted = Arrangement()
                                          Dialogs.Press("No")
                                          ClickTool("MnuFXGSaveLayoutAsDefault")
                                          Assert.Equal(before, IO.File.ReadAllBytes(file))
                                          Dialogs.Press("Yes")
                                          ' After Yes, layout 3 is the default, and the start
                                          ' outside this Run must open it.
                                          ClickTool("MnuFXGSaveLayoutAsDefault")
                                      End Sub)
                                  Assert.Equal(wanted, StartAgain())
                              End Sub)
    End Sub

    <Fact>
    Public Sub UnreadableDefaultLayoutAtStartIsReplacedByTheCurrentOne()
        WithDefaultLayoutKept(Sub(file)
                                  IO.File.WriteAllText(file, "not a layout")
                                  ' The start runs over the unreadable file; opening the file
                                  ' afterwards must give the arrangement that start showed, so the
                                  ' start wrote its current layout into it.
                                  Dim started = StartAgain()
                                  Run(Sub()
                                          Dialogs.Reset()
                                          Dialogs.GiveFile(file)
                                          ClickTool("MnuFXGOpenLayout")
                                          Assert.Equal(started, Arrangement())
                                      End Sub)
                              End Sub)
    End Sub

    <Fact>
    Public Sub DefaultLayoutGivesThePanesRoomAndEveryShippedLayoutShowsTheViewerButtons()
        Run(Sub() Shown(Sub()
                            ' The viewer's five buttons lie within its status bar, and the bar within the viewer.
                            Dim buttonsShow = Sub()
                                                  Dim bar = Main.TestViewerControl1.Controls.OfType(Of UltraStatusBar)().Single()
                                                  Assert.True(Main.TestViewerControl1.ClientRectangle.Contains(bar.Bounds))
                                                  Assert.All(bar.Items.Cast(Of ToolStripItem)(), Sub(panel) Assert.True(panel.Placement = ToolStripItemPlacement.Main AndAlso bar.ClientRectangle.Contains(panel.Bounds), panel.Text))
                                              End Sub
                            NewEffect(100, 2000)
                            ' At the size the window opens with and at 1280×900, then at the first
                            ' again with the sort toolbar that a sort file shows from then on.
                            Dim sizes = {Main.Size, New Size(1280, 900), Main.Size}
                            ' The sort file is created only before the third pass, so the first
                            ' window size is checked both without and with the sort toolbar.
                            For i = 0 To 2
                                If i = 2 Then
                                    Dialogs.GiveFile(IO.Path.Combine(NewFolder(), "show.esr"))
                                    ClickTool("MnuFXGEMSortNew")
                                End If
                                Main.Size = sizes(i)
                                ' Pumping after the resize lets the docking lay out again before
                                ' anything is measured.
                                Pump()
                                ' No two docked areas overlap, and each lies inside the window.
                                Dim areas = Main.Controls.OfType(Of WindowDockingArea)().ToList()
                                For Each area In areas
                                    Assert.True(Main.ClientRectangle.Contains(area.Bounds), area.Bounds.ToString())
                                    Assert.False(areas.Any(Function(other) other IsNot area AndAlso other.Bounds.IntersectsWith(area.Bounds)), area.Bounds.ToString())
                                Next
                                ' Under each grid's headers: its filter row, its add-row and three rows.
                                For Each grid In {Main.UltraGrid1, Main.UltraGrid2}
                                    Dim v = grid.Controls.OfType(Of DataGridView)().First()
                                    ' The scroll bar's height is taken off whether or not the bar
                                    ' shows, so the check still holds when the columns overflow.
                                    Assert.InRange(v.ClientSize.Height - v.ColumnHeadersHeight - SystemInformation.HorizontalScrollBarHeight, 5 * v.RowTemplate.Height, Integer.MaxValue)
                                Next
                                For Each tree In {Main.Library_tree, Main.Components_Tree, Main.Layers_Tree}
                                    ' Each tree must show at least seven nodes without scrolling.
                                    Assert.InRange(tree.VisibleCount, 7, Integer.MaxValue)
                                Next
                                ' Five rows of the property grid, as high as the open effect's rows.
                                Main.PropertyGrid.propertyGrid.Refresh()
                                Dim list = Main.PropertyGrid.propertyGrid.Controls.OfType(Of Panel)().First()
                                Dim tops = list.Controls.OfType(Of Label)().Where(Function(l) l.Name = "caption").Select(Function(l) l.Top).OrderBy(Function(t) t).ToList()
                                ' The row pitch is the gap between the first two caption tops, so
                                ' at least two rows are needed; with a 20 px pitch the list must
                                ' be at least 100 px high.
                                Assert.InRange(list.ClientSize.Height, 5 * (tops(1) - tops(0)), Integer.MaxValue)
                                For Each side As Control In {Main.TestingParameters, Main.TestViewerControl1}
                                    Assert.InRange(side.Height, 150, Integer.MaxValue)
                                Next
                                buttonsShow()
                            Next
                            ' The built-in layouts are checked last, at the first size and with
                            ' the sort toolbar present.
                            For Each tool In {"MnuFXGLayout1", "MnuFXGLayout2", "MnuFXGLayout3"}
                                ClickTool(tool)
                                Pump()
                                buttonsShow()
                            Next
                        End Sub))
    End Sub

    ' ---- Pane captions ----

    <Fact>
    Public Sub LoadNamesThePropertyAndTestingParameterPanesFromTheMessages()
        Run(Sub()
                ' Captions are looked up in the message table, so they follow whatever text that
                ' table holds.
                Assert.Equal(Msg("FXGCPPropertyGrid"), Main.UltraDockManager1.ControlPanes("PropertyGridPanel").Text)
                Assert.Equal(Msg("FXGCPTestingParameters"), Main.UltraDockManager1.ControlPanes("TestingParametersPanel").Text)
            End Sub)
    End Sub

    ' ---- About, web sites, user guide ----

    <Fact>
    Public Sub AboutOpensAndClosesOnAClick()
        Run(Sub()
                Dialogs.Reset()
                Dim shown As Form = Nothing
                ' Stands in for the modal about box: records the form and raises its protected
                ' OnClick, as a user's click would.
                Dialogs.Handle(Function(f)
                                   shown = f
                                   Raise(f, "OnClick", EventArgs.Empty)
                                   Return True
                               End Function)
                ClickTool("MnuFXGAbout")
                Assert.IsType(Of Global.FXGEN.frm_about)(shown)
                ' Hidden after the one click, so the click closes it.
                Assert.False(shown.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub WebSitesAndUserGuideShowTheErrorWhereNothingCanOpenThem()
        ' Mono opens an address or document with the first of xdg-open, gnome-open or kfmclient it
        ' finds on PATH: an empty PATH while the tools are clicked keeps every run off the network.
        Dim path = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", NewFolder())
        Try
            Run(Sub()
                    Dialogs.Reset()
                    For Each tool In {"MnuFXGDormeZaWebSite", "MnuFXGShowDirectorWebSite", "MnuFXGUserGuide"}
                        ClickTool(tool)
                    Next
                    ' One error for each of the three tools.
                    Assert.Equal(3, Dialogs.Seen.Count)
                    ' Each message begins with the message table's error title and a colon.
                    Assert.All(Dialogs.Seen, Sub(s) Assert.StartsWith(Msg("TitlesError") & ": ", s))
                    Dialogs.Press("No")
                    ' The window still takes tools after the errors: with No queued, a new library
                    ' gets the default root name.
                    ClickTool("MnuFXGNewLibrary")
                    Dialogs.Reset()
                    Assert.Equal("Unnamed Library", Main.Library_tree.GetNodeByKey("ROOT").Text)
                End Sub)
        Finally
            ' PATH is process-wide, so Finally puts it back even when an assertion fails.
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

    ' ---- helpers ----

    Private Shared Function Msg(key As String) As String
        Return G.messages.getMessage(key)
    End Function

    ' A new library with one effect whose test caliber, duration and colours 0 (red) and 2 (blue)
    ' are typed into the Testing Parameters grid; the effect is then opened (which enables Producer).
    Private Shared Sub NewEffect(caliber As Integer, duration As Integer)
        Dialogs.Reset()
        ' The No is queued for a question the new library may ask about the current one; the Reset
        ' after the click clears it before the effect is made.
        Dialogs.Press("No")
        ClickTool("MnuFXGNewLibrary")
        Dialogs.Reset()
        ClickTool("MnuCTFXGNewEffect")
        ' Rows are found by their captions from the message table; colours are addressed as
        ' caption plus slot number, and leaving slot 1 unset gives the FF0000-000000-0000FF
        ' string.
        EditTesting(Msg("PIBaseCaliber"), Sub(c) c.Text = CStr(caliber))
        EditTesting(Msg("PIDuration"), Sub(c) c.Text = CStr(duration))
        EditTesting(Msg("PIColorNo") & " 0", Sub(c) c.BackColor = Color.Red)
        EditTesting(Msg("PIColorNo") & " 2", Sub(c) c.BackColor = Color.Blue)
        ' The new effect's node is found by its name key and selected before the Open Effect tool
        ' is clicked.
        Main.Library_tree.SelectedNode = Main.Library_tree.GetNodeByKey(G.currentEffect.Name)
        ClickTool("MnuCTFXGOpenEffect")
    End Sub

    Private Shared Sub EditTesting(caption As String, change As Action(Of Control))
        Dim grid = Main.TestingParameters.propertyGrid
        Dim item = grid.FindItem(caption)
        ' The refresh comes before the search, so the item's editor control exists and can be
        ' found by its Name and Tag.
        grid.Refresh()
        Dim editor = Descendants(grid).First(Function(c) c.Name = "editor" AndAlso c.Tag Is item)
        change(editor)
        ' The change only reaches the item when the editor is committed back through the grid.
        grid.CommitEdit(editor)
    End Sub

    ' A click on a library tree node: the tree stand-in's mouse press selects the node, then raises
    ' NodeMouseClick (the form's tree has no window handle after the start closed it, so this
    ' takes the stand-in's own event path).
    Private Shared Sub ClickNode(key As String)
        Dim tree = Main.Library_tree
        Dim node = tree.GetNodeByKey(key)
        tree.SelectedNode = node
        ' Reads the private delegate field VB keeps for the NodeMouseClick event and invokes its
        ' handlers with the mouse arguments followed by the node; with no handler attached the
        ' field is Nothing and the call fails.
        Dim click = CType(tree.GetType().GetField("NodeMouseClickEvent", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tree), [Delegate])
        click.DynamicInvoke(New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0), node)
    End Sub

    Private Shared Sub Raise(target As Control, method As String, e As EventArgs)
        ' Finds a protected On... method by name on the target's runtime type and calls it with
        ' the given arguments, as the control would for a real event.
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Private Shared Sub ClickPanel(key As String)
        Dim bar = Main.TestViewerControl1.Controls.OfType(Of UltraStatusBar)().Single()
        ' The panel is found by key, and its index in Panels is used into Items, so the bar must
        ' list both in the same order.
        bar.Items(bar.Panels.IndexOf(bar.Panels(key))).PerformClick()
    End Sub

    Private Shared Function ViewerParams() As TestViewer.PlayerParams
        Return CType(ViewerField("params"), TestViewer.PlayerParams)
    End Function

    Private Shared Function ViewerState() As String
        Return CStr(ViewerField("state"))
    End Function

    Private Shared Function ViewerField(name As String) As Object
        ' Both viewer readers go through this, reading a private instance field of
        ' TestViewerControl by name.
        Return GetType(TestViewer.TestViewerControl).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main.TestViewerControl1)
    End Function

    ' Clicks Producer and returns what its modal window shows, then closes it.
    Private Shared Function Produce() As String
        Dim shown As String = Nothing
        Dialogs.Handle(Function(f)
                           shown = f.Controls.OfType(Of Label)().First().Text
                           ' The handler copies the first label's text and presses OK so the modal
                           ' window closes.
                           Return Dialogs.Click(f, "OK")
                       End Function)
        ClickTool("MnuFXGProducer")
        ' If Producer never opened a window, the handler is still set up; Reset clears it before
        ' the assertion fails.
        If shown Is Nothing Then Dialogs.Reset()
        Assert.NotNull(shown)
        Return shown
    End Function

    Private Shared Sub NewEm()
        Dialogs.GiveFile(IO.Path.Combine(NewFolder(), "effects.efx"))
        ' A fresh folder keeps the new effects file from meeting an existing one.
        ClickTool("MnuFXGEMNew")
    End Sub

    Private Shared Function EmView() As DataGridView
        Return Main.UltraGrid1.Controls.OfType(Of DataGridView)().Single()
    End Function

    ' Types a row into the Effects Manager's add-row, cell by cell as the user does, and returns
    ' its DataRow.
    Private Shared Function TypeRow(reference As String, cal As String, dur As String) As DataRow
        Dim view = EmView()
        ' Index above 0 passes over row 0, so the reference goes into the first unbound row after
        ' it, the add-row.
        TypeCell(view.Rows.Cast(Of DataGridViewRow)().First(Function(r) Not TypeOf r.Tag Is DataRow AndAlso r.Index > 0), "VISUALREFERENCE", reference)
        ' The DataRow is taken straight after the first edit, because later cells have to find the
        ' row by Tag once its position changes.
        Dim row = DirectCast(view.CurrentRow.Tag, DataRow)
        Pump()
        ' The row is looked up again by Tag for each cell, since the pump can move it.
        TypeCell(view.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Tag Is row), "CAL", cal)
        TypeCell(view.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Tag Is row), "DUR", dur)
        Pump()
        Return row
    End Function

    Private Shared Sub TypeCell(g As DataGridViewRow, column As String, text As String)
        Dim view = g.DataGridView
        view.CurrentCell = g.Cells(column)
        view.BeginEdit(True)
        view.EditingControl.Text = text
        view.EndEdit()
    End Sub

    Private Shared Sub SelectReference(row As DataRow)
        Dim view = EmView()
        view.CurrentCell = view.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Tag Is row).Cells("VISUALREFERENCE")
    End Sub

    Private Shared Sub DoubleClickReference(row As DataRow)
        SelectReference(row)
        ' The double-click is raised on the grid view itself, with the reference cell already
        ' current.
        Raise(EmView(), "OnDoubleClick", EventArgs.Empty)
    End Sub

    ' Where each area docks, how it shows its panes, which panes it holds (closed ones marked) and
    ' its front tab.
    Private Shared Function Arrangement() As String
        Dim parts As New List(Of String)
        For Each a In Main.UltraDockManager1.DockAreas
            Dim panes = a.Panes.OfType(Of DockableControlPane)().Select(Function(p) p.Key & If(p.Closed, "(closed)", "")).ToList()
            ' Each area becomes "side style tab: keys", with closed panes marked; areas that hold
            ' no dockable control pane are left out, which also keeps Side from being called with
            ' none.
            If panes.Count > 0 Then parts.Add(Side(a) & " " & a.ChildPaneStyle.ToString() & " " & a.SelectedTabIndex & ": " & String.Join(",", panes))
        Next
        Return String.Join(" | ", parts)
    End Function

    ' The side of the window the area's panes are shown docked to.
    Private Shared Function Side(a As DockAreaPane) As String
        ' Walks up from the first pane's control to the nearest WindowDockingArea and uses its
        ' Dock value; a control with no such ancestor gives "not shown".
        Dim c = a.Panes.OfType(Of DockableControlPane)().First().Control
        Do Until c Is Nothing OrElse TypeOf c Is WindowDockingArea
            c = c.Parent
        Loop
        Return If(c Is Nothing, "not shown", c.Dock.ToString())
    End Function

    ' default.fxl next to the program is shared by every test: put it back as it was.
    Private Shared Sub WithDefaultLayoutKept(steps As Action(Of String))
        ' The file sits under resources/fxg layouts in the program's base folder.
        Dim file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "resources", "fxg layouts", "default.fxl")
        ' Read before the steps run, so Finally can write the same bytes back even after a failed
        ' assertion; a missing file stops the test here.
        Dim kept = IO.File.ReadAllBytes(file)
        Try
            steps(file)
        Finally
            IO.File.WriteAllBytes(file, kept)
        End Try
    End Sub

    ' Starts the program again from its own folder, as its user's next start, in a separate
    ' application domain, and returns the layout it opened.
    Private Shared Function StartAgain() As String
        ' The new domain reuses this domain's setup, so the program starts from the same folder
        ' but with fresh shared state.
        Dim domain = AppDomain.CreateDomain("next start", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            ' StartHere is Shared, so it runs inside the new domain and hands its result back only
            ' as domain data, read here as a string.
            domain.DoCallBack(AddressOf StartHere)
            Return CStr(domain.GetData("arrangement"))
        Finally
            ' Unloading in Finally leaves no second program behind, even when the start throws.
            AppDomain.Unload(domain)
        End Try
    End Function

    Private Shared Sub StartHere()
        Dim result As String = Nothing
        Run(Sub() result = Arrangement())
        ' The arrangement is stored in the new domain's data under the key that StartAgain reads.
        AppDomain.CurrentDomain.SetData("arrangement", result)
    End Sub

End Class
