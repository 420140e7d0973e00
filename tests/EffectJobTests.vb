' Drives the FXGEN main window end to end, the way a user would. Mouse events are sent by
' reflection to the library, layer and component trees. Values are committed in the property grids
' through the grid's own CommitEdit, and menu commands are run through ClickTool with a tool key.
' Every test runs its body inside Run, calls NewLibrary, and checks both the tree nodes and the
' library objects behind them, often after SaveAndReopen so what is checked has passed through
' saving and opening the library. The helpers build on one another: Centre finds where a node is
' drawn, Click, DoubleClick and Drag feed that point to Mouse, and Edit finds the row's editor
' through Editor, which refreshes the grid first.
Imports System.IO
Imports System.Reflection
Imports VSDSupport
Imports XtremePropertyGrid
Imports Node = PureComponents.TreeView.Node
Imports Tree = PureComponents.TreeView.TreeView

Public Class EffectJobTests

    ' ---- the user's hands: mouse on the trees, typing in the property grids ----

    Private Shared Sub Mouse(c As Control, method As String, p As Point, Optional clicks As Integer = 1)
        ' The delta is always 0 and the button always Left. Only the click count varies, and only
        ' DoubleClick passes 2.
        Dim e As New MouseEventArgs(MouseButtons.Left, clicks, p.X, p.Y, 0)
        ' The protected On... handler is looked up on Control and invoked, so the tree sees the
        ' event as if the mouse had produced it. A method name that does not exist makes GetMethod
        ' return Nothing, and the Invoke then throws.
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>A point on the node as drawn. The trees of the closed main window get their
    ''' window handle back first, so that they lay their nodes out as on screen.</summary>
    Private Shared Function Centre(n As TreeNode) As Point
        ' Reading Handle creates the window handle when it is missing. The value itself is thrown
        ' away.
        If Not n.TreeView.IsHandleCreated Then n.TreeView.Handle.ToInt32()
        n.EnsureVisible()
        ' There are two passes at most. If the first scan misses, TopNode scrolls the node to the
        ' top and the column is scanned again, and after a second miss the function throws.
        For tries = 1 To 2
            Dim x = n.Bounds.X + n.Bounds.Width \ 2
            ' Scans every second pixel row down the node's horizontal middle for the first y that
            ' hits this node, then steps 7 pixels further into the row. For example, if a row's
            ' first hit is at y = 41, the point returned has y = 48.
            For y = 1 To n.TreeView.ClientSize.Height Step 2
                If n.TreeView.GetNodeAt(x, y) Is n Then Return New Point(x, y + 7)
            Next
            n.TreeView.TopNode = n ' scrolled to, as the user would
        Next
        Throw New InvalidOperationException("node not drawn: " & n.Text)
    End Function

    ''' <summary>A click on the node.</summary>
    Private Shared Sub Click(tree As Tree, n As TreeNode)
        ' Centre is worked out again for each event, so a scroll caused by the mouse-down is
        ' followed by the mouse-up.
        Mouse(tree, "OnMouseDown", Centre(n))
        Mouse(tree, "OnMouseUp", Centre(n))
    End Sub

    Private Shared Sub DoubleClick(tree As Tree, n As TreeNode)
        Click(tree, n)
        ' Both the mouse double-click and the plain DoubleClick handler are raised, so tree code
        ' listening to either one reacts. The single click before them selects the node, as a real
        ' double-click does.
        Mouse(tree, "OnMouseDoubleClick", Centre(n), 2)
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, {EventArgs.Empty})
    End Sub

    Private Shared Sub Drag(tree As Tree, n As TreeNode, onto As TreeNode)
        ' The press happens on the dragged node, and both the move and the release happen on the
        ' target. No intermediate positions are sent.
        Mouse(tree, "OnMouseDown", Centre(n))
        Mouse(tree, "OnMouseMove", Centre(onto))
        Mouse(tree, "OnMouseUp", Centre(onto))
    End Sub

    ''' <summary>Types the new label into the edit box a rename opened and presses Enter.</summary>
    Private Shared Sub TypeLabel(tree As Tree, text As String)
        ' The rename's edit box is taken to be the tree's first child control. The rename test
        ' relies on no such control existing when a rename opens nothing.
        tree.Controls(0).Text = text
        ' EndEdit(False) ends the edit without cancelling it, which stands for pressing Enter.
        tree.SelectedNode.EndEdit(False)
    End Sub

    Private Shared ReadOnly Property Grid As AxXtremePropertyGrid.AxPropertyGrid
        Get
            Return Main.PropertyGrid.propertyGrid
        End Get
    End Property

    Private Shared Function Editor(g As AxXtremePropertyGrid.AxPropertyGrid, caption As String) As Control
        ' The grid's Refresh rebuilds dirty rows at once instead of on the next message-loop turn.
        ' Without it, the editors found here could belong to rows the model has already replaced.
        g.Refresh()
        ' Matches the first editor in row order whose item has this caption. Captions shared by
        ' several rows, such as Preset in the all-layers view, give the topmost one, and no match
        ' makes First throw.
        Return Descendants(g).First(Function(c) c.Name = "editor" AndAlso CType(c.Tag, PropertyGridItem).Caption = caption)
    End Function

    ''' <summary>Enters a value in the row of that caption as the user does: types it, picks it
    ''' from the row's list, ticks it, or picks the colour (an OLE colour number).</summary>
    Private Shared Sub Edit(caption As String, value As Object, Optional g As AxXtremePropertyGrid.AxPropertyGrid = Nothing)
        ' Without a grid argument, edits go to the main property grid. The testing-parameters grid
        ' is passed explicitly.
        g = If(g, Grid)
        Dim ed = Editor(g, caption)
        ' Setting Checked, BackColor or SelectedIndex from code raises none of the user events
        ' (Click, SelectionChangeCommitted, Leave or the Enter key) that the grid's editors listen
        ' on. That is why CommitEdit is called directly at the end.
        If TypeOf ed Is CheckBox Then
            CType(ed, CheckBox).Checked = CBool(value)
        ElseIf TypeOf ed Is Button Then
            ' The OLE number round-trips: CommitEdit reads the button back with
            ' ColorTranslator.ToOle, so the item gets the same integer that was passed in.
            ed.BackColor = ColorTranslator.FromOle(CInt(value))
        ElseIf TypeOf ed Is ComboBox AndAlso CType(ed, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList Then
            Dim box = CType(ed, ComboBox)
            ' Selects the list entry by its caption text. A caption not in the list gives index
            ' -1, for which CommitEdit's value reader returns Nothing, and the item is left
            ' unchanged without any error.
            box.SelectedIndex = box.Items.IndexOf(CStr(value))
        Else
            ' Covers text boxes and editable combos. Numbers pass through CStr in the current
            ' culture. Number rows parse that culture first, and whole values come back as
            ' Integer, so 200 is stored as 200 and 2.5 as a Double.
            ed.Text = CStr(value)
        End If
        g.CommitEdit(ed)
    End Sub

    Private Shared Function Shown(caption As String) As Object
        ' A String key makes FindItem search by caption, depth-first, taking the first match. A
        ' caption not shown gives Nothing rather than an error.
        Return Grid.FindItem(caption)?.Value
    End Function

    ' ---- set-ups through the program's own tools ----

    Private Shared Sub NewLibrary()
        ' The "No" answer is given before the command and Reset is called after it, so dialogs
        ' counted by later assertions are only those raised by the test's own steps.
        Dialogs.Press("No")
        ClickTool("MnuFXGNewLibrary")
        Dialogs.Reset()
    End Sub

    Private Shared Function NewEffect() As String
        ClickTool("MnuCTFXGNewEffect")
        ' The name is read from the program's current effect. The new-effect command is expected
        ' to make the new effect current.
        Return Global.FXGEN.globals.currentEffect.Name
    End Function

    Private Shared Function LibNode(key As String) As Node
        Return Main.Library_tree.GetNodeByKey(key)
    End Function

    Private Shared Function LayerNode(id As Integer) As Node
        ' Layer nodes are keyed by the layer ID as text. The effect's root layer is ID 0.
        Return Main.Layers_Tree.GetNodeByKey(CStr(id))
    End Function

    ''' <summary>Selects the layer node, then adds a layer of that kind with its context tool;
    ''' returns the new layer's ID.</summary>
    Private Shared Function AddLayer(under As Integer, tool As String) As Integer
        Click(Main.Layers_Tree, LayerNode(under))
        ' The tool key is built from the kind, so "Star" becomes MnuCTFXGAddStarLayer.
        ClickTool("MnuCTFXGAdd" & tool & "Layer")
        ' The new layer is expected to be the last child of the node it was added under. Its key
        ' is parsed back into the layer ID.
        Return CInt(LayerNode(under).Nodes(LayerNode(under).Nodes.Count - 1).Key)
    End Function

    Private Shared Function Lib_() As EffectLibrary
        Return Global.FXGEN.globals.currentLibrary
    End Function

    ''' <summary>Saves the library under a new name and opens it again through the menu.</summary>
    Private Shared Sub SaveAndReopen()
        Dim file = IO.Path.Combine(NewFolder(), "effects.lib")
        ' Both the save and the open take the same file, from a fresh folder. The assertion checks
        ' that the open really switched to it.
        Dialogs.GiveFile(file)
        ClickTool("MnuFXGSaveLibrary")
        Dialogs.GiveFile(file)
        ClickTool("MnuFXGOpenLibrary")
        Assert.Equal(file, Global.FXGEN.globals.currentLibraryPath)
    End Sub

    ''' <summary>Saves, reopens and opens the effect again with a double-click.</summary>
    Private Shared Function Reopened(effect As String) As Shell
        SaveAndReopen()
        DoubleClick(Main.Library_tree, LibNode(effect))
        ' The shell is fetched from the library that is current after reopening, by the name its
        ' node was double-clicked under.
        Return Lib_().ShellLibrary.GetShell(effect)
    End Function

    ' ---- tests ----

    <Fact>
    Public Sub NewEffectAndNewPatternAreUniquelyNamedAndOpen()
        Run(Sub()
                NewLibrary()
                Dim first = NewEffect()
                Dim second = NewEffect()
                ' New names are numbered from 1 in creation order, and the effect made last is the
                ' one opened in the layer tree.
                Assert.Equal({"Unnamed effect 1", "Unnamed effect 2"}, {first, second})
                Assert.Equal(LibNode("EFFECTS"), LibNode(second).Parent)
                Assert.Equal(second, LayerNode(0).Text)
                ' Once an effect is open, its layer tools are enabled.
                Assert.True(Main.UltraToolbarsManager1.Tools("MnuCTFXGAddStarLayer").SharedProps.Enabled)
                ClickTool("MnuCTFXGNewPattern")
                Assert.Equal(LibNode("PATTERNS"), LibNode("Unnamed pattern 1").Parent)
                Assert.NotNull(Lib_().PatternLibrary.GetPattern("Unnamed pattern 1"))
            End Sub)
    End Sub

    <Fact>
    Public Sub AddingEachKindOfLayerPutsItUnderTheSelectedLayer()
        Run(Sub()
                NewLibrary()
                Dim name = NewEffect()
                ' Each kind is added under the root layer 0, in this order. Index 3 is therefore
                ' the Delay layer.
                Dim kinds = {"Star", "Shell", "Pattern", "Delay", "Repeat", "Behavior", "Sound"}
                Dim ids = kinds.Select(Function(k) AddLayer(0, k)).ToList()
                Dim delay = ids(3)
                Click(Main.Layers_Tree, LayerNode(delay))
                ' A double-click on a component adds that kind of layer under the selected layer,
                ' here the Delay layer, instead of under the root.
                DoubleClick(Main.Components_Tree, Main.Components_Tree.GetNodeByKey("STAR"))
                Dim root = Lib_().ShellLibrary.GetShell(name).GetLayer(0)
                ' The layer type numbers come back in the same order the kinds were added, which
                ' shows the children keep the order of adding.
                Assert.Equal({1, 2, 7, 3, 6, 4, 5}, root.childrenList.Select(Function(l) l.type).ToArray())
                Assert.Equal(kinds, Enumerable.Range(0, 7).Select(Function(i) LayerNode(0).Nodes(i).Text).ToArray())
                Assert.All(ids, Sub(id) Assert.NotNull(LayerNode(id).Image))
                Assert.Equal("Star", LayerNode(delay).Nodes(0).Text)
                Assert.IsType(Of StarLayer)(Lib_().ShellLibrary.GetShell(name).GetLayer(CInt(LayerNode(delay).Nodes(0).Key)))
            End Sub)
    End Sub

    Private Shared Function Field(o As Object, name As String) As Object
        ' Reads a private instance field declared on the object's runtime type. A misspelled name
        ' makes GetField return Nothing, and GetValue then fails.
        Return o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    <Fact>
    Public Sub ClickingAnEffectOrPatternPreviewsIt()
        Run(Sub()
                NewLibrary()
                Dim name = NewEffect()
                ' The effect gets a star under a delay and a shell beside it, so the preview has
                ' layers to play.
                AddLayer(AddLayer(0, "Delay"), "Star")
                AddLayer(0, "Shell")
                ClickTool("MnuCTFXGNewPattern")
                ' A single click, not an open, is enough to show the item in the grid and to start
                ' the test viewer on it.
                Click(Main.Library_tree, LibNode(name))
                Assert.Equal(name, Shown("Effect name"))
                Assert.Equal("Playing", Field(Main.TestViewerControl1, "state"))
                Assert.Equal(name, CType(Field(Main.TestViewerControl1, "params"), TestViewer.PlayerParams).effectName)
                Assert.Equal(1, CType(Field(Main.DistributionViewerControl1, "distributions"), IList).Count)
                Click(Main.Library_tree, LibNode("Unnamed pattern 1"))
                Assert.Equal("Unnamed pattern 1", Shown("Pattern name"))
                Assert.Equal("Unnamed pattern 1", CType(Field(Main.TestViewerControl1, "params"), TestViewer.PlayerParams).effectName)
            End Sub)
    End Sub

    <Fact>
    Public Sub OpeningAnEffectShowsItsLayersPropertiesAndTestingParameters()
        Run(Sub()
                NewLibrary()
                Dim name = NewEffect()
                Dim star = AddLayer(AddLayer(0, "Delay"), "Star")
                ' A second effect is made and opened, so the double-click below has to switch the
                ' layer tree back to the first one.
                NewEffect()
                DoubleClick(Main.Library_tree, LibNode(name))
                Assert.Equal(name, LayerNode(0).Text)
                Assert.Equal("Star", LayerNode(star).Text)
                Assert.Equal("Delay", LayerNode(star).Parent.Text)
                Assert.Equal(name, Shown("Effect name"))
                ' These are the testing-parameter values a new effect starts with, as shown in the
                ' separate testing grid.
                Assert.Equal(150, CInt(Main.TestingParameters.propertyGrid.FindItem("Test caliber").Value))
                Assert.Equal(2000, CInt(Main.TestingParameters.propertyGrid.FindItem("Test duration").Value))
                ' Opening through the menu works from the library tree's selected node alone, with
                ' no layer selected.
                Main.Layers_Tree.SelectedNode = Nothing
                Main.Library_tree.SelectedNode = LibNode(name)
                ClickTool("MnuCTFXGOpenEffect")
                Assert.Equal(name, LayerNode(0).Text)
                ' The library's own node opens nothing.
                Click(Main.Library_tree, LibNode("ROOT"))
                ClickTool("MnuCTFXGOpenEffect")
                Assert.Equal(name, LayerNode(0).Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub RenamingAnEffectRenamesItUnlessTheNameIsInUse()
        Run(Sub()
                NewLibrary()
                Dim first = NewEffect()
                Dim second = NewEffect()
                Click(Main.Library_tree, LibNode(first))
                ClickTool("MnuCTFXGRenameEffect")
                TypeLabel(Main.Library_tree, "Comet")
                Assert.NotNull(Lib_().ShellLibrary.GetShell("Comet"))
                Assert.Null(Lib_().ShellLibrary.GetShell(first))
                Click(Main.Library_tree, LibNode("Comet"))
                ClickTool("MnuCTFXGRenameEffect")
                TypeLabel(Main.Library_tree, second)
                ' A clashing name brings up this message, and both the node label and the library
                ' entry keep the old name.
                Assert.Contains("Error: That name is already in use.", Dialogs.Seen)
                Assert.Equal("Comet", LibNode("Comet").Text)
                Assert.NotNull(Lib_().ShellLibrary.GetShell("Comet"))
                Click(Main.Library_tree, LibNode("EFFECTS"))
                ClickTool("MnuCTFXGRenameEffect")
                ' With a category node selected, no edit box is opened.
                Assert.Equal(0, Main.Library_tree.Controls.Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub DuplicatingAndRemovingEffectsAndPatternsChangeLibraryAndTree()
        Run(Sub()
                NewLibrary()
                Dim name = NewEffect()
                ClickTool("MnuCTFXGNewPattern")
                Click(Main.Library_tree, LibNode(name))
                ClickTool("MnuCTFXGDuplicate")
                Assert.NotNull(Lib_().ShellLibrary.GetShell(name & " 1"))
                Click(Main.Library_tree, LibNode("Unnamed pattern 1"))
                ClickTool("MnuCTFXGDuplicate")
                Assert.NotNull(LibNode("Unnamed pattern 1 1"))
                Click(Main.Library_tree, LibNode(name & " 1"))
                ' The answer is given before the remove command, whose confirmation it answers;
                ' "Yes" removes the effect and "No" below keeps the pattern.
                Dialogs.Press("Yes")
                ClickTool("MnuCTFXGRemoveEffect")
                Assert.Null(Lib_().ShellLibrary.GetShell(name & " 1"))
                Assert.Null(LibNode(name & " 1"))
                Click(Main.Library_tree, LibNode("Unnamed pattern 1"))
                Dialogs.Press("No")
                ClickTool("MnuCTFXGRemoveEffect")
                Assert.NotNull(Lib_().PatternLibrary.GetPattern("Unnamed pattern 1"))
                Dialogs.Reset()
                Click(Main.Library_tree, LibNode("PATTERNS"))
                ClickTool("MnuCTFXGRemoveEffect")
                ' Category and root nodes are ignored by remove and duplicate, and no dialog is
                ' raised for them.
                Assert.Empty(Dialogs.Seen)
                Assert.NotNull(LibNode("PATTERNS"))
                Click(Main.Library_tree, LibNode("ROOT"))
                ClickTool("MnuCTFXGRemoveEffect")
                ClickTool("MnuCTFXGDuplicate")
                Assert.Empty(Dialogs.Seen)
                ' This leaves one effect plus two patterns, the original and "Unnamed pattern 1
                ' 1", because the duplicated effect was removed: 1 + 2 = 3.
                Assert.Equal(3, Lib_().ShellLibrary.GetShellCount + Lib_().PatternLibrary.GetPatternCount)
            End Sub)
    End Sub

    <Fact>
    Public Sub RenamingDuplicatingAndRemovingLayers()
        Run(Sub()
                NewLibrary()
                Dim name = NewEffect()
                Dim star = AddLayer(0, "Star")
                Click(Main.Layers_Tree, LayerNode(star))
                ClickTool("MnuCTFXGRenameLayer")
                TypeLabel(Main.Layers_Tree, "Tail")
                Assert.Equal("Tail", Global.FXGEN.globals.currentEffect.GetLayer(star).name)
                Assert.Equal("Tail", Shown("Layer Name"))
                For i = 1 To 2
                    Click(Main.Layers_Tree, LayerNode(star))
                    ' Each duplicate is made from the same selected layer and appended after the
                    ' existing children, taking the next free numeric suffix.
                    ClickTool("MnuCTFXGDuplicateLayer")
                Next
                Dim root = Lib_().ShellLibrary.GetShell(name).GetLayer(0)
                Assert.Equal({"Tail", "Tail 1", "Tail 2"}, root.childrenList.Select(Function(l) l.name).ToArray())
                Assert.Equal("Tail 2", LayerNode(0).Nodes(2).Text)
                Click(Main.Layers_Tree, LayerNode(0).Nodes(1))
                ClickTool("MnuCTFXGRemoveLayer")
                Assert.Equal({"Tail", "Tail 2"}, root.childrenList.Select(Function(l) l.name).ToArray())
                Assert.Equal(2, LayerNode(0).Nodes.Count)
                Click(Main.Layers_Tree, LayerNode(0))
                ' The root layer cannot be removed; node 0 is still there afterwards.
                ClickTool("MnuCTFXGRemoveLayer")
                Assert.NotNull(LayerNode(0))
                ClickTool("MnuCTFXGRenameLayer")
                TypeLabel(Main.Layers_Tree, "Other")
                ' Renaming the root in the tree is refused with this message, and the root keeps
                ' the effect's name.
                Assert.Contains(Dialogs.Seen, Function(m) m.Contains("Please use the property inspector"))
                Assert.Equal(name, LayerNode(0).Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub RenamingALayerWithAnotherLanguageLoadedShowsTheNameInTheGrid()
        Dim file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "resources", "languages", "FXGenMessages.fr-FR.txt")
        ' The language file holds just this one key. The layer-name row should take its caption
        ' from it while the other captions stay as they were.
        IO.File.WriteAllText(file, "PILayerName=Nom du calque")
        Try
            Run(Sub()
                    Global.FXGEN.globals.messages.language("fr-FR")
                    NewLibrary()
                    NewEffect()
                    Dim star = AddLayer(0, "Star")
                    Click(Main.Layers_Tree, LayerNode(star))
                    ClickTool("MnuCTFXGRenameLayer")
                    TypeLabel(Main.Layers_Tree, "Tail")
                    Assert.Empty(Dialogs.Seen)
                    Assert.Equal("Tail", Shown("Nom du calque"))
                End Sub)
        Finally
            ' Deleting the file and switching back to en-US in Finally keeps later tests on
            ' English captions even when this one fails.
            IO.File.Delete(file)
            Run(Sub() Global.FXGEN.globals.messages.language("en-US"))
        End Try
    End Sub

    <Fact>
    Public Sub DraggingALayerOntoAnotherMovesItThereButNotBesideTheRoot()
        Run(Sub()
                NewLibrary()
                Dim name = NewEffect()
                Dim star = AddLayer(0, "Star")
                Dim delay = AddLayer(0, "Delay")
                Drag(Main.Layers_Tree, LayerNode(star), LayerNode(delay))
                Dim shell = Lib_().ShellLibrary.GetShell(name)
                Assert.Equal(delay, shell.GetFatherLayer(star).ID)
                Assert.Equal(LayerNode(delay), LayerNode(star).Parent)
                ' Centre's y is 7 below the root's first hit row, so minus 6 lands one pixel below
                ' that first hit, at the root row's top edge. A drop there would put the layer
                ' beside the root.
                Dim aboveRoot = Centre(LayerNode(0)) - New Size(0, 6)
                Mouse(Main.Layers_Tree, "OnMouseDown", Centre(LayerNode(delay)))
                Mouse(Main.Layers_Tree, "OnMouseMove", aboveRoot)
                Mouse(Main.Layers_Tree, "OnMouseUp", aboveRoot)
                ' The refused drop leaves a single top-level node, and the delay layer stays a
                ' child of the root.
                Assert.Equal(1, Main.Layers_Tree.Nodes.Count)
                Assert.Equal(0, shell.GetFatherLayer(delay).ID)
                Assert.Equal(LayerNode(0), LayerNode(delay).Parent)
            End Sub)
    End Sub

    ''' <summary>Opens the effect's layer in the property grid, as a click on its node does.</summary>
    Private Shared Function Layer_(shell As Shell, id As Integer) As Object
        Click(Main.Layers_Tree, LayerNode(id))
        Return shell.GetLayer(id)
    End Function

    <Fact>
    Public Sub EffectPropertiesEditedInTheGridAreSavedWithTheLibrary()
        Run(Sub()
                NewLibrary()
                NewEffect()
                ' The effect is opened through the menu with its library node selected, not with a
                ' double-click.
                Main.Library_tree.SelectedNode = LibNode(Global.FXGEN.globals.currentEffect.Name)
                ClickTool("MnuCTFXGOpenEffect")
                Edit("Base caliber", 200)
                Edit("Effect type", "Ground")
                Edit("Description", "Red peony")
                ' The name is edited last, after the other values, and the library node is renamed
                ' at once.
                Edit("Effect name", "Peony")
                Assert.Equal("Peony", LibNode("Peony").Text)
                Dim e = Reopened("Peony")
                ' The effect type is chosen by its caption and saved as the library's own
                ' constant.
                Assert.Equal({"200", "SHELL_GROUND", "Red peony"}, {CStr(e.BaseCaliber), e.ShellType.ToString(), e.Description})
            End Sub)
    End Sub

    <Fact>
    Public Sub StarLayerPropertiesReachTheLayer()
        Run(Sub()
                NewLibrary()
                Dim name = NewEffect()
                Dim id = AddLayer(0, "Star")
                Layer_(Lib_().ShellLibrary.GetShell(name), id)
                ' Tail size starts read-only. CommitEdit ignores read-only items, so Star type
                ' must be set to Comet before Tail size is edited.
                Assert.True(Grid.FindItem("Tail size").ReadOnly)
                Edit("Layer Name", "Main stars")
                Edit("Star type", "Comet")
                Edit("Tail size", 3)
                Edit("Number of stars", 40)
                Edit("Quantity by caliber", True)
                Edit("Star size", 2.5)
                Edit("Star duration", 1800)
                Edit("Duration by effect duration", True)
                Edit("Color index", 2)
                Edit("Opening", 30)
                Edit("Opening variation", 5)
                Edit("Distribution accuracy", 7)
                Edit("Distribution color", &HFF8000)
                Edit("Layer step", 3)
                Edit("Alpha", 10)
                Edit("Beta", 20)
                Edit("Width", 90)
                Edit("Height", 45)
                ' Both lists are picked by caption, and the saved distribution stores each as the
                ' number 2, asserted below.
                Edit("Surface type", "Cone")
                Edit("Creation type", "Horizontal")
                Dim s = CType(Reopened(name).GetLayer(id), StarLayer)
                Assert.Equal("Main stars", s.name)
                Assert.Equal({"Comet", "3", "40", "True", "2.5", "1800", "True", "2"},
                             {s.particleName, CStr(s.sprayCustomData.sprayAmplitude), CStr(s.particleCount), CStr(s.caliberRelated), CStr(s.particleSize), CStr(s.particleDuration), CStr(s.SDDuration), CStr(s.colorIndex)})
                Dim d = s.distribution
                Assert.Equal({30, 5, 7, 3, 10, 20, 90, 45, 2, 2}, {d.opening, d.openingVariation, d.distributionAccuracy, s.layerStep, d.alpha, d.beta, d.width, d.height, d.surfaceType, d.creationType})
                Layer_(Lib_().ShellLibrary.GetShell(name), id)
                ' Opening the layer again shows the saved colour and an editable Tail size.
                ' Clicking the root below lists the same row in the all-layers view.
                Assert.Equal(&HFF8000, CInt(Shown("Distribution color")))
                Assert.False(Grid.FindItem("Tail size").ReadOnly)
                Click(Main.Layers_Tree, LayerNode(0))
                Assert.Equal(&HFF8000, CInt(Shown("Distribution color")))
            End Sub)
    End Sub

    <Fact>
    Public Sub ShellLayerPropertiesReachTheLayer()
        Run(Sub()
                NewLibrary()
                ' The inner effect is made first, so its name is among the choices of the Inner
                ' shell row.
                Dim inner = NewEffect()
                Dim name = NewEffect()
                Dim id = AddLayer(0, "Shell")
                Layer_(Lib_().ShellLibrary.GetShell(name), id)
                Edit("Inner shell", inner)
                Edit("Inner shell count", 4)
                Edit("Inner shell by caliber", True)
                Edit("Pre-fire time", 0.5)
                Edit("Inner shell duration", 900)
                Edit("Inner shell caliber", 75)
                Edit("Burst height", 120)
                Edit("Burst height variation", 15)
                Edit("Inner shell color index", 3)
                ' Picking the preset fills the distribution fields asserted on the next line but
                ' one; Burst height variation is saved in the distribution's openingVariation.
                Edit("Preset", "Upper half sphere")
                Edit("Distribution accuracy", 6)
                Edit("Inner shell distribution color", &HFF)
                Edit("Inner shell layer step", 2)
                Dim s = CType(Reopened(name).GetLayer(id), ShellLayer)
                Assert.Equal(inner, s.effectName)
                ' The caliber-related flag is turned into 1 or 0 so that it fits in the same
                ' numeric array as the other values.
                Assert.Equal({4, 1, 0.5, 900, 75, 120, 15, 3, 6, &HFF, 2}, {s.effectCount, If(s.caliberRelated, 1, 0), s.pft, s.effectDuration, s.caliber, s.height, s.distribution.openingVariation, s.colorIndex, s.distribution.distributionAccuracy, s.layerColor, s.layerStep})
                Assert.Equal({0, 90, 180, 180, 1, 2}, {s.distribution.alpha, s.distribution.beta, s.distribution.width, s.distribution.height, s.distribution.surfaceType, s.distribution.creationType})
                Layer_(Lib_().ShellLibrary.GetShell(name), id)
                Assert.Equal(120, CInt(Shown("Burst height")))
                Assert.Equal("Upper half sphere", Shown("Preset"))
                Click(Main.Layers_Tree, LayerNode(0))
                Assert.Equal({120, 2}, {CInt(Shown("Burst height")), CInt(Shown("Inner shell layer step"))})
            End Sub)
    End Sub

    <Fact>
    Public Sub AllLayersViewIsListedAgainWithNoLayerSelected()
        Run(Sub()
                NewLibrary()
                Dim name = NewEffect()
                Dim ids = {"Star", "Shell", "Behavior"}.Select(Function(k) AddLayer(0, k)).ToArray()
                Click(Main.Layers_Tree, LayerNode(ids(0)))
                Click(Main.Layers_Tree, LayerNode(0))
                ' A new pattern empties the layer tree; the grid still lists the effect's layers,
                ' and naming another behaviour lists them again.
                ClickTool("MnuCTFXGNewPattern")
                Edit("Behavior name", "Wind")
                Assert.Equal("Wind", CType(Lib_().ShellLibrary.GetShell(name).GetLayer(ids(2)), BehaviorLayer).behaviorName)
                Grid.Refresh()
                Dim presets = Descendants(Grid).Where(Function(c) c.Name = "editor" AndAlso CType(c.Tag, PropertyGridItem).Caption = "Preset")
                ' One Preset row is expected for each star and shell layer, in layer order. Each
                ' row's Tag carries that layer's ID, read late-bound.
                Assert.Equal({ids(0), ids(1)}, presets.Select(Function(c) CInt(CType(c.Tag, PropertyGridItem).Tag.LayerID)).ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub PatternDelayRepeatBehaviorAndSoundLayerPropertiesReachTheLayers()
        Run(Sub()
                NewLibrary()
                ' The pattern is made first, so it is offered in the Pattern used list of the
                ' pattern layer.
                ClickTool("MnuCTFXGNewPattern")
                Dim name = NewEffect()
                Dim shell = Lib_().ShellLibrary.GetShell(name)
                Dim ids = {"Pattern", "Delay", "Repeat", "Behavior", "Sound"}.Select(Function(k) AddLayer(0, k)).ToArray()
                Layer_(shell, ids(0))
                Edit("Pattern used", "Unnamed pattern 1")
                Edit("Pattern caliber", 100)
                Edit("Pattern duration", 1500)
                Edit("Pan", 12)
                Edit("Tilt", 34)
                Edit("Pattern height", 56)
                Layer_(shell, ids(1))
                Edit("Delay duration", 250)
                Edit("Delay by effect duration", True)
                Layer_(shell, ids(2))
                Edit("Repeat count", 5)
                Edit("Repeat by effect duration", True)
                Layer_(shell, ids(3))
                Edit("Behavior name", "Wind")
                Edit("Activation time", 300)
                Edit("Wind speed", 8)
                Edit("Wind direction", 270)
                Layer_(shell, ids(4))
                ' The first entry in the sound file list is picked. The saved file name is
                ' expected to end in blank.mp3.
                Edit("Sound file", CType(Editor(Grid, "Sound file"), ComboBox).Items(0))
                Dim e = Reopened(name)
                Dim p = CType(e.GetLayer(ids(0)), PatternLayer)
                Assert.Equal("Unnamed pattern 1", p.patternName)
                Assert.Equal({100, 1500, 12, 34, 56}, {p.caliber, p.particleDuration, p.alpha, p.beta, p.height})
                Dim d = CType(e.GetLayer(ids(1)), DelayLayer), r = CType(e.GetLayer(ids(2)), RepeatLayer)
                Assert.Equal({"250", "True", "5", "True"}, {CStr(d.duration), CStr(d.SDDuration), CStr(r.count), CStr(r.SDCount)})
                Dim b = CType(e.GetLayer(ids(3)), BehaviorLayer)
                Assert.Equal({"Wind", "300", "8", "270"}, {b.behaviorName, CStr(b.activationTime), CStr(b.customValues(0)), CStr(b.customValues(1))})
                Assert.EndsWith("blank.mp3", CType(e.GetLayer(ids(4)), SoundLayer).filename)
            End Sub)
    End Sub

    <Fact>
    Public Sub TestingParametersAreKeptWithTheEffect()
        Run(Sub()
                NewLibrary()
                Dim name = NewEffect()
                Dim tp = Main.TestingParameters.propertyGrid
                ' The testing grid is passed in explicitly; its rows are separate from the main
                ' grid's rows.
                Edit("Test caliber", 200, tp)
                Edit("Test duration", 4500, tp)
                Edit("Color 3", &HFF, tp)
                ' OLE colour &HFF has red in its low byte, so the row showing the hex value reads
                ' FF0000.
                Assert.Equal("FF0000", tp.FindItem("Hex value #3").Value)
                ' A new pattern takes the test values typed next, a colour too, and the effect
                ' keeps its own.
                ClickTool("MnuCTFXGNewPattern")
                Edit("Test caliber", 90, tp)
                Edit("Color 2", &HFF00, tp)
                ' While the pattern is current, the test caliber typed is stored in the pattern's
                ' own information values.
                Assert.Equal("90", Global.FXGEN.globals.currentPattern.GetInformationValue("TestingCaliber"))
                NewEffect()
                Reopened(name)
                ' After another effect has been opened and the first reopened, the testing grid
                ' shows the first effect's values again, not the pattern's.
                Assert.Equal({200, 4500, &HFF}, {CInt(tp.FindItem("Test caliber").Value), CInt(tp.FindItem("Test duration").Value), CInt(tp.FindItem("Color 3").Value)})
            End Sub)
    End Sub

    <Fact>
    Public Sub OpeningAPatternOpensOnePatternEditorWhoseDotsAreSavedWithTheLibrary()
        Run(Sub()
                NewLibrary()
                ClickTool("MnuCTFXGNewPattern")
                Dim name = Global.FXGEN.globals.currentPattern.Name
                Main.Library_tree.SelectedNode = LibNode(name)
                ClickTool("MnuCTFXGOpenEffect")
                Dim editor = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Pattern Editor")
                ' Pump runs before the click on the editor's panel. The click at (150, 150) adds
                ' the dot that is counted after reopening.
                Pump()
                Mouse(editor.Controls.OfType(Of Panel)().First(), "OnMouseClick", New Point(150, 150))
                ClickTool("MnuCTFXGOpenEffect")
                ' A second open while the editor is showing brings up this message and leaves
                ' exactly one Pattern Editor form.
                Assert.Contains(Dialogs.Seen, Function(m) m.Contains("another instance of the Pattern Editor is running"))
                Assert.Single(Application.OpenForms.Cast(Of Form)(), Function(f) f.Text = "Pattern Editor")
                editor.Close()
                SaveAndReopen()
                Click(Main.Library_tree, LibNode(name))
                ' After reopening, the grid shows the pattern with the one dot placed earlier.
                Assert.Equal(1, CInt(Shown("Number of stars")))
            End Sub)
    End Sub

End Class
