' Applies an edit made in the property grid to the in-memory library or effect it describes. The
' changed item's caption is compared, in order, against localized captions from
' messages.getMessage. The first match writes e.item.Value into currentLibrary, into
' currentEffect, or into the layer of currentEffect whose ID is in e.item.Tag.layerID. Several
' branches then bring other views in line: tree node texts and keys, the library list, the
' property grid itself, or the distribution viewer, which is always rescanned from layer 0. Unless
' a branch exits early, a final loop also matches the caption against behavior parameter names
' read from pm.
Partial Class frm_Main
    Inherits System.Windows.Forms.Form

#Region "Form code"

    ''' <summary>
    ''' Branches that end in Exit Sub skip the behavior-parameter loop at the bottom. Every other
    ''' branch reaches that loop, and so does any caption that matches no branch at all.
    ''' </summary>
    Private Sub PropertyGrid_ValueChanged1(ByVal sender As Object, ByVal e As AxXtremePropertyGrid._DPropertyGridEvents_ValueChangedEvent)
        ' This is set before any caption is checked, so even a change that no branch handles marks
        ' the library as modified.
        libraryIsModified = True
        'Effectively change the changed value
        Dim caption As String = e.item.Caption
        ' Captions are matched as displayed text. The grid items must therefore be created with
        ' captions from the same message keys and language. If two keys gave identical text, the
        ' later branch could never be reached.
        If caption = messages.getMessage("PILibraryName") Then
            'Name for a library
            currentLibrary.Name = e.item.Value
            ' The root node of Library_tree is retitled directly, and ListLibrary then refreshes
            ' the library list.
            Me.Library_tree.GetNodeByKey("ROOT").Text = e.item.Value
            LibraryManagement.ListLibrary()
        ElseIf caption = messages.getMessage("PILibraryAuthor") Then
            'Author for a library
            currentLibrary.Author = e.item.Value
        ElseIf caption = messages.getMessage("PILibraryDescription") Then
            'Description for a library
            currentLibrary.Description = e.item.Value
        ElseIf caption = messages.getMessage("PILibraryPassword") Then
            'Password for a library
            currentLibrary.Password = e.item.Value
        ElseIf caption = messages.getMessage("PIEffectName") Then
            'Effect's name
            Try
                ' Order matters in this rename. The steps in this Try find things by
                ' currentEffect.Name, which still holds the old name until the assignment after
                ' the Try. Layer 0's node is retitled and then re-keyed with the layer 0 ID of the
                ' shell stored in the library under that old name.
                Me.Layers_Tree.GetNodeByKey(currentEffect.GetLayer(0).ID).Text = e.item.Value
                Me.Layers_Tree.GetNodeByKey(currentEffect.GetLayer(0).ID).Key = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).GetLayer(0).ID
                Me.Library_tree.GetNodeByKey(currentEffect.Name).Text = e.item.Value
                ' The library node is re-keyed with the new name, so later lookups by the new name
                ' find this node.
                Me.Library_tree.GetNodeByKey(currentEffect.Name).Key = e.item.Value
                currentLibrary.ShellLibrary.GetShell(currentEffect.Name).Name = e.item.Value
                LibraryManagement.ListLibrary()
            Catch
                ' Any failure in the Try shows the error and skips the remaining steps of the Try;
                ' a node lookup that finds nothing is one such failure. The effect itself is still
                ' renamed below.
                MsgBox(Err.Description)
            End Try
            ' The rename happens only after the lookups above, whether or not they succeeded.
            currentEffect.Name = e.item.Value

            ' This runs even when the Try failed. On success the list is refreshed twice, once
            ' inside the Try and once here.
            LibraryManagement.ListLibrary()
        ElseIf caption = messages.getMessage("PIEffectDescription") Then
            'Effect's description
            currentEffect.Description = e.item.Value
        ElseIf caption = messages.getMessage("PIEffectBaseCaliber") Then
            'Effect's basecaliber
            currentEffect.BaseCaliber = e.item.Value
        ElseIf caption = messages.getMessage("PIEffectType") Then
            'Effect's type
            currentEffect.ShellType = e.item.Value
        ElseIf caption = messages.getMessage("PILayerName") Then
            'Layer's name
            currentEffect.GetLayer(e.item.Tag.layerID).name = e.item.Value
            ' Layer nodes in Layers_Tree are keyed by layer ID, so the same Tag value finds the
            ' node to retitle.
            Me.Layers_Tree.GetNodeByKey(e.item.Tag.layerID).Text = e.item.Value

        ElseIf caption = messages.getMessage("PIStarType") Then
            'Layer's types
            Dim layerInstance As StarLayer
            ' The returned layer is converted to StarLayer, and the conversion fails at run time
            ' if the layer with this ID is of another type. This caption must therefore appear
            ' only on star layers' items, and the same holds for each typed branch below.
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.particleName = e.item.Value

            ' Tag.additionalInfo holds the grid ID of a companion item. When the chosen particle
            ' has custom data, that item becomes editable. Otherwise its value is reset to 0 and
            ' it is locked, so a particle without custom data never keeps an old value.
            If pm.HaveParticleCustomData(e.item.Value) Then
                frmMain.PropertyGrid.propertyGrid.FindItem(CInt(e.item.Tag.additionalInfo)).ReadOnly = False
            Else
                frmMain.PropertyGrid.propertyGrid.FindItem(CInt(e.item.Tag.additionalInfo)).Value = 0
                frmMain.PropertyGrid.propertyGrid.FindItem(CInt(e.item.Tag.additionalInfo)).ReadOnly = True
            End If

        ElseIf caption = messages.getMessage("PITailSize") Then
            'Layer's tail size
            Dim layerInstance As StarLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            ' Tail size is stored as the spray amplitude of the layer's custom data.
            layerInstance.sprayCustomData.sprayAmplitude = e.item.Value

        ElseIf caption = messages.getMessage("PINumberOfStars") Then
            'Layer's number of stars
            Dim layerInstance As StarLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.particleCount = e.item.Value

        ElseIf caption = messages.getMessage("PIQuantityRelated") Then
            'Layer's quantity related
            Dim layerInstance As StarLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.caliberRelated = e.item.Value

        ElseIf caption = messages.getMessage("PIStarSize") Then
            'Star's size
            Dim layerInstance As StarLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.particleSize = e.item.Value

        ElseIf caption = messages.getMessage("PIStarDuration") Then
            'Star's duration
            Dim layerInstance As StarLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.particleDuration = e.item.Value

        ElseIf caption = messages.getMessage("PIStarLayerStep") Then
            'Star's layer step
            Dim layerInstance As StarLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.layerStep = e.item.Value
            ' After a star change that affects the preview, the viewer is cleared, rescanned from
            ' layer 0 and repainted. The rescan covers the whole effect, not just this layer. The
            ' same three calls follow preset, star color and star distribution edits.
            frmMain.DistributionViewerControl1.ClearDistributions()
            DistributionViewerHelper.scanLayerForDistributionData(currentEffect.GetLayer(0))
            DistributionViewerControl1.Refresh()

        ElseIf caption = messages.getMessage("PIShellLayerStep") Then
            'Shell's layer step
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.layerStep = e.item.Value

        ElseIf caption = messages.getMessage("PIDistOpening") Then
            'Star's opening
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            ' Opening, its variation, accuracy and the distribution edits further down exist on
            ' both star and shell layers, so the layer type decides which class to convert to.
            ' Both arms exit early. A layer of any other type changes nothing and falls through to
            ' the behavior loop.
            If layerInstance.type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance2 As StarLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.opening = e.item.Value
                Exit Sub

            ElseIf layerInstance.type = VSDSupport.TPELayers.SHELL Then
                Dim layerInstance2 As ShellLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.opening = e.item.Value
                Exit Sub

            End If


        ElseIf caption = messages.getMessage("PIDistOpeningVariation") Then
            'Star's opening variation
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            If layerInstance.type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance2 As StarLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.openingVariation = e.item.Value
                Exit Sub

            ElseIf layerInstance.type = VSDSupport.TPELayers.SHELL Then
                Dim layerInstance2 As ShellLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.openingVariation = e.item.Value
                Exit Sub

            End If

        ElseIf caption = messages.getMessage("PIDistAccuracy") Then
            'Star's accuracy
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            If layerInstance.type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance2 As StarLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.distributionAccuracy = e.item.Value
                Exit Sub

            ElseIf layerInstance.type = VSDSupport.TPELayers.SHELL Then
                Dim layerInstance2 As ShellLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.distributionAccuracy = e.item.Value
                Exit Sub

            End If

        ElseIf caption = messages.getMessage("PIStarDistColor") Then
            'Star's color

            Dim layerInstance As StarLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            ' Star colors pass through reverseColor before they are stored. The shell color branch
            ' stores the grid value unchanged.
            layerInstance.layerColor = reverseColor(e.item.Value)
            frmMain.DistributionViewerControl1.ClearDistributions()
            DistributionViewerHelper.scanLayerForDistributionData(currentEffect.GetLayer(0))
            DistributionViewerControl1.Refresh()

        ElseIf caption = messages.getMessage("PIShellDistColor") Then
            'Shell's color
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            ' The shell color is stored exactly as the grid supplies it, with no reverseColor
            ' step.
            layerInstance.layerColor = e.item.Value

        ElseIf caption = messages.getMessage("PIDurationBySD") Then
            'Star's duration by SD
            Dim layerInstance As StarLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.SDDuration = e.item.Value

        ElseIf caption = messages.getMessage("PIColorIndex") Or caption = messages.getMessage("PIShellColorIndex") Then
            'Layer's color index
            If currentEffect.GetLayer(e.item.Tag.layerID).type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance As StarLayer
                layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance.colorIndex = e.item.Value
            Else
                Dim layerInstance As ShellLayer
                layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance.colorIndex = e.item.Value
            End If


        ElseIf caption = messages.getMessage("PIDelayDuration") Then
            'Delay's duration
            Dim layerInstance As DelayLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.duration = e.item.Value

        ElseIf caption = messages.getMessage("PIDelaySD") Then
            'Delay's duration by SD
            Dim layerInstance As DelayLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.SDDuration = e.item.Value

        ElseIf caption = messages.getMessage("PIRepeatCount") Then
            'Repeat's count
            Dim layerInstance As RepeatLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.count = e.item.Value

        ElseIf caption = messages.getMessage("PIRepeatSD") Then
            'Repeat's count by SD
            Dim layerInstance As RepeatLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.SDCount = e.item.Value

        ElseIf caption = messages.getMessage("PIBehaviorName") Then
            'Behaviors's name
            Dim layerInstance As BehaviorLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.behaviorName = e.item.Value

            ' After a behavior change the grid is rebuilt, so it reads the updated layer. If
            ' Categories(1) is the effect-properties category, the whole grid is cleared and
            ' refilled by scanning from layer 0. Otherwise only the behavior view is refilled.
            If PropertyGrid.propertyGrid.Categories(1).Caption = messages.getMessage("PIEffectProperties") Then
                PropertyGrid.propertyGrid.Categories.Clear()
                EffectsManagement.scanLayerForProperties(currentEffect.GetLayer(0))
            Else
                PropertiesInspector.FillProperties(VSDSupport.TPELayers.BEHAVIOR, True)
            End If

        ElseIf caption = messages.getMessage("PIActivationTime") Then
            'Behaviors's activation time
            Dim layerInstance As BehaviorLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.activationTime = e.item.Value

        ElseIf caption = messages.getMessage("PIShellName") Then
            'Shell's name
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            ' Both shell-name captions write the same effectName field.
            layerInstance.effectName = e.item.Value

        ElseIf caption = messages.getMessage("PIShellName2") Then
            'Shell's name
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.effectName = e.item.Value

        ElseIf caption = messages.getMessage("PIPatternName2") Then
            'Pattern's name
            Dim layerInstance As PatternLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.patternName = e.item.Value
        ElseIf caption = messages.getMessage("PIPatternCaliber") Then
            'Pattern's caliber
            Dim layerInstance As PatternLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.caliber = e.item.Value
        ElseIf caption = messages.getMessage("PIPatternDuration") Then
            'Pattern's duration
            Dim layerInstance As PatternLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.particleDuration = e.item.Value
        ElseIf caption = messages.getMessage("PIPatternPan") Then
            'Pattern's pan
            Dim layerInstance As PatternLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            ' Pan is stored as alpha, and tilt on the next branch as beta.
            layerInstance.alpha = e.item.Value
        ElseIf caption = messages.getMessage("PIPatternTilt") Then
            'Pattern's tilt
            Dim layerInstance As PatternLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.beta = e.item.Value
        ElseIf caption = messages.getMessage("PIPatternHeight") Then
            'Pattern's height
            Dim layerInstance As PatternLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.height = e.item.Value
        ElseIf caption = messages.getMessage("PIShellCount") Then
            'Shell's count
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.effectCount = e.item.Value

        ElseIf caption = messages.getMessage("PIShellPFT") Then
            'Shell's presentation frame time
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.pft = e.item.Value

        ElseIf caption = messages.getMessage("PIShellDuration") Then
            'Shell's duration
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.effectDuration = e.item.Value

        ElseIf caption = messages.getMessage("PIShellCaliber") Then
            'Shell's caliber
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.caliber = e.item.Value

        ElseIf caption = messages.getMessage("PIShellCaliberRelated") Then
            'Shell's caliber related
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.caliberRelated = e.item.Value

        ElseIf caption = messages.getMessage("PIShellHeight") Then
            'Shell's height
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.height = e.item.Value

        ElseIf caption = messages.getMessage("PIShellHeightVariation") Then
            'Shell's height variation
            Dim layerInstance As ShellLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            ' For a shell, height variation is written into distribution.openingVariation. That is
            ' the same field the opening-variation caption writes for shell layers.
            layerInstance.distribution.openingVariation = e.item.Value

        ElseIf caption = messages.getMessage("PISoundFileName") Then
            'Sound's file name
            Dim layerInstance As SoundLayer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            layerInstance.filename = e.item.Value

        ElseIf caption = messages.getMessage("PIPresets") Then
            'Layer's preset
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            Dim presetInstance As New Preset
            presetInstance = PresetsManagement.getPreset(e.item.Value)

            ' applyPreset receives the preset name from the grid together with the layer. The
            ' viewer is then rebuilt from layer 0 whatever the layer's type.
            PresetsManagement.applyPreset(e.item.Value, layerInstance)
            frmMain.DistributionViewerControl1.ClearDistributions()
            DistributionViewerHelper.scanLayerForDistributionData(currentEffect.GetLayer(0))
            DistributionViewerControl1.Refresh()
            presetInstance = Nothing
        ElseIf caption = messages.getMessage("PIAlfa") Then
            'Distribution's alpha
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            ' For star layers the viewer is rebuilt before exiting, while shell layers only store
            ' the value. Beta, width, height, creation type and surface type below follow the same
            ' pattern.
            If layerInstance.type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance2 As StarLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.alpha = e.item.Value
                frmMain.DistributionViewerControl1.ClearDistributions()
                DistributionViewerHelper.scanLayerForDistributionData(currentEffect.GetLayer(0))
                DistributionViewerControl1.Refresh()
                Exit Sub

            ElseIf layerInstance.type = VSDSupport.TPELayers.SHELL Then
                Dim layerInstance2 As ShellLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.alpha = e.item.Value
                Exit Sub

            End If

        ElseIf caption = messages.getMessage("PIBeta") Then
            'Distribution's beta
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            If layerInstance.type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance2 As StarLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.beta = e.item.Value
                frmMain.DistributionViewerControl1.ClearDistributions()
                DistributionViewerHelper.scanLayerForDistributionData(currentEffect.GetLayer(0))
                DistributionViewerControl1.Refresh()
                Exit Sub

            ElseIf layerInstance.type = VSDSupport.TPELayers.SHELL Then
                Dim layerInstance2 As ShellLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.beta = e.item.Value
                Exit Sub

            End If
        ElseIf caption = messages.getMessage("PIWidth") Then
            'Distribution's width
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            If layerInstance.type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance2 As StarLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.width = e.item.Value
                frmMain.DistributionViewerControl1.ClearDistributions()
                DistributionViewerHelper.scanLayerForDistributionData(currentEffect.GetLayer(0))
                DistributionViewerControl1.Refresh()
                Exit Sub

            ElseIf layerInstance.type = VSDSupport.TPELayers.SHELL Then
                Dim layerInstance2 As ShellLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.width = e.item.Value
                Exit Sub

            End If
        ElseIf caption = messages.getMessage("PIHeight") Then
            'Distribution's height
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            If layerInstance.type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance2 As StarLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.height = e.item.Value
                frmMain.DistributionViewerControl1.ClearDistributions()
                DistributionViewerHelper.scanLayerForDistributionData(currentEffect.GetLayer(0))
                DistributionViewerControl1.Refresh()
                Exit Sub

            ElseIf layerInstance.type = VSDSupport.TPELayers.SHELL Then
                Dim layerInstance2 As ShellLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.height = e.item.Value
                Exit Sub

            End If


        ElseIf caption = messages.getMessage("PICreationType") Then
            'Distribution's creation type
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            If layerInstance.type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance2 As StarLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.creationType = e.item.Value
                frmMain.DistributionViewerControl1.ClearDistributions()
                DistributionViewerHelper.scanLayerForDistributionData(currentEffect.GetLayer(0))
                DistributionViewerControl1.Refresh()
                Exit Sub

            ElseIf layerInstance.type = VSDSupport.TPELayers.SHELL Then
                Dim layerInstance2 As ShellLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.creationType = e.item.Value
                Exit Sub

            End If


        ElseIf caption = messages.getMessage("PISurfaceType") Then
            'Distribution's surface type
            Dim layerInstance As Layer
            layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
            If layerInstance.type = VSDSupport.TPELayers.PARTICLE Then
                Dim layerInstance2 As StarLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.surfaceType = e.item.Value
                frmMain.DistributionViewerControl1.ClearDistributions()
                DistributionViewerHelper.scanLayerForDistributionData(currentEffect.GetLayer(0))
                DistributionViewerControl1.Refresh()
                Exit Sub

            ElseIf layerInstance.type = VSDSupport.TPELayers.SHELL Then
                Dim layerInstance2 As ShellLayer
                layerInstance2 = currentEffect.GetLayer(e.item.Tag.layerID)
                layerInstance2.distribution.surfaceType = e.item.Value
                Exit Sub

            End If

        End If

        ' Behavior parameters are matched by caption. Behaviors are indexed from 0 in pm while
        ' this loop counts from 1, hence i - 1. Example: at i = 3 the info of behavior index 2 is
        ' read; if its "Param3" value equals the caption, the new value goes to customValues(2) of
        ' the edited layer.
        For i As Integer = 1 To pm.GetBehaviorCount
            ' A behavior whose ParamCount is 0 skips the inner loop entirely.
            Dim paramCount As Integer = pm.GetBehaviorInformationValue((i - 1), "ParamCount")
            For j As Integer = 1 To paramCount
                ' The search does not stop at the first match. A caption shared by several
                ' behaviors' parameters is written once per match, each time into the slot of that
                ' parameter's number. Captions already handled by a branch that did not exit also
                ' pass through this test.
                If (e.item.Caption = pm.GetBehaviorInformationValue((i - 1), "Param" & j)) Then
                    Dim layerInstance As BehaviorLayer
                    ' The conversion to BehaviorLayer fails at run time if the edited layer is of
                    ' another type and its caption happens to equal a parameter name.
                    layerInstance = currentEffect.GetLayer(e.item.Tag.layerID)
                    ' customValues is zero-based, so parameter j is stored at index j - 1.
                    layerInstance.customValues(j - 1) = e.item.Value
                End If
            Next
        Next

    End Sub

#End Region


End Class
