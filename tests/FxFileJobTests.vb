' Checks that effects and patterns written to .fx files by the single export, export all and
' advanced export tools come back unchanged when read into a fresh library. Each test runs on the
' UI thread through Run, builds its library with MakeLibrary, queues the answer for each dialog
' before clicking the tool that opens it, then starts over with NewLibrary and opens or imports
' the files. Snapshot and Describe turn items into text by reflecting over their fields, so one
' string comparison covers every setting. An answer queued after its click is never used.
Imports System.IO
Imports System.Reflection
Imports FXGEN
Imports PureComponents.TreeView
Imports VSDSupport

''' <summary>
''' The .fx jobs: export one, open from .fx, export all, import a folder, advanced export. What
''' is exported must come back equal when imported into another library.
''' </summary>
Public Class FxFileJobTests

    <Fact>
    Public Sub ExportOneEffectAndPatternThenOpenBothFromFxInAnotherLibrary()
        Run(Sub()
                Dim made = MakeLibrary()
                Dim dir = NewFolder()
                ' Receives the name the save dialog offered before the test typed its own; the
                ' assertion below expects the colon of Fire:Blue to come out as an underscore.
                Dim proposed As String = Nothing
                ' The export works on the selected library node, so the effect is selected before
                ' the tool is clicked.
                SelectNode(Main.Library_tree.GetNodeByKey("Fire:Blue"))
                Dialogs.GiveFile(IO.Path.Combine(dir, "effect.fx"), Sub(p) proposed = p)
                ClickTool("MnuFXGExportFx")
                Assert.Equal("Fire_Blue", proposed)
                SelectNode(Main.Library_tree.GetNodeByKey("Unnamed pattern 1"))
                Dialogs.GiveFile(IO.Path.Combine(dir, "pattern.fx"))
                ClickTool("MnuFXGExportFx")

                NewLibrary()
                ' Both names go into one file dialog, each quoted and separated by a space, so a
                ' single open reads the effect and the pattern together.
                Dialogs.GiveFile("""" & IO.Path.Combine(dir, "effect.fx") & """ """ & IO.Path.Combine(dir, "pattern.fx") & """")
                ClickTool("MnuFXGOpenEffectFromFx")

                ' Snapshot sorts its lines, so the order in which the two files were read does not
                ' matter here.
                Assert.Equal(Snapshot(made), Snapshot(globals.currentLibrary))
                Assert.Equal({"Fire:Blue"}, Children("EFFECTS"))
                Assert.Equal({"Unnamed pattern 1"}, Children("PATTERNS"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ExportAllThenImportTheFolderInAnotherLibrary()
        Run(Sub()
                Dim made = MakeLibrary()
                Dim dir = NewFolder()
                Dialogs.GiveFolder(dir)
                ClickTool("MnuFXGExportAll")
                ' The names show the same colon-to-underscore mapping as the single export; the
                ' listing is sorted because directory order is not fixed.
                Assert.Equal({"Fire_Blue.fx", "Unnamed pattern 1.fx"}, Directory.GetFiles(dir).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(n) n).ToArray())

                NewLibrary()
                Dialogs.GiveFolder(dir)
                ClickTool("MnuFXGImportFolder")

                Assert.Equal(Snapshot(made), Snapshot(globals.currentLibrary))
                Assert.Equal({"Fire:Blue"}, Children("EFFECTS"))
                Assert.Equal({"Unnamed pattern 1"}, Children("PATTERNS"))
            End Sub)
    End Sub

    <Fact>
    Public Sub AdvancedExportWritesTheCheckedEffectsOrPatternsIntoThePickedFolder()
        Run(Sub()
                Dim made = MakeLibrary()
                ' A second pattern, so checking only one of two entries shows that unchecked items
                ' are not written.
                ClickTool("MnuCTFXGNewPattern")
                Dim dir = NewFolder()
                Dim form = OpenExportSelection()
                Dim list = Find(Of ListView)(form, "exportList")
                ' The list starts with effects; Rb2 switches it to patterns.
                Assert.Equal({"Fire:Blue"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
                Find(Of RadioButton)(form, "Rb2").PerformClick()
                Assert.Equal({"Unnamed pattern 1", "Unnamed pattern 2"}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
                list.Items(1).Checked = True
                Dialogs.GiveFolder(dir)
                ' This button opens the folder dialog answered by GiveFolder just above; the
                ' chosen path must then appear in destFolder.
                Find(Of Button)(form, "UltraButton1").PerformClick()
                Assert.Equal(dir, Find(Of TextBox)(form, "destFolder").Text)
                Find(Of Button)(form, "btnExport").PerformClick()
                form.Close()
                Assert.Equal({"Unnamed pattern 2.fx"}, Directory.GetFiles(dir).Select(AddressOf IO.Path.GetFileName).ToArray())
                Assert.Equal("FXGEN: Export finished.", Dialogs.Seen.Last())

                NewLibrary()
                Dialogs.GiveFile(IO.Path.Combine(dir, "Unnamed pattern 2.fx"))
                ClickTool("MnuFXGOpenEffectFromFx")
                Assert.Equal(Describe(made.PatternLibrary.GetPattern("Unnamed pattern 2")), Describe(globals.currentLibrary.PatternLibrary.GetPattern("Unnamed pattern 2")))
            End Sub)
    End Sub

    <Fact>
    Public Sub AdvancedExportAsksForAFolderAndCreatesAMissingOneOnlyAfterYes()
        Run(Sub()
                MakeLibrary()
                ' A path inside a new empty folder, so "out" does not exist when the export
                ' starts.
                Dim missing = IO.Path.Combine(NewFolder(), "out")
                Dim form = OpenExportSelection()
                Find(Of ListView)(form, "exportList").Items(0).Checked = True
                Dim export = Find(Of Button)(form, "btnExport")
                export.PerformClick()
                ' With destFolder empty the export stops at this message and asks nothing else.
                Assert.Equal({"FXGEN: Please choose a destination folder first."}, Dialogs.Seen)

                Find(Of TextBox)(form, "destFolder").Text = missing
                ' No to the create-folder question must leave the folder uncreated; Yes below
                ' creates it and exports the checked effect.
                Dialogs.Press("No")
                export.PerformClick()
                Assert.False(Directory.Exists(missing))
                Dialogs.Press("Yes")
                export.PerformClick()
                form.Close()
                Assert.Equal({"Fire_Blue.fx"}, Directory.GetFiles(missing).Select(AddressOf IO.Path.GetFileName).ToArray())
                ' Seen was not reset, so it keeps the first message and the create-folder question
                ' once per attempt.
                Assert.Equal({"FXGEN: Please choose a destination folder first.", "Create Folder: The destination folder does not exist. Create it now?",
                              "Create Folder: The destination folder does not exist. Create it now?", "FXGEN: Export finished."}, Dialogs.Seen)
            End Sub)
    End Sub

    <Fact>
    Public Sub CancellingExportOneWritesNothing()
        Run(Sub()
                MakeLibrary()
                Dim dir = NewFolder()
                ' A file written under a relative name would land where the final assertion looks;
                ' the working folder is restored because visual.cfg is read from it.
                Dim before = Environment.CurrentDirectory
                Environment.CurrentDirectory = dir
                Try
                    SelectNode(Main.Library_tree.GetNodeByKey("Fire:Blue"))
                    Dialogs.Handle(Function(f) Dialogs.Click(f, "Cancel"))
                    ClickTool("MnuFXGExportFx")
                Finally
                    Environment.CurrentDirectory = before
                End Try
                Assert.Empty(Directory.GetFiles(dir))
            End Sub)
    End Sub

    <Fact>
    Public Sub ExportOneWithoutAnEffectOrPatternSelectedExportsNothing()
        Run(Sub()
                MakeLibrary()
                Dim file = IO.Path.Combine(NewFolder(), "group.fx")
                ' One answer serves all three clicks; if any of them opened a save dialog it would
                ' take this name and write group.fx.
                Dialogs.GiveFile(file)
                For Each nodeKey In {"EFFECTS", "ROOT"}
                    SelectNode(Main.Library_tree.GetNodeByKey(nodeKey))
                    ClickTool("MnuFXGExportFx")
                Next
                Main.Library_tree.SelectedNode = Nothing
                ClickTool("MnuFXGExportFx")
                ' Drops the unused answer and the messages so neither reaches the next test.
                Dialogs.Reset()
                Assert.False(IO.File.Exists(file))
            End Sub)
    End Sub

    ''' <summary>
    ''' Builds one effect with three layers and one pattern, then renames the effect to Fire:Blue so
    ''' its colon exercises the file-name mapping.
    ''' </summary>
    Private Shared Function MakeLibrary() As EffectLibrary
        NewLibrary()
        ClickTool("MnuCTFXGNewEffect")
        ' Layer nodes are keyed by number; star and delay go under node "0", the shell layer under
        ' node "2".
        SelectNode(Main.Layers_Tree.GetNodeByKey("0"))
        ClickTool("MnuCTFXGAddStarLayer")
        ClickTool("MnuCTFXGAddDelayLayer")
        SelectNode(Main.Layers_Tree.GetNodeByKey("2"))
        ClickTool("MnuCTFXGAddShellLayer")
        ClickTool("MnuCTFXGNewPattern")
        Rename(Main.Library_tree.GetNodeByKey("Unnamed effect 1"), "Fire:Blue")
        Return globals.currentLibrary
    End Function

    Private Shared Sub NewLibrary()
        ' Earlier answers are cleared so this No is next; it answers a save prompt if one comes,
        ' and the Reset after drops it otherwise.
        Dialogs.Reset()
        Dialogs.Press("No")
        ClickTool("MnuFXGNewLibrary")
        Dialogs.Reset()
    End Sub

    ''' <summary>Selects the node as the user's keys do (the library tree has no selection
    ''' handler; its click handler starts a preview, which arms the security re-check).</summary>
    Private Shared Sub SelectNode(node As Node)
        Dim tree = CType(node.TreeView, PureComponents.TreeView.TreeView)
        Dim user = GetType(PureComponents.TreeView.TreeView).GetField("userSelecting", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' The private flag makes the tree treat the assignment as the user's selection; clearing
        ' it keeps later code selections from counting as such.
        user.SetValue(tree, True)
        tree.SelectedNode = node
        user.SetValue(tree, False)
    End Sub

    ''' <summary>Renames a library item through the rename tool and the tree's edit box.</summary>
    Private Shared Sub Rename(node As Node, name As String)
        SelectNode(node)
        ClickTool("MnuCTFXGRenameEffect")
        ' The rename tool opens one edit box in the tree; Single fails if there is none or more
        ' than one.
        Main.Library_tree.Controls.OfType(Of TextBox)().Single().Text = name
        node.EndEdit(False)
    End Sub

    Private Shared Function Children(groupKey As String) As String()
        Dim group = Main.Library_tree.GetNodeByKey(groupKey)
        Return Enumerable.Range(0, group.Nodes.Count).Select(Function(i) group.Nodes(i).Text).ToArray()
    End Function

    Private Shared Function OpenExportSelection() As Form
        ClickTool("MnuFXGAdvanceExport")
        Return Application.OpenForms.OfType(Of frmExportSelection)().Last()
    End Function

    Private Shared Function Find(Of T As Control)(form As Form, name As String) As T
        ' Searches nested controls too; Single fails on a missing or repeated name.
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Snapshot(library As EffectLibrary) As String
        Dim items As New List(Of String)
        ' Each shell and pattern becomes one line, sorted so equal libraries compare equal in any
        ' order.
        For i = 0 To library.ShellLibrary.GetShellCount - 1
            items.Add(Describe(library.ShellLibrary.GetShell(i)))
        Next
        For i = 0 To library.PatternLibrary.GetPatternCount - 1
            items.Add(Describe(library.PatternLibrary.GetPattern(i)))
        Next
        items.Sort()
        Return String.Join(vbLf, items)
    End Function

    ''' <summary>Every field of an effect or pattern, its layers and their settings, as text.</summary>
    Private Shared Function Describe(o As Object) As String
        If o Is Nothing Then Return "-"
        ' Strings are handled before the IEnumerable case, which would otherwise list them
        ' character by character.
        If TypeOf o Is String OrElse o.GetType().IsPrimitive OrElse o.GetType().IsEnum Then Return o.ToString()
        If TypeOf o Is IDictionary Then
            ' Keys are sorted by text so dictionary order does not change the result.
            Return "{" & String.Join(",", CType(o, IDictionary).Keys.Cast(Of Object).OrderBy(Function(k) k.ToString()).Select(Function(k) k.ToString() & "=" & Describe(CType(o, IDictionary)(k)))) & "}"
        End If
        If TypeOf o Is IEnumerable Then Return "[" & String.Join(",", CType(o, IEnumerable).Cast(Of Object).Select(AddressOf Describe)) & "]"
        ' Every instance field, public or not, is described recursively in name order; an object
        ' of type T with fields b=2 and a=1 gives "T(a=1;b=2)".
        Dim fields = o.GetType().GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
        Return o.GetType().Name & "(" & String.Join(";", fields.OrderBy(Function(f) f.Name).Select(Function(f) f.Name & "=" & Describe(f.GetValue(o)))) & ")"
    End Function

End Class
