' Covers the library jobs end to end: new, open with and without a password, recent files, save,
' save as, import, refresh, property edits and closing. Library files are written beforehand by
' MakeLibrary through EffectLibrary.Save, then opened through the program's tools with dialog
' answers queued first; results are read back from the tree, the property grid, the recent-files
' menu and the private modified flag. Because xUnit builds a new instance for each test and
' disposes it afterwards, the constructor and Dispose save and restore both the recent-files file
' and the in-memory list around every test. Describe flattens a library and its layer trees into
' text for equality checks.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports VSDSupport
Imports XtremePropertyGrid

''' <summary>Effect library jobs: new, open, recent files, save, save as, import, refresh,
''' library properties and exit.</summary>
Public Class LibraryJobTests
    Implements IDisposable

    ' The recent-files list is written next to FXGEN.exe; each test gets it back as it was.
    Private ReadOnly recentFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "fxgen_recentfiles.cfg")
    ''' <summary>
    ''' Stays Nothing when no recent-files file existed; Dispose then deletes any file the test
    ''' created.
    ''' </summary>
    Private ReadOnly recentBytes As Byte()
    ''' <summary>
    ''' Filled on the UI thread, where the program's list lives.
    ''' </summary>
    Private ReadOnly recentItems As New ArrayList

    Public Sub New()
        If File.Exists(recentFile) Then recentBytes = File.ReadAllBytes(recentFile)
        ' AddRange copies the entries, so later changes to the program's list do not alter this
        ' saved copy.
        Run(Sub() recentItems.AddRange(Global.FXGEN.globals.mostRecentFiles.items))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If recentBytes Is Nothing Then File.Delete(recentFile) Else File.WriteAllBytes(recentFile, recentBytes)
        ' A new ArrayList is handed over so the program never holds the saved copy itself.
        Run(Sub() Global.FXGEN.globals.mostRecentFiles.items = New ArrayList(recentItems))
    End Sub

    <Fact>
    Public Sub NewLibraryShowsTheUnnamedLibraryAndEnablesItsTools()
        Run(Sub()
                NewLibrary()
                Dim root = Main.Library_tree.GetNodeByKey("ROOT")
                Assert.Equal("Unnamed Library", root.Text)
                Assert.NotNull(Main.Library_tree.GetNodeByKey("EFFECTS"))
                Assert.NotNull(Main.Library_tree.GetNodeByKey("PATTERNS"))
                Assert.True(Main.UltraToolbarsManager1.Tools("MnuFXGSaveLibrary").SharedProps.Enabled)
                Assert.True(Main.UltraToolbarsManager1.Tools("MnuCTFXGNewEffect").SharedProps.Enabled)
                ' Clicking the root shows the library's properties in the grid, which the Editor
                ' lookups read.
                ClickNode("ROOT")
                Assert.Equal("Unnamed Library", Editor("Library name").Text)
                Assert.True(DirectCast(Editor("File name"), TextBox).ReadOnly)
                Assert.Equal("*"c, DirectCast(Editor("Password"), TextBox).PasswordChar)
            End Sub)
    End Sub

    <Fact>
    Public Sub NewLibraryAsksFirstToSaveAModifiedLibrary()
        Dim folder = NewFolder()
        Run(Sub()
                NewLibrary()
                ' Editing marks the library modified, so the next New asks to save; Cancel must
                ' keep the author and the flag.
                Edit("Author", "Ann")
                Dialogs.Press("Cancel")
                ClickTool("MnuFXGNewLibrary")
                Assert.Equal("Save Changes: The library has changed. Do you want to save it first?", Dialogs.Seen.Single())
                Assert.Equal("Ann", Global.FXGEN.globals.currentLibrary.Author)
                Assert.True(Modified)

                ' No discards the edit: the new library has an empty author and is unmodified.
                Dialogs.Press("No")
                ClickTool("MnuFXGNewLibrary")
                Assert.Equal("", Global.FXGEN.globals.currentLibrary.Author)
                Assert.False(Modified)

                Edit("Author", "Bob")
                ' Yes leads to a save dialog, answered with kept.lib; reopening that file proves
                ' the edited library was saved before being replaced.
                Dialogs.Press("Yes")
                Dialogs.GiveFile(IO.Path.Combine(folder, "kept.lib"))
                ClickTool("MnuFXGNewLibrary")
                Assert.Equal("", Global.FXGEN.globals.currentLibrary.Author)
                Assert.Equal("Bob", Reopen(IO.Path.Combine(folder, "kept.lib")).Author)
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenLibraryListsItsContentsAndAddsItToTheRecentFiles()
        ' Written outside Run, since MakeLibrary uses the library classes directly rather than the
        ' window.
        Dim path = MakeLibrary(NewFolder(), "Fireworks", "", {"Comet", "Peony"}, {"Heart"})
        Run(Sub()
                Open(path)
                Assert.Equal("Fireworks", Main.Library_tree.GetNodeByKey("ROOT").Text)
                Assert.Equal({"Comet", "Peony"}, Children("EFFECTS"))
                Assert.Equal({"Heart"}, Children("PATTERNS"))
                Assert.True(Main.UltraToolbarsManager1.Tools("MnuRefresh").SharedProps.Enabled)
                ClickNode("ROOT")
                Assert.Equal("Fireworks", Editor("Library name").Text)
                Assert.Equal(path, Editor("File name").Text)
                Assert.Contains(path, RecentMenu())
            End Sub)
        ' Reads the file on disk after Run, showing that opening also saved the recent list, not
        ' only the menu.
        Dim saved As New Global.FXGEN.MRU
        saved.load(recentFile)
        Assert.Contains(path, saved.items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub ALockedLibraryOpensOnlyWithItsPassword()
        Dim path = MakeLibrary(NewFolder(), "Locked", "secret", {"Comet"}, {})
        Run(Sub()
                NewLibrary()
                Dialogs.GiveFile(path)
                ' Type answers the password box; the wrong password must leave the unnamed library
                ' shown and add nothing to the recent menu.
                Dialogs.Type("guess")
                ClickTool("MnuFXGOpenLibrary")
                Assert.Equal({"Locked Library: This library is locked. Enter its password:", "Error: Wrong password."}, Dialogs.Seen)
                Assert.Equal("Unnamed Library", Main.Library_tree.GetNodeByKey("ROOT").Text)
                Assert.DoesNotContain(path, RecentMenu())

                Dialogs.GiveFile(path)
                Dialogs.Type("secret")
                ClickTool("MnuFXGOpenLibrary")
                Assert.Equal("Locked", Main.Library_tree.GetNodeByKey("ROOT").Text)
                Assert.Equal({"Comet"}, Children("EFFECTS"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ARecentFileItemOpensItsLibrary()
        Dim path = MakeLibrary(NewFolder(), "Recent", "", {"Willow"}, {})
        Run(Sub()
                Open(path)
                NewLibrary()
                ' Recent-file tools are keyed with the MnuFXGMRU_ prefix and captioned with the
                ' full path.
                Dim item = Main.UltraToolbarsManager1.Tools.First(Function(t) t.Key.StartsWith("MnuFXGMRU_") AndAlso t.SharedProps.Caption = path)
                ClickTool(item.Key)
                Assert.Equal("Recent", Main.Library_tree.GetNodeByKey("ROOT").Text)
                Assert.Equal({"Willow"}, Children("EFFECTS"))
                Assert.False(Modified)
            End Sub)
    End Sub

    <Fact>
    Public Sub RecentFilesKeepTheLastEightAndDropVanishedFilesWhenLoaded()
        Dim folder = NewFolder()
        Dim list As New Global.FXGEN.MRU
        ' The files exist but are empty, since only their existence matters to loading the list.
        For i = 1 To 9
            Dim file = IO.Path.Combine(folder, i & ".lib")
            IO.File.WriteAllText(file, "")
            list.addItem(file)
        Next
        ' Nine additions keep eight: 1.lib, the oldest, is dropped, so the first entry is 2.lib.
        Assert.Equal(8, list.items.Count)
        Assert.Equal(IO.Path.Combine(folder, "2.lib"), list.items(0))
        IO.File.Delete(IO.Path.Combine(folder, "5.lib"))
        Dim cfg = IO.Path.Combine(folder, "recent.cfg")
        list.save(cfg)
        Dim loaded As New Global.FXGEN.MRU
        ' Loading skips the deleted 5.lib, so eight saved entries come back as seven.
        Assert.True(loaded.load(cfg))
        Assert.Equal(7, loaded.items.Count)
        Assert.DoesNotContain(IO.Path.Combine(folder, "5.lib"), loaded.items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub FirstSaveAsksForAFileNameAndSavesEverything()
        Dim folder = NewFolder()
        Dim path = IO.Path.Combine(folder, "first.lib")
        Run(Sub()
                NewLibrary()
                Edit("Library name", "First")
                Edit("Author", "Ann")
                Dialogs.GiveFile(path)
                ' An unnamed library has no file yet, so Save asks for a name through the queued
                ' dialog.
                ClickTool("MnuFXGSaveLibrary")
                Assert.False(Modified)
                Assert.Contains(path, RecentMenu())
                Dim back = Reopen(path)
                Assert.Equal("First", back.Name)
                Assert.Equal("Ann", back.Author)
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsThenReopenGivesBackEveryEffectPatternLayerAndProperty()
        Dim folder = NewFolder()
        Dim source = MakeLibrary(folder, "Rich", "", {"Comet", "Peony"}, {"Heart"})
        Dim copy = IO.Path.Combine(folder, "copy.lib")
        Run(Sub()
                Open(source)
                ' The description is changed so the copy can only match if Save As wrote the
                ' edited library rather than the source file.
                Edit("Library description", "Changed")
                Dialogs.GiveFile(copy)
                ClickTool("MnuFXGSaveLibraryAs")
                Assert.False(Modified)
                Dim expected = Global.FXGEN.globals.currentLibrary
                Assert.Equal(Describe(expected), Describe(Reopen(copy)))
                ' Worked from Describe: name, author, description and empty password joined with
                ' "|" give "Rich|Ann|Changed|", then the first shell appends "|shell Comet …".
                Assert.Contains("Changed||shell Comet", Describe(expected))
                Assert.Contains("StarLayer", Describe(expected))
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsCancelledKeepsTheLibraryModified()
        Run(Sub()
                NewLibrary()
                Edit("Author", "Ann")
                Dim before = RecentMenu().Count
                ' Cancel on the save dialog must leave the flag set and the recent list unchanged.
                Dialogs.Handle(Function(f) Dialogs.Click(f, "Cancel"))
                ClickTool("MnuFXGSaveLibraryAs")
                Assert.True(Modified)
                Assert.Equal(before, RecentMenu().Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub AFailingSaveShowsTheErrorAndKeepsTheLibraryModified()
        Dim folder = NewFolder()
        Dim path = MakeLibrary(folder, "Gone", "", {"Comet"}, {})
        Run(Sub()
                Open(path)
                ' Removing the opened file's folder makes the next save fail; Reset drops the
                ' messages from opening.
                Directory.Delete(folder, True)
                Edit("Author", "Bea")
                Dialogs.Reset()
                ClickTool("MnuFXGSaveLibrary")
                Assert.Equal("Error: Unable to save the library file.", Dialogs.Seen.Single())
                Assert.True(Modified)
                ' Closing with Yes to saving keeps the program open when the save fails.
                Dialogs.Press("Yes")
                ' True from Closing means the window stays open, here because the save attempted
                ' after Yes failed.
                Assert.True(Closing())
                Assert.Equal("Error: Unable to save the library file.", Dialogs.Seen.Last())
            End Sub)
    End Sub

    <Fact>
    Public Sub ImportAddsEffectsAndPatternsRenamingClashes()
        Dim folder = NewFolder()
        ' Both libraries hold Comet and Heart, so importing Other renames those clashes with a
        ' "(1)" suffix while Willow keeps its name and the root stays Own.
        Dim own = MakeLibrary(folder, "Own", "", {"Comet"}, {"Heart"})
        Dim other = MakeLibrary(folder, "Other", "", {"Comet", "Willow"}, {"Heart"})
        Run(Sub()
                Open(own)
                Dialogs.GiveFile(other)
                ClickTool("MnuFXGImportLibrary")
                Assert.Equal({"Comet", "Comet(1)", "Willow"}, Children("EFFECTS"))
                Assert.Equal({"Heart", "Heart(1)"}, Children("PATTERNS"))
                Assert.Equal("Own", Main.Library_tree.GetNodeByKey("ROOT").Text)
                Assert.True(Modified)
            End Sub)
    End Sub

    <Fact>
    Public Sub ImportOfALockedLibraryAsksItsPassword()
        Dim folder = NewFolder()
        Dim own = MakeLibrary(folder, "Own", "", {"Comet"}, {})
        Dim locked = MakeLibrary(folder, "Locked", "secret", {"Willow"}, {})
        Run(Sub()
                Open(own)
                Dialogs.GiveFile(locked)
                ' A wrong password must import nothing; the second try with the right one adds
                ' Willow.
                Dialogs.Type("guess")
                ClickTool("MnuFXGImportLibrary")
                Assert.Equal("Error: Wrong password.", Dialogs.Seen.Last())
                Assert.Equal({"Comet"}, Children("EFFECTS"))
                Dialogs.GiveFile(locked)
                Dialogs.Type("secret")
                ClickTool("MnuFXGImportLibrary")
                Assert.Equal({"Comet", "Willow"}, Children("EFFECTS"))
            End Sub)
    End Sub

    <Fact>
    Public Sub RefreshListsTheTreeAgainFromTheLibrary()
        Dim path = MakeLibrary(NewFolder(), "Shown", "", {"Comet"}, {"Heart"})
        Run(Sub()
                Open(path)
                ' The library gains a shell and the tree loses a node behind each other's back;
                ' Refresh must show the library's contents again.
                Global.FXGEN.globals.currentLibrary.ShellLibrary.AddShell(New Shell With {.Name = "Added"})
                Main.Library_tree.GetNodeByKey("Heart").Remove()
                ClickTool("MnuRefresh")
                ' Added is expected before Comet although it was added after it.
                Assert.Equal({"Added", "Comet"}, Children("EFFECTS"))
                Assert.Equal({"Heart"}, Children("PATTERNS"))
            End Sub)
    End Sub

    <Fact>
    Public Sub LibraryPropertiesEditedInThePropertyGridChangeTheLibrary()
        Run(Sub()
                NewLibrary()
                Edit("Library name", "Renamed")
                Edit("Author", "Ann")
                Edit("Library description", "Gold willows")
                Edit("Password", "pw")
                Dim current = Global.FXGEN.globals.currentLibrary
                Assert.Equal({"Renamed", "Ann", "Gold willows", "pw"}, {current.Name, current.Author, current.Description, current.Password})
                Assert.Equal("Renamed", Main.Library_tree.GetNodeByKey("ROOT").Text)
                Assert.True(Modified)
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingWithAModifiedLibraryAsksAndCancelKeepsTheProgramOpen()
        Run(Sub()
                NewLibrary()
                Edit("Author", "Ann")
                Dialogs.Press("Cancel")
                ' Cancel on the quit prompt keeps the window open with the edit intact.
                Assert.True(Closing())
                Assert.Equal("Save Changes: The library has changed. Do you want to save it before you quit?", Dialogs.Seen.Single())
                Assert.Equal("Ann", Global.FXGEN.globals.currentLibrary.Author)
                Assert.True(Modified)

                Dialogs.Press("Yes")
                ' Yes followed by a cancelled save dialog must still keep the window open and
                ' modified.
                Dialogs.Handle(Function(f) Dialogs.Click(f, "Cancel"))
                Assert.True(Closing())
                Assert.True(Modified)

                Dialogs.Press("No")
                ' No lets the close proceed, yet the window is not disposed because only OnClosing
                ' ran.
                Assert.False(Closing())
                Assert.False(Main.IsDisposed)
            End Sub)
    End Sub

    ' ---- helpers ----

    ''' <summary>The program's own modified flag (what decides whether it asks to save).</summary>
    Private Shared ReadOnly Property Modified As Boolean
        Get
            ' Reads the program's private flag directly.
            Return CBool(GetType(Global.FXGEN.frm_Main).GetField("libraryIsModified", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main))
        End Get
    End Property

    ''' <summary>A new library, whatever was open; leaves no answer or message behind.</summary>
    Private Shared Sub NewLibrary()
        Dialogs.Reset()
        ' The save prompt only comes for a modified library, so No is queued only then; Reset
        ' drops it if unused.
        If Modified Then Dialogs.Press("No")
        ClickTool("MnuFXGNewLibrary")
        Dialogs.Reset()
    End Sub

    Private Shared Sub Open(path As String)
        ' Opening from a new library keeps an earlier unsaved library from raising a save prompt
        ' first.
        NewLibrary()
        Dialogs.GiveFile(path)
        ClickTool("MnuFXGOpenLibrary")
    End Sub

    ''' <summary>Opens the file through the program and gives back the library it shows.</summary>
    Private Shared Function Reopen(path As String) As EffectLibrary
        ' The library is read through the program, and the one returned is the library it now
        ' shows.
        Open(path)
        Return Global.FXGEN.globals.currentLibrary
    End Function

    ''' <summary>The close request the window gets from its close box; True when it stays open.</summary>
    Private Shared Function Closing() As Boolean
        Dim e As New CancelEventArgs
        ' Invoking OnClosing raises the close event with this argument without closing the form; a
        ' handler sets Cancel to keep it open.
        GetType(Form).GetMethod("OnClosing", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, {e})
        Return e.Cancel
    End Function

    ''' <summary>A left mouse press on a library tree node, scrolled into view first, as the user clicks it.</summary>
    Private Shared Sub ClickNode(key As String)
        Dim node = Main.Library_tree.GetNodeByKey(key)
        ' The node is scrolled into view first so its Bounds fall inside the tree.
        node.EnsureVisible()
        Dim r = node.Bounds
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(Main.Library_tree, {New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + r.Height \ 2, 0)})
    End Sub

    Private Shared Function Editor(caption As String) As Control
        ' Refreshed so the grid shows the rows of the object just selected before its editors are
        ' searched.
        Main.PropertyGrid.propertyGrid.Refresh()
        Return Main.PropertyGrid.propertyGrid.Controls.Find("editor", True).
            First(Function(c) DirectCast(c.Tag, PropertyGridItem).Caption = caption)
    End Function

    ''' <summary>Clicks the library root and types the value into the property grid row.</summary>
    Private Shared Sub Edit(caption As String, value As String)
        ClickNode("ROOT")
        Dim box = Editor(caption)
        box.Text = value
        ' Commits the typed text to the library, which the tests then see as a changed property
        ' and a modified flag.
        Main.PropertyGrid.propertyGrid.CommitEdit(box)
    End Sub

    Private Shared Function Children(key As String) As String()
        Dim group = Main.Library_tree.GetNodeByKey(key)
        Return Enumerable.Range(0, group.Nodes.Count).Select(Function(i) group.Nodes(i).Text).ToArray()
    End Function

    Private Shared Function RecentMenu() As List(Of String)
        Return Main.UltraToolbarsManager1.Tools.Where(Function(t) t.Key.StartsWith("MnuFXGMRU_")).Select(Function(t) t.SharedProps.Caption).ToList()
    End Function

    ''' <summary>Writes a library file: a shell per name (a star layer under a delay layer) and a
    ''' pattern per name (two dots).</summary>
    Private Shared Function MakeLibrary(folder As String, name As String, password As String, shells As String(), patterns As String()) As String
        Dim made As New EffectLibrary With {.Name = name, .Author = "Ann", .Description = "About " & name, .Password = password}
        For Each s In shells
            Dim shell As New Shell With {.Name = s, .Description = s & " shell", .BaseCaliber = 75, .ShellType = SHELL_TYPE.SHELL_GROUND}
            shell.SetInformationValue("TestingCaliber", "3")
            ' The delay layer goes at the top level and the star layer is added under the value
            ' AddLayer returned for it.
            Dim delay = shell.AddLayer(0, New DelayLayer With {.name = "wait", .duration = 1.5F})
            Dim star As New StarLayer With {.name = "stars", .particleName = "Gold", .particleCount = 40}
            star.distribution.width = 90
            shell.AddLayer(delay, star)
            made.ShellLibrary.AddShell(shell)
        Next
        For Each p In patterns
            Dim pattern As New Pattern With {.Name = p, .BuiltCaliber = 100}
            pattern.Dots.Add(New PatternDot With {.x = 1, .y = 2, .particleName = "Red"})
            pattern.Dots.Add(New PatternDot With {.x = -3.5F, .y = 4})
            made.PatternLibrary.AddPattern(pattern)
        Next
        Dim path = IO.Path.Combine(folder, name & ".lib")
        ' The test stops here if the library cannot be written; the file is named after the
        ' library.
        Assert.True(made.Save(path))
        Return path
    End Function

    Private Shared Function Describe(l As EffectLibrary) As String
        Dim text = String.Join("|", l.Name, l.Author, l.Description, l.Password)
        For i = 0 To l.ShellLibrary.GetShellCount - 1
            Dim s = l.ShellLibrary.GetShell(i)
            ' Each shell adds its fields and its whole layer tree, from layer 0, to one running
            ' string.
            text &= String.Join(" ", "|shell", s.Name, s.Description, s.BaseCaliber, s.ShellType, s.GetInformationValue("TestingCaliber"), Describe(s.GetLayer(0)))
        Next
        For i = 0 To l.PatternLibrary.GetPatternCount - 1
            Dim p = l.PatternLibrary.GetPattern(i)
            text &= String.Join(" ", "|pattern", p.Name, p.BuiltCaliber, String.Join(";", p.Dots.Select(Function(d) d.x & "," & d.y & "," & d.particleName)))
        Next
        Return text
    End Function

    Private Shared Function Describe(l As Layer) As String
        ' Each layer opens with "(", ID, name and type, then adds its children recursively before
        ' ")", so nesting is kept in the text.
        Dim text = String.Join(" ", "(", l.ID, l.name, l.GetType().Name)
        Dim star = TryCast(l, StarLayer)
        ' Joining from an empty first element puts a space before the star's settings.
        If star IsNot Nothing Then text &= String.Join(" ", "", star.particleName, star.particleCount, star.distribution.width)
        Dim delay = TryCast(l, DelayLayer)
        If delay IsNot Nothing Then text &= " " & delay.duration
        Return text & String.Concat(l.childrenList.Select(Function(c) Describe(c))) & ")"
    End Function

End Class
