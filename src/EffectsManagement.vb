' Connects the main form's library tree and layers tree to the shell and pattern libraries in
' currentLibrary, and fills grid rows with references to effects. Opening an effect clears the
' layers tree, sets currentEffect from ShellLibrary, rebuilds the tree depth-first from layer 0
' and loads TestingParams from the effect. Opening a pattern instead hands it to a separate
' PatternEditor window. New and duplicate routines pick a free name by appending a rising counter.
' The visual reference routines build a "shoot(name*colour*0*0)" string, and some of them copy the
' current TestingParams into the same grid row.
Imports VSDSupport

Module EffectsManagement
    ''' <summary>
    ''' Acts on the library tree's selected node, which must have a parent, so top-level category
    ''' nodes just beep. The parent's key picks the branch: "EFFECTS" opens a shell and "PATTERNS"
    ''' opens a pattern.
    ''' </summary>
    Public Sub OpenEffectFromLibraryMngmnt()
        If IsNothing(frmMain.Library_tree.SelectedNode) OrElse IsNothing(frmMain.Library_tree.SelectedNode.Parent) Then
            Beep()
            Exit Sub
        End If


        ' The effect is opened first, so currentEffect and the layers tree already hold the
        ' selected shell when FillProperties runs below.
        If frmMain.Library_tree.SelectedNode.Parent.Key = "EFFECTS" Then
            OpenEffectFromLibrary(frmMain.Library_tree.SelectedNode.Key)
            ' Enables the producer and every layer-editing menu entry, because an effect with a
            ' layers tree is now open.
            ToolState("MnuFXGProducer", True)
            ToolState("MnuCTFXGAddStarLayer", True)
            ToolState("MnuCTFXGAddShellLayer", True)
            ToolState("MnuCTFXGAddPatternLayer", True)
            ToolState("MnuCTFXGAddBehaviorLayer", True)
            ToolState("MnuCTFXGAddDelayLayer", True)
            ToolState("MnuCTFXGAddRepeatLayer", True)
            ToolState("MnuCTFXGAddsoundLayer", True)
            ToolState("MnuCTFXGRemoveLayer", True)
            ToolState("MnuCTFXGRenameLayer", True)
            ToolState("MnuCTFXGDuplicateLayer", True)

            ' Fill properties comutes XLR and configures the Testing Params
            '-- left the par 0 to be changed on the FillProperties function
            PropertiesInspector.FillProperties(0, True)
            producerFrom = TestViewerParams.testing.CURRENTEFFECT
        ElseIf frmMain.Library_tree.SelectedNode.Parent.Key = "PATTERNS" Then
            ' Patterns get only the producer tool, since no layers tree is built for them and the
            ' layer menu entries are left as they were.
            ToolState("MnuFXGProducer", True)
            OpenPatternFromLibrary(frmMain.Library_tree.SelectedNode.Key)
            ' The editor receives the global particles, the whole pattern library and the
            ' pattern's name before it is shown.
            Dim PatEd As New VSDComponents.PatternEditor

            PatEd.SetParticles(particlesArray)
            PatEd.SetPatternLibrary(currentLibrary.PatternLibrary)
            PatEd.SetPatternToEdit(currentPattern.Name)
            producerFrom = TestViewerParams.testing.PATTERNLIBRARY
            Dim lngret As Long
            ' FindWindow looks up a top-level window by its title, and a non-zero handle means one
            ' titled "Pattern Editor" is already open. That window is brought forward instead of
            ' running a second editor, although PatEd has already been built and configured.
            lngret = FindWindow(vbNullString, "Pattern Editor")
            If lngret Then
                MsgBox("another instance of the Pattern Editor is running" & vbCrLf & _
                       "Only one Pattern Editor Window is allowed on screen")
                AppActivate("Pattern Editor")
            Else
                PatEd.Run(False)
            End If

        Else
            ' Reached for a node whose parent key is neither "EFFECTS" nor "PATTERNS".
            Beep()
        End If


    End Sub


    ''' <summary>
    ''' EffectName must name a shell in ShellLibrary, because FillLayersTree reads currentEffect's
    ''' layers straight away. TestingParams is loaded only after the tree is built, and
    ''' elementToTest tells later code that the params belong to an effect.
    ''' </summary>
    Public Sub OpenEffectFromLibrary(ByVal EffectName As String)
        closeEffect()
        ' Shells are copied so any shell on the properties inspector should be the current shell pointer
        ' properties inspector modifies directly on this pointer
        currentEffect = currentLibrary.ShellLibrary.GetShell(EffectName)
        FillLayersTree()
        ' Copy the testing params from this effect 
        TestingParams.getFromEffect()
        TestingParams.List()
        elementToTest = "EFFECT"
    End Sub


    ''' <summary>
    ''' Clears the layers tree but does not refill it, so while a pattern is open the tree stays
    ''' empty. TestingParams is loaded from currentPattern, so that must be set first.
    ''' </summary>
    Public Sub OpenPatternFromLibrary(ByVal EffectName As String)
        closeEffect()


        currentPattern = Nothing
        currentPattern = currentLibrary.PatternLibrary.GetPattern(EffectName)
        elementToTest = "PATTERN"
        TestingParams.getFromPattern()
        TestingParams.List()


    End Sub

    ''' <summary>
    ''' Empties both the node key registry and the nodes of the layers tree, which leaves it blank
    ''' for whatever is opened next.
    ''' </summary>
    Public Sub closeEffect()
        frmMain.Layers_Tree.ClearNodeKeys()
        frmMain.Layers_Tree.Nodes.Clear()

    End Sub

    ''' <summary>
    ''' Builds the root node with the effect's name as its text and layer 0's ID as its key, then
    ''' attaches each child of layer 0 through scanLayer and expands everything.
    ''' </summary>
    Public Sub FillLayersTree()
        Dim nodeTag As New PropertyTag
        frmMain.Layers_Tree.Nodes.Add(currentEffect.Name, CStr(currentEffect.GetLayer(0).ID))
        nodeTag.LayerID = 0
        ' The root's tag is looked up under key "0", so this relies on layer 0 having ID 0. The
        ' tag records LayerID 0 for the properties inspector.
        frmMain.Layers_Tree.GetNodeByKey(CStr(0)).Tag = nodeTag

        If currentEffect.GetLayer(0).childrenList.Count > 0 Then
            For q As Integer = 0 To currentEffect.GetLayer(0).childrenList.Count - 1 Step 1
                scanLayer(currentEffect.GetLayer(0).childrenList(q), currentEffect.GetLayer(0).ID)
            Next
        End If
        frmMain.Layers_Tree.ExpandAll()
    End Sub


    ''' <summary>
    ''' Adds layer l under the node keyed by its parent's ID f, keys the new node with l.ID, tags
    ''' it, gives it an icon by type and then recurses into its children. For example, root 0 with
    ''' child 3, which has child 5, gives node "3" under "0" and then node "5" under "3". Layer IDs
    ''' therefore have to be unique within the effect, because every lookup goes by key. Layer types
    ''' not listed below get no image.
    ''' </summary>
    Public Function scanLayer(ByVal l As Layer, ByVal f As Integer)
        frmMain.Layers_Tree.GetNodeByKey(CStr(f)).Nodes.Add(l.name, CStr(l.ID))
        Dim nodetag As New PropertyTag
        nodetag.LayerID = l.ID
        frmMain.Layers_Tree.GetNodeByKey(CStr(l.ID)).Tag = nodetag
        ' Icons assignment.
        Select Case l.type
            ' Particle layers use the same icon that addLayer gives to new "STAR" layers.
            Case VSDSupport.TPELayers.PARTICLE : frmMain.Layers_Tree.GetNodeByKey(CStr(l.ID)).Image = Icons.getBitmap("ICO_PARTICLE")
            Case VSDSupport.TPELayers.SHELL : frmMain.Layers_Tree.GetNodeByKey(CStr(l.ID)).Image = Icons.getBitmap("ICO_SHELL")
            Case VSDSupport.TPELayers.PATTERN : frmMain.Layers_Tree.GetNodeByKey(CStr(l.ID)).Image = Icons.getBitmap("ICO_PATTERN")
            Case VSDSupport.TPELayers.DELAY : frmMain.Layers_Tree.GetNodeByKey(CStr(l.ID)).Image = Icons.getBitmap("ICO_DELAY")
            Case VSDSupport.TPELayers.REPEAT : frmMain.Layers_Tree.GetNodeByKey(CStr(l.ID)).Image = Icons.getBitmap("ICO_REPEAT")
            Case VSDSupport.TPELayers.BEHAVIOR : frmMain.Layers_Tree.GetNodeByKey(CStr(l.ID)).Image = Icons.getBitmap("ICO_BEHAVIOR")
            Case VSDSupport.TPELayers.SOUND : frmMain.Layers_Tree.GetNodeByKey(CStr(l.ID)).Image = Icons.getBitmap("ICO_SOUND")
        End Select
        For q As Integer = 0 To l.childrenList.Count - 1 Step 1
            scanLayer(l.childrenList(q), l.ID)

        Next
    End Function

    ''' <summary>
    ''' Walks the layer tree in pre-order and calls FillPropertiesAllLayers on each layer, a parent
    ''' before its children.
    ''' </summary>
    Public Function scanLayerForProperties(ByVal l As Layer)
        PropertiesInspector.FillPropertiesAllLayers(l)
        For q As Integer = 0 To l.childrenList.Count - 1 Step 1
            scanLayerForProperties(l.childrenList(q))
        Next
    End Function


    ''' <summary>
    ''' Creates a layer of the kind named by Ltype, adds it to the open shell under the selected
    ''' node's layer, and mirrors it in the tree. The selected node's key is taken as the parent
    ''' layer ID. Any Ltype outside the listed cases changes nothing.
    ''' </summary>
    Sub addLayer(ByVal Ltype As String)
        Dim z As Integer

        Dim nodeTag As New PropertyTag
        If frmMain.Layers_Tree.SelectedNode Is Nothing Then
            Beep()
            Exit Sub
        End If

        Select Case Ltype
            Case "STAR"
                Dim lay As New StarLayer
                lay.name = messages.getMessage("FXGCTStar")
                ' Star, shell and pattern layers start white at step 0, while behavior, delay,
                ' repeat and sound layers are given only a name.
                lay.layerColor = RGB(255, 255, 255)
                lay.layerStep = 0
                ' A selected key of "4" gives AddLayer(4, lay). The root key "0" takes the Else
                ' branch, which passes the same parent ID 0.
                If Not frmMain.Layers_Tree.SelectedNode.Key = 0 Then
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(CInt(frmMain.Layers_Tree.SelectedNode.Key), lay)
                Else
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(0, lay)
                End If
                ' The ID returned by AddLayer is used both as the new node's key and as its tag's
                ' LayerID, the same scheme FillLayersTree uses. This keeps later lookups by layer
                ' ID working.
                nodeTag.LayerID = z

                frmMain.Layers_Tree.SelectedNode.Nodes.Add(messages.getMessage("FXGCTStar"), CStr(z))
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Tag = nodeTag
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Image = Icons.getBitmap("ICO_PARTICLE")
            Case "BEHAVIOR"
                Dim lay As New VSDSupport.BehaviorLayer
                lay.name = messages.getMessage("FXGCTBehavior")
                If Not frmMain.Layers_Tree.SelectedNode.Key = 0 Then
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(CInt(frmMain.Layers_Tree.SelectedNode.Key), lay)
                Else
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(0, lay)
                End If
                nodeTag.LayerID = z
                frmMain.Layers_Tree.SelectedNode.Nodes.Add(messages.getMessage("FXGCTBehavior"), CStr(z))
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Tag = nodeTag
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Image = Icons.getBitmap("ICO_BEHAVIOR")
            Case "SHELL"
                Dim lay As New VSDSupport.ShellLayer
                lay.name = messages.getMessage("FXGCTShell")
                lay.layerColor = RGB(255, 255, 255)
                lay.layerStep = 0
                If Not frmMain.Layers_Tree.SelectedNode.Key = 0 Then
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(CInt(frmMain.Layers_Tree.SelectedNode.Key), lay)
                Else
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(0, lay)
                End If
                nodeTag.LayerID = z
                frmMain.Layers_Tree.SelectedNode.Nodes.Add(messages.getMessage("FXGCTShell"), CStr(z))
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Tag = nodeTag
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Image = Icons.getBitmap("ICO_SHELL")

            Case "PATTERN"
                Dim lay As New VSDSupport.PatternLayer
                lay.name = messages.getMessage("FXGCTPattern")
                lay.layerColor = RGB(255, 255, 255)
                lay.layerStep = 0
                If Not frmMain.Layers_Tree.SelectedNode.Key = 0 Then
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(CInt(frmMain.Layers_Tree.SelectedNode.Key), lay)
                Else
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(0, lay)
                End If

                nodeTag.LayerID = z
                frmMain.Layers_Tree.SelectedNode.Nodes.Add(messages.getMessage("FXGCTPattern"), CStr(z))
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Tag = nodeTag
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Image = Icons.getBitmap("ICO_PATTERN")
            Case "DELAY"
                Dim lay As New VSDSupport.DelayLayer
                lay.name = messages.getMessage("FXGCTDelay")
                If Not frmMain.Layers_Tree.SelectedNode.Key = 0 Then
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(CInt(frmMain.Layers_Tree.SelectedNode.Key), lay)
                Else
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(0, lay)
                End If
                nodeTag.LayerID = z
                frmMain.Layers_Tree.SelectedNode.Nodes.Add(messages.getMessage("FXGCTDelay"), CStr(z))

                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Tag = nodeTag
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Image = Icons.getBitmap("ICO_DELAY")
            Case "REPEAT"
                Dim lay As New VSDSupport.RepeatLayer
                lay.name = messages.getMessage("FXGCTRepeat")
                If Not frmMain.Layers_Tree.SelectedNode.Key = 0 Then
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(CInt(frmMain.Layers_Tree.SelectedNode.Key), lay)
                Else
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(0, lay)
                End If
                nodeTag.LayerID = z
                frmMain.Layers_Tree.SelectedNode.Nodes.Add(messages.getMessage("FXGCTRepeat"), CStr(z))
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Tag = nodeTag
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Image = Icons.getBitmap("ICO_REPEAT")

            Case "SOUND"
                Dim lay As New VSDSupport.SoundLayer
                lay.name = messages.getMessage("FXGCTSound")
                If Not frmMain.Layers_Tree.SelectedNode.Key = 0 Then
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(CInt(frmMain.Layers_Tree.SelectedNode.Key), lay)
                Else
                    z = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).AddLayer(0, lay)
                End If
                nodeTag.LayerID = z
                frmMain.Layers_Tree.SelectedNode.Nodes.Add(messages.getMessage("FXGCTSound"), CStr(z))
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Tag = nodeTag
                frmMain.Layers_Tree.GetNodeByKey(CStr(z)).Image = Icons.getBitmap("ICO_SOUND")

        End Select
    End Sub


    ''' <summary>
    ''' Creates a shell with base caliber 150 under the first unused name of the form
    ''' "&lt;FXGUnnamedEffect&gt; n", registers it, adds it to the library tree and opens it. Only
    ''' ShellLibrary is searched for name clashes, and patterns are not.
    ''' </summary>
    Sub newEffect()
        Dim newShell As New Shell
        newShell.BaseCaliber = 150
        Dim cont As Integer
        frmMain.Layers_Tree.ClearNodeKeys()
        frmMain.Layers_Tree.Nodes.Clear()
        cont = 1
        ' If "... 1" and "... 2" already exist as shells, the loop stops with cont = 3.
        Do While Not IsNothing(currentLibrary.ShellLibrary.GetShell(messages.getMessage("FXGUnnamedEffect") & " " & cont))
            cont = cont + 1
        Loop

        newShell.Name = messages.getMessage("FXGUnnamedEffect") & " " & cont
        currentEffect = newShell
        currentLibrary.ShellLibrary.AddShell(currentEffect)


        currentLibrary.ShellLibrary.GetShell(currentEffect.Name).Name = currentEffect.Name

        ' Stores the default testing caliber and duration on the shell as strings.
        currentLibrary.ShellLibrary.GetShell(currentEffect.Name).SetInformationValue("TestingCaliber", "150")
        Call currentLibrary.ShellLibrary.GetShell(currentEffect.Name).SetInformationValue("TestingDuration", "2000")


        ' The library node uses the effect name as both its text and its key, so the lookup on the
        ' next line finds it by name.
        frmMain.Library_tree.GetNodeByKey("EFFECTS").Nodes.Add(currentEffect.Name, currentEffect.Name)
        frmMain.Library_tree.GetNodeByKey(currentEffect.Name).Image = Icons.getBitmap("ICO_SHELL")

        ' Opening rebuilds the layers tree and reloads TestingParams from the shell. The values
        ' set after it therefore override what was loaded, and attachToEffect then writes them
        ' back onto the effect. Setting them before this call would let the reload replace them.
        Call OpenEffectFromLibrary(currentEffect.Name)
        TestingParams.Caliber = "150"
        TestingParams.duration = "2000"
        TestingParams(0) = "000000"
        TestingParams.List()
        TestingParams.attachToEffect()

    End Sub

    ''' <summary>
    ''' Creates and registers a pattern under the first unused "&lt;FXGUnnamedPattern&gt; n" name,
    ''' checking only PatternLibrary. It also clears the layers tree and sets elementToTest to
    ''' "PATTERN". No editor is opened and producerFrom is left unchanged.
    ''' </summary>
    Sub newPattern()
        Dim newpattern As New Pattern
        newpattern.BuiltCaliber = 150
        Dim cont As Integer
        frmMain.Layers_Tree.ClearNodeKeys()
        frmMain.Layers_Tree.Nodes.Clear()
        cont = 1
        Do While Not IsNothing(currentLibrary.PatternLibrary.GetPattern(messages.getMessage("FXGUnnamedPattern") & " " & cont))
            cont = cont + 1
        Loop
        newpattern.Name = messages.getMessage("FXGUnnamedPattern") & " " & cont
        currentPattern = newpattern
        elementToTest = "PATTERN"
        currentLibrary.PatternLibrary.AddPattern(currentPattern)
        frmMain.Library_tree.GetNodeByKey("PATTERNS").Nodes.Add(currentPattern.Name, currentPattern.Name)
        frmMain.Library_tree.GetNodeByKey(currentPattern.Name).Image = Icons.getBitmap("ICO_PATTERN")
        ' Testing defaults for a new pattern are caliber 100 and duration 2000. attachToPattern
        ' stores them on currentPattern.
        TestingParams.Caliber = 100
        TestingParams.duration = 2000
        TestingParams.List()
        TestingParams.attachToPattern()
    End Sub

    ''' <summary>
    ''' Returns src.CloneShell renamed with a counter suffix, and the caller decides what to do with
    ''' the result.
    ''' </summary>
    Function duplicateEffect(ByVal src As Shell) As Shell
        Dim newShell As New Shell
        Dim cont As Integer
        Dim newname As String

        newname = src.Name

        newShell = src.CloneShell

        cont = 1

        ' The counter is appended to the source name, so duplicating "Comet 2" gives "Comet 2
        ' 1", or "Comet 2 2" if that is taken by an effect or a pattern. The clone is not added
        ' to the library here.
        Do While nameExists(newname & " " & cont)
            cont = cont + 1
        Loop

        newname = newname & " " & cont
        newShell.Name = newname
        Return newShell
    End Function


    Function duplicatePattern(ByVal src As Pattern) As Pattern
        Dim newPattern As New Pattern
        Dim cont As Integer
        Dim newname As String

        newname = src.Name

        ' The copy is made through src's index in the current PatternLibrary, so src must be found
        ' there by name.
        newPattern = currentLibrary.PatternLibrary.CopyPattern(currentLibrary.PatternLibrary.GetPatternIndex(src.Name))

        cont = 1

        ' The counter only moves forward: this loop skips suffixes used by shells, and the
        ' next one carries on from there past suffixes used by patterns or shells.
        Do While Not IsNothing(currentLibrary.ShellLibrary.GetShell(newname & " " & cont))
            cont = cont + 1
        Loop

        ' If "Ring 1" is a shell and "Ring 2" is a pattern, the first loop stops at 2 and this
        ' loop moves on to 3, giving "Ring 3".
        Do While nameExists(newname & " " & cont)
            cont = cont + 1
        Loop


        newname = newname & " " & cont
        newPattern.Name = newname
        Return newPattern
    End Function

    ''' <summary>
    ''' Writes the shell's reference into the VISUALREFERENCE field of the given grid row, with the
    ''' colour part taken from reBuildColorString. Unlike AssignVisualReferenceAndData, it does not
    ''' check e for Nothing or an empty name.
    ''' </summary>
    Sub AssignVisualReference(ByVal e As Shell, ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow)
        Dim effname, colorString, visualReference As String
        effname = e.Name
        colorString = reBuildColorString(e)
        visualReference = "shoot(" & effname & "*" & colorString & "*0*0)"
        changeFieldValue(row.Index, "VISUALREFERENCE", visualReference)
    End Sub

    ''' <summary>
    ''' Patterns always use the fixed colour string "000000", so a pattern named "Ring" gives
    ''' "shoot(Ring*000000*0*0)".
    ''' </summary>
    Sub AssignVisualReference(ByVal e As Pattern, ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow)
        Dim effname, colorString, visualReference As String
        effname = e.Name
        colorString = "000000"
        visualReference = "shoot(" & effname & "*" & colorString & "*0*0)"
        changeFieldValue(row.Index, "VISUALREFERENCE", visualReference)
    End Sub

    ''' <summary>
    ''' Does nothing for a missing or unnamed shell. Otherwise it fills the reference, description
    ''' and type, and then copies the current TestingParams caliber and duration into CAL and DUR.
    ''' Those values come from TestingParams rather than from e, so they must already have been
    ''' loaded for this shell.
    ''' </summary>
    Sub AssignVisualReferenceAndData(ByVal e As Shell, ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow)
        If IsNothing(e) OrElse e.Name = "" Then Exit Sub
        Dim effname, colorString, visualReference As String
        effname = e.Name
        colorString = reBuildColorString(e)
        visualReference = "shoot(" & effname & "*" & colorString & "*0*0)"
        changeFieldValue(row.Index, "VISUALREFERENCE", visualReference)
        changeFieldValue(row.Index, "EFFECTDESCRIPTION", e.Description)
        changeFieldValue(row.Index, "EFFECTTYPE", e.Name)
        changeFieldValue(row.Index, "CAL", TestingParams.Caliber)
        changeFieldValue(row.Index, "DUR", TestingParams.duration)
    End Sub

    ''' <summary>
    ''' Same as the shell version except that no EFFECTDESCRIPTION is written.
    ''' </summary>
    Sub AssignVisualReferenceAndData(ByVal e As Pattern, ByVal row As Infragistics.Win.UltraWinGrid.UltraGridRow)
        If IsNothing(e) OrElse e.Name = "" Then Exit Sub
        Dim effname, colorString, visualReference As String
        effname = e.Name
        colorString = "000000"
        visualReference = "shoot(" & effname & "*" & colorString & "*0*0)"
        changeFieldValue(row.Index, "VISUALREFERENCE", visualReference)
        changeFieldValue(row.Index, "EFFECTTYPE", e.Name)
        changeFieldValue(row.Index, "CAL", TestingParams.Caliber)
        changeFieldValue(row.Index, "DUR", TestingParams.duration)
    End Sub


    ''' <summary>
    ''' Returns Nothing for a missing or unnamed shell or when building the colour string throws.
    ''' Otherwise it returns the same string the Assign routines write into the grid.
    ''' </summary>
    Function getVisualReference(ByVal e As Shell) As String
        Dim effname, colorString, visualReference As String
        If IsNothing(e) OrElse e.Name = "" Then Return Nothing
        Try
            effname = e.Name
            colorString = reBuildColorString(e)
            visualReference = "shoot(" & effname & "*" & colorString & "*0*0)"
        Catch
            Return Nothing
        End Try
        Return visualReference
    End Function

    ''' <summary>
    ''' Pattern form of the reference, which always uses colour "000000" and gives Nothing for a
    ''' missing or unnamed pattern.
    ''' </summary>
    Function getVisualReference(ByVal e As Pattern) As String
        Dim effname, colorString, visualReference As String
        If IsNothing(e) OrElse e.Name = "" Then Return Nothing
        Try
            effname = e.Name
            colorString = "000000"
            visualReference = "shoot(" & effname & "*" & colorString & "*0*0)"
        Catch
            Return Nothing
        End Try
        Return visualReference
    End Function

End Module
