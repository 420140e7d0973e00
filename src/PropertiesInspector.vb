''' <summary>
''' Fills the main form's property grid with entries for the current effect and its layers, and with
''' read-only summaries of a library shell or pattern. FillProperties works from the node selected
''' in the layer tree and can clear the grid first. FillPropertiesAllLayers takes a layer object and
''' only appends, so repeated calls stack one block per layer. Both read layer data through
''' currentEffect.GetLayer and fill combo lists from the shared particle, preset, behavior and
''' library collections. Each editable entry gets a PropertyTag that holds a layer key or ID and a
''' value kind: effect, layer or details.
''' </summary>
Module PropertiesInspector

    ''' <summary>
    ''' Builds the grid for one selection. A layertype of 0 shows the effect itself. Any other value
    ''' adds a layer-settings header and is then matched against the TPELayers members, with the
    ''' tree's selected node supplying key, caption and data. With clean False the new categories
    ''' are appended after the existing ones, which also changes which category Categories(2)
    ''' denotes in the layer cases. A value that matches no case leaves only the header category and
    ''' its name entry.
    ''' </summary>
    Public Sub FillProperties(ByVal layertype As Integer, ByVal clean As Boolean)
        Dim CategoryLayerValues As XtremePropertyGrid.PropertyGridItem
        Dim mainItem As XtremePropertyGrid.PropertyGridItem
        Dim s As String

        ' Only one PropertyTag is created for the whole call. Before each assignment to an item's
        ' Tag, its LayerID and type are set again. additionalInfo is written only for the star
        ' tail-size entry and keeps that value for every later assignment in the same call.
        Dim tag As New PropertyTag
        ' This Preset is replaced by a fresh instance in the star and shell cases before it is
        ' filled from the layer's distribution, so its initial contents are never read.
        Dim presetData As New Preset

        ' Clearing drops every existing category. The header created next then becomes the first
        ' category, and the star, shell or other layer category follows it in creation order.
        If clean Then
            frmMain.PropertyGrid.propertyGrid.Categories.Clear()
        End If
        ' Any non-zero layertype counts as a layer. The name entry here is the only item in this
        ' method tagged LayerValue; every later layer entry is tagged DetailsValue, so the tag
        ' kind is what separates the layer's name from its contents.
        If layertype <> 0 Then
            'colocamos los valores de la capa
            CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PILayerSettings"))
            ' A node must be selected in the layer tree whenever layertype is non-zero, because
            ' the header and every layer case read SelectedNode. The caption comes from the node's
            ' Text, not from the layer object.
            mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PILayerName"), frmMain.Layers_Tree.SelectedNode.Text)
            mainItem.Description = messages.getMessage("PIHLayerName")
            ' The node Key is the layer identifier used throughout this method. Each later tag
            ' receives it again, and each layer case passes it to currentEffect.GetLayer.
            tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
            tag.type = PropertyTag.propertyType.LayerValue
            mainItem.Tag = tag
            CategoryLayerValues.Expanded = True

        Else
            ' When the effect itself is selected, this is the only category, and case 0 places its
            ' four effect entries into it.
            CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIEffectProperties"))
            CategoryLayerValues.Expanded = True
        End If
        ' layertype is compared with 0 and with the TPELayers members. There is no Case Else, so a
        ' type outside these cases ends with only the header category built above.
        Select Case layertype

            'Efecto
            Case 0
                'colocamos los valores del efecto en la opcion de capa debido a que estamos trabajando en el padre y a la configuracion de el
                'creamos la entrada de nombre del efecto
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIEffectName"), currentEffect.Name)
                ' Effect entries carry LayerID 0 and EffectValue. This ties them to currentEffect
                ' rather than to a layer key, and the same pair is set before each of the four
                ' effect items.
                mainItem.Description = messages.getMessage("PIHEffectName")
                tag.LayerID = 0
                tag.type = PropertyTag.propertyType.EffectValue
                mainItem.Tag = tag

                'creamos la entrada de calibre base
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIEffectBaseCaliber"), currentEffect.BaseCaliber)
                mainItem.Description = messages.getMessage("PIHEffectBaseCaliber")
                tag.LayerID = 0
                tag.type = PropertyTag.propertyType.EffectValue
                mainItem.Tag = tag

                'creamos la entrada de tipo de rafaga
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PIEffectType"), currentEffect.ShellType)
                mainItem.Description = messages.getMessage("PIHEffectType")
                ' The shell-type combo offers two choices. Each pairs a localized caption with a
                ' SHELL_TYPE member as its data, which is the same kind of value as
                ' currentEffect.ShellType, passed as the initial value.
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                tag.LayerID = 0
                mainItem.Constraints.Add(messages.getMessage("PIEffectAerial"), VSDSupport.SHELL_TYPE.SHELL_AERIAL)
                mainItem.Constraints.Add(messages.getMessage("PIEffectGround"), VSDSupport.SHELL_TYPE.SHELL_GROUND)
                tag.type = PropertyTag.propertyType.EffectValue
                mainItem.Tag = tag

                'creamos la entrada de descripcion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIEffectDescription"), currentEffect.Description)
                mainItem.Description = messages.getMessage("PIHEffectDescription")
                tag.LayerID = 0
                tag.type = PropertyTag.propertyType.EffectValue
                mainItem.Tag = tag


                'Capa estrella
            Case VSDSupport.TPELayers.PARTICLE
                ' This default StarLayer exists only so the next AddChildItem has a particleName
                ' to show. The real layer replaces it right after, and the real name is written
                ' into the item once its choice list is built.
                Dim traceLayer As New VSDSupport.StarLayer
                ' In this method star entries get their own category after the header.
                ' FillPropertiesAllLayers instead puts them into the layer's own category.
                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIStarProperties"))
                CategoryLayerValues.Expanded = True
                'creamos la entrada de tipo de estrella
                mainItem = frmMain.PropertyGrid.propertyGrid.Categories(2).AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIStarType"), traceLayer.particleName)
                ' From here on, every value in this case is read from the layer that currentEffect
                ' returns for the selected node's key.
                traceLayer = currentEffect.GetLayer(frmMain.Layers_Tree.SelectedNode.Key)
                mainItem.Description = messages.getMessage("PIHStarType")

                ' The entry is fetched again through FindItem by its localized caption. That
                ' caption must identify the star-type item among every item in the grid for the
                ' combo settings below to land on it.
                mainItem = frmMain.PropertyGrid.propertyGrid.FindItem(messages.getMessage("PIStarType"))
                Dim i As Integer
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                ' Particle names serve as both caption and data. The loop counts 1 to Count and
                ' reads Item(i - 1), so a list of three names adds indexes 0, 1 and 2, and an
                ' empty list adds no choices at all.
                For i = 1 To particlesArray.Count Step 1
                    mainItem.Constraints.Add(particlesArray.Item(i - 1), particlesArray.Item(i - 1))
                Next
                ' The placeholder value from the default StarLayer is replaced with the layer's
                ' real particle name only after the choice list has been filled.
                mainItem.Value = traceLayer.particleName
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                ' Tail size is read from the spray amplitude inside the layer's spray custom data,
                ' not from a top-level field of the layer.
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PITailSize"), traceLayer.sprayCustomData.sprayAmplitude)
                mainItem.Description = messages.getMessage("PIHTailSize")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                ' The tail-size item's Id is set to the layer key and then stored in
                ' additionalInfo, so FindItem can reach this item by that number below. Each star
                ' layer shown therefore gives its tail-size item the layer's key as Id.
                mainItem.Id = tag.LayerID
                tag.additionalInfo = mainItem.Id

                mainItem.Tag = tag

                ' Editability follows the particle. If pm.HaveParticleCustomData reports no custom
                ' data for the layer's particle name, the tail size is forced to 0 and made
                ' read-only; otherwise it is unlocked. The item is reached through FindItem with
                ' the stored Id rather than through mainItem.
                If pm.HaveParticleCustomData(traceLayer.particleName) Then
                    frmMain.PropertyGrid.propertyGrid.FindItem(CInt(tag.additionalInfo)).ReadOnly = False
                Else
                    frmMain.PropertyGrid.propertyGrid.FindItem(CInt(tag.additionalInfo)).Value = 0
                    frmMain.PropertyGrid.propertyGrid.FindItem(CInt(tag.additionalInfo)).ReadOnly = True
                End If


                'creamos la entrada de numero de estrellas
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PINumberOfStars"), traceLayer.particleCount)
                ' Star count and the quantity flag that follows are separate entries. The count
                ' shows the stored particleCount, and the boolean shows the layer's
                ' caliberRelated.
                mainItem.Description = messages.getMessage("PIHNumberOfStars")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de relativo de cantidad
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIQuantityRelated"), traceLayer.caliberRelated)
                mainItem.Description = messages.getMessage("PIHQuantityRelated")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de tamanio de las estrellas
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIStarSize"), traceLayer.particleSize)
                ' Size, duration and the SDDuration flag are copied straight from the layer, one
                ' item each. No choice list or bounds are attached to these entries.
                mainItem.Description = messages.getMessage("PIHStarSize")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag


                'creamos la entrada de duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIStarDuration"), traceLayer.particleDuration)
                mainItem.Description = messages.getMessage("PIHStarDuration")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de relativo de la duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIDurationBySD"), traceLayer.SDDuration)
                mainItem.Description = messages.getMessage("PIHDurationBySD")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de indice de color
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIColorIndex"), traceLayer.colorIndex)
                ' The color index is a plain number entry. The color picker further down shows
                ' layerColor instead, so the two color-related values are edited independently.
                mainItem.Description = messages.getMessage("PIHColorIndex")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Agregamos la categoria de la distribucion
                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIDistributionSettings"))

                ' The preset lookup uses only six distribution fields: alpha, beta, creation type,
                ' height, surface type and width. Opening, opening variation and accuracy are not
                ' part of it, so two layers that differ only in those still get the same preset
                ' name.
                presetData = New Preset
                presetData.alfa = traceLayer.distribution.alpha
                presetData.beta = traceLayer.distribution.beta
                presetData.creationType = traceLayer.distribution.creationType
                presetData.height = traceLayer.distribution.height
                presetData.surfaceType = traceLayer.distribution.surfaceType
                presetData.width = traceLayer.distribution.width
                ' s receives whatever name PresetsManagement returns for these six parameters, and
                ' it becomes the initial text of the presets combo below.
                s = PresetsManagement.getPresetNameFromParams(presetData)

                'Se da la posibilidad de escoger de una lista 
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIPresets"), s)
                mainItem.Description = messages.getMessage("PIHPresets")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag
                ' The presets combo lists every entry of presetArray from 0 to Count - 1, with the
                ' preset name as both caption and data. An empty presetArray leaves the combo
                ' without choices.
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                Dim c As Integer
                For c = 0 To presetArray.Count - 1
                    mainItem.Constraints.Add(presetArray.Item(c).name, presetArray.Item(c).name)
                Next
                'Apertura
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIDistOpening"), traceLayer.distribution.opening)
                ' Opening and its variation appear only in the star distribution category. The
                ' shell case lists no opening entry, although it reuses openingVariation for its
                ' height variation.
                mainItem.Description = messages.getMessage("PIHDistOpening")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'variacion de la apertura
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                    messages.getMessage("PIDistOpeningVariation"), traceLayer.distribution.openingVariation)
                mainItem.Description = messages.getMessage("PIHDistOpeningVariation")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'precision de la distribucion
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                    messages.getMessage("PIDistAccuracy"), traceLayer.distribution.distributionAccuracy)
                ' Accuracy is shown as a plain number from distributionAccuracy. It sits outside
                ' the preset parameters, so changing it does not alter the preset name computed
                ' above.
                mainItem.Description = messages.getMessage("PIHDistAccuracy")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Color de la distribucion
                mainItem = CategoryLayerValues.AddChildItem( _
                XtremePropertyGrid.PropertyItemType.xtpItemTypeColor, _
                messages.getMessage("PIStarDistColor"), Conversion.reverseColor(traceLayer.layerColor))
                ' The star color items pass layerColor through Conversion.reverseColor, as the
                ' handler stores the reverse. The shell color items show layerColor as stored.
                mainItem.Description = messages.getMessage("PIHStarDistColor")
                ' Unlike the shell color entry, this star color item also gets the combo button
                ' flag.
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Paso en la capa
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIStarLayerStep"), traceLayer.layerStep)
                Dim count As Integer
                ' The layer-step choices run from 0 to BaseCaliber \ 10, using integer division,
                ' with a floor of 1. A BaseCaliber of 35 gives 3, so 0, 1, 2 and 3 are offered. A
                ' BaseCaliber of 7 gives 0, which is raised to 1, so 0 and 1 are offered.
                count = CInt(currentEffect.BaseCaliber \ 10)
                If count = 0 Then
                    count = 1
                End If
                ' i is reused from the particle loop above. Each choice has the same number as
                ' caption and data, and the initial value is the layer's stored layerStep.
                For i = 0 To count Step 1
                    mainItem.Constraints.Add(i, i)
                Next
                mainItem.Description = messages.getMessage("PIHStarLayerStep")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                ' The distribution category is expanded only here, after all its direct entries
                ' exist and before the nested advanced section is added.
                CategoryLayerValues.Expanded = True


                'Distribucion avanzada
                Dim Hijo As XtremePropertyGrid.PropertyGridItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeCategory, messages.getMessage("PIAdvancedDistribution"), "")
                ' Advanced distribution is a nested category item inside the distribution
                ' category. It holds the same six fields that were copied into presetData, so the
                ' presets text and these values come from one source.
                Hijo.Expanded = True
                'PanVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIAlfa"), traceLayer.distribution.alpha)
                mainItem.Description = messages.getMessage("PIHAlfa")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'TiltVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIBeta"), traceLayer.distribution.beta)
                mainItem.Description = messages.getMessage("PIHBeta")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'WidthVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIWidth"), traceLayer.distribution.width)
                ' The width and height entries use their caption keys as their descriptions too,
                ' so the help text matches the label.
                mainItem.Description = messages.getMessage("PIWidth")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'HeightVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIHeight"), traceLayer.distribution.height)
                mainItem.Description = messages.getMessage("PIHeight")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'SurfaceType
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PISurfaceType"), traceLayer.distribution.surfaceType)
                mainItem.Description = messages.getMessage("PIHSurfaceType")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                ' Surface type offers three SURFACE_TYPE members, and creation type below offers
                ' four CREATION_TYPE members. Each member is paired with a localized caption and
                ' stored as the choice's data.
                mainItem.Constraints.Add(messages.getMessage("PISphere"), VSDSupport.SURFACE_TYPE.SURFACE_SPHERE)
                mainItem.Constraints.Add(messages.getMessage("PICone"), VSDSupport.SURFACE_TYPE.SURFACE_CONE)
                mainItem.Constraints.Add(messages.getMessage("PICircle"), VSDSupport.SURFACE_TYPE.SURFACE_CIRCLE)
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'CreationType
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PICreationType"), traceLayer.distribution.creationType)
                mainItem.Description = messages.getMessage("PICreationType")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                mainItem.Constraints.Add(messages.getMessage("PIAroundCenter"), VSDSupport.CREATION_TYPE.CREATION_AROUND_CENTER)
                mainItem.Constraints.Add(messages.getMessage("PIHorizontal"), VSDSupport.CREATION_TYPE.CREATION_HORIZONTAL)
                mainItem.Constraints.Add(messages.getMessage("PIVertical"), VSDSupport.CREATION_TYPE.CREATION_VERTICAL)
                mainItem.Constraints.Add(messages.getMessage("PIDepth"), VSDSupport.CREATION_TYPE.CREATION_DEPTH)
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Capa shell
            Case VSDSupport.TPELayers.SHELL
                ' The shell case follows the star pattern. A default ShellLayer supplies the first
                ' value, a shell category is added, the name entry goes into Categories(2), and
                ' the real layer is then fetched by the selected key.
                Dim traceLayer As New VSDSupport.ShellLayer
                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIShellProperties"))
                CategoryLayerValues.Expanded = True
                'creamos la entrada de nombre de shell
                mainItem = frmMain.PropertyGrid.propertyGrid.Categories(2).AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIShellName2"), traceLayer.effectName)
                traceLayer = currentEffect.GetLayer(frmMain.Layers_Tree.SelectedNode.Key)
                mainItem.Description = messages.getMessage("PIHShellName2")

                ' The shell-name entry gets only the combo button flag here;
                ' FillPropertiesAllLayers also makes it editable.
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                Dim i As Integer
                ' Shell names come from currentLibrary's shell library by index, counting 1 to
                ' GetShellCount() and reading GetShell(i - 1) twice per step, once for caption and
                ' once for data. A library with no shells adds no choices.
                For i = 1 To currentLibrary.ShellLibrary.GetShellCount() Step 1
                    mainItem.Constraints.Add(currentLibrary.ShellLibrary.GetShell(i - 1).Name, currentLibrary.ShellLibrary.GetShell(i - 1).Name)
                Next

                ' The layer's effectName replaces the placeholder value only after the shell list
                ' is built.
                mainItem.Value = traceLayer.effectName
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de numero de shell
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellCount"), traceLayer.effectCount)
                ' Count, caliber-related flag, PFT, duration and caliber are each read directly
                ' from the shell layer and added in this order to the shell category.
                mainItem.Description = messages.getMessage("PIHShellCount")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de relativo de cantidad
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIShellCaliberRelated"), traceLayer.caliberRelated)
                mainItem.Description = messages.getMessage("PIHShellCaliberRelated")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de PFT
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellPFT"), traceLayer.pft)
                mainItem.Description = messages.getMessage("PIHShellPFT")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellDuration"), traceLayer.effectDuration)
                mainItem.Description = messages.getMessage("PIHShellDuration")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de calibre actual
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellCaliber"), traceLayer.caliber)
                mainItem.Description = messages.getMessage("PIHShellCaliber")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag


                'oblicuacion modeable como distancia del suelo de la rafaga
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellHeight"), traceLayer.height)
                ' Height comes from the shell layer itself, while the height-variation entry below
                ' is fed from distribution.openingVariation.
                mainItem.Description = messages.getMessage("PIHShellHeight")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'variacion de la altura de la rafaga
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellHeightVariation"), traceLayer.distribution.openingVariation)
                mainItem.Description = messages.getMessage("PIHShellHeightVariation")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de indice de color
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellColorIndex"), traceLayer.colorIndex)
                mainItem.Description = messages.getMessage("PIHShellColorIndex")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Agregamos la categoria de la distribucion
                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIDistributionSettings"))

                ' This is the same six-field preset lookup as in the star case. The shell
                ' distribution category then holds presets, accuracy, color and layer step, with
                ' no opening entries.
                presetData = New Preset
                presetData.alfa = traceLayer.distribution.alpha
                presetData.beta = traceLayer.distribution.beta
                presetData.creationType = traceLayer.distribution.creationType
                presetData.height = traceLayer.distribution.height
                presetData.surfaceType = traceLayer.distribution.surfaceType
                presetData.width = traceLayer.distribution.width
                s = PresetsManagement.getPresetNameFromParams(presetData)

                'Se da la posibilidad de escoger de una lista 
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIPresets"), s)
                mainItem.Description = messages.getMessage("PIHPresets")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                Dim c As Integer
                For c = 0 To presetArray.Count - 1
                    mainItem.Constraints.Add(presetArray.Item(c).name, presetArray.Item(c).name)
                Next

                'precision de la distribucion
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                    messages.getMessage("PIDistAccuracy"), traceLayer.distribution.distributionAccuracy)
                mainItem.Description = messages.getMessage("PIHDistAccuracy")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Color de la distribucion
                mainItem = CategoryLayerValues.AddChildItem( _
                XtremePropertyGrid.PropertyItemType.xtpItemTypeColor, _
                messages.getMessage("PIShellDistColor"), traceLayer.layerColor)
                ' The shell color shows layerColor unchanged and has no combo flag. Its
                ' description reuses the star color help text.
                mainItem.Description = messages.getMessage("PIHStarDistColor")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Paso en la capa
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellLayerStep"), traceLayer.layerStep)
                ' Layer step here is a free number with no choice list, unlike the star case,
                ' which limits it by base caliber.
                mainItem.Description = messages.getMessage("PIHStarLayerStep")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                ' Expanding here shows the distribution entries before the nested advanced section
                ' is appended, matching the star case.
                CategoryLayerValues.Expanded = True


                'Distribucion avanzada
                Dim Hijo As XtremePropertyGrid.PropertyGridItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeCategory, messages.getMessage("PIAdvancedDistribution"), "")
                Hijo.Expanded = True
                'PanVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIAlfa"), traceLayer.distribution.alpha)
                mainItem.Description = messages.getMessage("PIHAlfa")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'TiltVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIBeta"), traceLayer.distribution.beta)
                mainItem.Description = messages.getMessage("PIHBeta")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'WidthVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIWidth"), traceLayer.distribution.width)
                mainItem.Description = messages.getMessage("PIWidth")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'HeightVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIHeight"), traceLayer.distribution.height)
                mainItem.Description = messages.getMessage("PIHeight")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'SurfaceType
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PISurfaceType"), traceLayer.distribution.surfaceType)
                ' The tag fields are set before the constraints here, but mainItem.Tag is still
                ' assigned last, so the tagged result is the same as in the star case.
                mainItem.Description = messages.getMessage("PIHSurfaceType")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Constraints.Add(messages.getMessage("PISphere"), VSDSupport.SURFACE_TYPE.SURFACE_SPHERE)
                mainItem.Constraints.Add(messages.getMessage("PICone"), VSDSupport.SURFACE_TYPE.SURFACE_CONE)
                mainItem.Constraints.Add(messages.getMessage("PICircle"), VSDSupport.SURFACE_TYPE.SURFACE_CIRCLE)
                mainItem.Tag = tag

                'CreationType
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PICreationType"), traceLayer.distribution.creationType)
                mainItem.Description = messages.getMessage("PICreationType")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Constraints.Add(messages.getMessage("PIAroundCenter"), VSDSupport.CREATION_TYPE.CREATION_AROUND_CENTER)
                mainItem.Constraints.Add(messages.getMessage("PIHorizontal"), VSDSupport.CREATION_TYPE.CREATION_HORIZONTAL)
                mainItem.Constraints.Add(messages.getMessage("PIVertical"), VSDSupport.CREATION_TYPE.CREATION_VERTICAL)
                mainItem.Constraints.Add(messages.getMessage("PIDepth"), VSDSupport.CREATION_TYPE.CREATION_DEPTH)
                mainItem.Tag = tag


                'Capa Patron
            Case VSDSupport.TPELayers.PATTERN
                ' Pattern layers get a default PatternLayer placeholder, a pattern category, and
                ' six entries whose descriptions are all left empty. No distribution category is
                ' added for them.
                Dim traceLayer As New VSDSupport.PatternLayer
                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIPatternProperties"))
                CategoryLayerValues.Expanded = True
                'creamos la entrada de nombre de patron
                mainItem = frmMain.PropertyGrid.propertyGrid.Categories(2).AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIPatternName2"), traceLayer.patternName)
                traceLayer = currentEffect.GetLayer(frmMain.Layers_Tree.SelectedNode.Key)
                mainItem.Description = ""

                ' Pattern names come from the pattern library, counting 1 to GetPatternCount() and
                ' reading GetPattern(i - 1). Each name is used as both caption and data.
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                Dim i As Integer
                For i = 1 To currentLibrary.PatternLibrary.GetPatternCount() Step 1
                    mainItem.Constraints.Add(currentLibrary.PatternLibrary.GetPattern(i - 1).Name, currentLibrary.PatternLibrary.GetPattern(i - 1).Name)
                Next

                ' As in the star and shell cases, the first value shown came from the placeholder
                ' and is replaced by the real pattern name only after the list is filled.
                mainItem.Value = traceLayer.patternName
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'calibre
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternCaliber"), traceLayer.caliber)
                ' Caliber, duration, pan, tilt and height are read directly from the pattern
                ' layer. Duration uses particleDuration, and pan and tilt use the layer's own
                ' alpha and beta, not a distribution.
                mainItem.Description = ""
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternDuration"), traceLayer.particleDuration)
                mainItem.Description = ""
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'AlfaPatternVar
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternPan"), traceLayer.alpha)
                mainItem.Description = ""
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag


                'BetaPatternVar
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternTilt"), traceLayer.beta)
                mainItem.Description = ""
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'HeigthPatternVar
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternHeight"), traceLayer.height)
                mainItem.Description = ""
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Capa demora
            Case VSDSupport.TPELayers.DELAY

                ' Delay layers use no placeholder. The layer is read once, before any entry is
                ' created, and both entries take their values from it.
                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIDelayProperties"))
                CategoryLayerValues.Expanded = True
                Dim capaDemora As VSDSupport.DelayLayer
                capaDemora = currentEffect.GetLayer(frmMain.Layers_Tree.SelectedNode.Key)
                'creamos la entrada de duracion
                mainItem = frmMain.PropertyGrid.propertyGrid.Categories(2).AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIDelayDuration"), capaDemora.duration)
                mainItem.Description = messages.getMessage("PIHDelayDuration")

                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Agrgamos el parametro de duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIDelaySD"), capaDemora.SDDuration)
                ' The SDDuration flag is shown as a separate boolean beside the numeric duration;
                ' each is tagged with the same layer key.
                mainItem.Description = messages.getMessage("PIHDelaySD")

                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag
            ' Repeat layers show a numeric count and the SDCount flag, both read from the layer
            ' returned for the selected key.
            Case VSDSupport.TPELayers.REPEAT
                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIRepeatProperties"))
                CategoryLayerValues.Expanded = True
                Dim capaRepeat As VSDSupport.RepeatLayer
                capaRepeat = currentEffect.GetLayer(frmMain.Layers_Tree.SelectedNode.Key)
                'creamos la entrada de numero de repeticiones
                mainItem = frmMain.PropertyGrid.propertyGrid.Categories(2).AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIRepeatCount"), capaRepeat.count)
                mainItem.Description = messages.getMessage("PIHRepeatCount")

                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Agrgamos el parametro de repeticiones
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIRepeatSD"), capaRepeat.SDCount)
                mainItem.Description = messages.getMessage("PIHRepeatSD")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Capa de comportamiento
            Case VSDSupport.TPELayers.BEHAVIOR

                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIBehaviorProperties"))
                CategoryLayerValues.Expanded = True
                Dim capaComportamiento As VSDSupport.BehaviorLayer
                ' behaviorName is shown exactly as read, even when it is empty. The default name
                ' chosen further down only decides which parameters are listed.
                capaComportamiento = currentEffect.GetLayer(frmMain.Layers_Tree.SelectedNode.Key)
                'creamos la entrada de nombre de comportamiento
                mainItem = frmMain.PropertyGrid.propertyGrid.Categories(2).AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIBehaviorName"), capaComportamiento.behaviorName)
                mainItem.Description = messages.getMessage("PIHBehaviorName")
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                ' The name item is looked up again by its localized caption before the combo is
                ' configured, so that caption must identify it in the grid.
                mainItem = frmMain.PropertyGrid.propertyGrid.FindItem(messages.getMessage("PIBehaviorName"))
                Dim i As Integer
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                ' Behavior names serve as both caption and data, so the value stored for a choice
                ' is a name string. FillPropertiesAllLayers stores a position instead.
                For i = 1 To behaviorsArray.Count Step 1
                    mainItem.Constraints.Add(behaviorsArray.Item(i - 1), behaviorsArray.Item(i - 1))
                Next

                ' After the lookup, mainItem is the found item, and the tag is assigned to it once
                ' more with the same key and kind.
                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                ' hijo2 is the behavior-name item itself. Activation time and every parameter
                ' entry therefore become its children rather than siblings in the category.
                Dim hijo2 As XtremePropertyGrid.PropertyGridItem = mainItem

                'Agrgamos el parametro de tiempo de activacion del comportamiento
                mainItem = hijo2.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIActivationTime"), capaComportamiento.activationTime)
                mainItem.Description = messages.getMessage("PIHActivationTime")

                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Obtenemos los valores del comportamiento
                If capaComportamiento.behaviorName = "" Then
                    ' An empty name is replaced with pm's first behavior name. The replacement is
                    ' written into capaComportamiento, the object GetLayer returned, after the
                    ' name entry has already been created.
                    capaComportamiento.behaviorName = pm.GetBehaviorName(0)
                End If

                ' ParamCount is read from pm's information for the behavior and converted to an
                ' Integer. A count of 0 adds no parameter entries.
                Dim parametros As Integer = pm.GetBehaviorInformationValue(capaComportamiento.behaviorName, "ParamCount")

                Dim parametro As Integer
                ' Parameter k takes its caption from the "Param" & k entry and its value from
                ' customValues(k - 1). With ParamCount 2, captions come from Param1 and Param2,
                ' and values from customValues(0) and customValues(1). customValues must therefore
                ' hold at least ParamCount items.
                For parametro = 1 To parametros Step 1
                    mainItem = hijo2.AddChildItem( _
                        XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                        pm.GetBehaviorInformationValue(capaComportamiento.behaviorName, "Param" & parametro), capaComportamiento.customValues(parametro - 1))
                    mainItem.Description = ""
                    tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                    tag.type = PropertyTag.propertyType.DetailsValue
                    mainItem.Tag = tag
                Next
                ' Expanding hijo2 shows activation time and the parameters nested under the
                ' behavior-name entry.
                hijo2.Expanded = True


                'Capa de Sonido
            Case VSDSupport.TPELayers.SOUND


                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PISoundProperties"))
                CategoryLayerValues.Expanded = True


                Dim capaSonido As VSDSupport.SoundLayer
                ' The sound layer is read once; only its filename is shown, as the single entry of
                ' this case.
                capaSonido = currentEffect.GetLayer(frmMain.Layers_Tree.SelectedNode.Key)


                'creamos la entrada de nombre del archivo de sonido
                mainItem = frmMain.PropertyGrid.propertyGrid.Categories(2).AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PISoundFileName"), capaSonido.filename)
                mainItem.Description = messages.getMessage("PIHSoundFileName")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton

                'Obtenemos la lista de los archivos disponibles
                Dim filesEntries As String() = System.IO.Directory.GetFiles(Path.AppPath() + "\resources\sounds", "*.mp3")
                For Each fileEntry As String In filesEntries
                    Dim fileName As String = ""
                    ' The caption is the text after the last backslash, and the data is the full
                    ' path. A file found as x\sounds\a.mp3 is shown as a.mp3, while the entry's
                    ' initial value is the layer's stored filename.
                    fileName = fileEntry.Substring(fileEntry.LastIndexOf("\") + 1)
                    mainItem.Constraints.Add(fileName, fileEntry)
                Next

                tag.LayerID = frmMain.Layers_Tree.SelectedNode.Key
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

        End Select
    End Sub


    'Imprime todas las propiedades del efecto
    Public Sub FillPropertiesAllLayers(ByVal layer As VSDSupport.Layer)
        ' Appends one block for the given layer without clearing the grid, so calls for several
        ' layers stack their blocks in call order. Positive types get a category named after the
        ' layer, which receives all the layer entries; star and shell layers also add a
        ' distribution category. Identity comes from layer.ID, not from the tree.
        Dim CategoryLayerValues As XtremePropertyGrid.PropertyGridItem
        Dim mainItem As XtremePropertyGrid.PropertyGridItem
        ' type is read from the layer object. Only type > 0 creates the layer category; zero or a
        ' negative type falls to the effect-properties header instead.
        Dim type As Integer = layer.type

        Dim tag As New PropertyTag
        Dim presetData As New Preset

        ' CategoryLayer is assigned only in the positive branch. The layer cases read it, while
        ' case 0, the case reached with type 0, never does.
        Dim CategoryLayer As XtremePropertyGrid.PropertyGridItem
        Dim s As String

        If type > 0 Then
            'colocamos los valores de la capa
            CategoryLayer = frmMain.PropertyGrid.propertyGrid.AddCategory(layer.name)
            CategoryLayerValues = CategoryLayer
            mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PILayerName"), layer.name)
            mainItem.Description = messages.getMessage("PIHLayerName")
            tag.LayerID = layer.ID
            tag.type = PropertyTag.propertyType.LayerValue
            mainItem.Tag = tag
            ' Both variables refer to the category just added here. The layer cases later reset
            ' CategoryLayerValues to it before adding their entries.
            CategoryLayerValues.Expanded = True
            CategoryLayer.Expanded = True

        Else
            CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIEffectProperties"))
            CategoryLayerValues.Expanded = True
        End If
        ' Cases mirror FillProperties, but keys come from layer.ID and no separate star, shell or
        ' pattern category is created.
        Select Case type

            'Efecto
            Case 0
                'colocamos los valores del efecto en la opcion de capa debido a que estamos trabajando en el padre y a la configuracion de el
                'creamos la entrada de nombre del efecto
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIEffectName"), currentEffect.Name)
                ' These are the same four effect entries as in FillProperties, tagged LayerID 0
                ' and EffectValue.
                mainItem.Description = messages.getMessage("PIHEffectName")
                tag.LayerID = 0
                tag.type = PropertyTag.propertyType.EffectValue
                mainItem.Tag = tag

                'creamos la entrada de calibre base
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIEffectBaseCaliber"), currentEffect.BaseCaliber)
                mainItem.Description = messages.getMessage("PIHEffectBaseCaliber")
                tag.LayerID = 0
                tag.type = PropertyTag.propertyType.EffectValue
                mainItem.Tag = tag

                'creamos la entrada de tipo de rafaga
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PIEffectType"), currentEffect.ShellType)
                mainItem.Description = messages.getMessage("PIHEffectType")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                tag.LayerID = 0
                mainItem.Constraints.Add(messages.getMessage("PIEffectAerial"), VSDSupport.SHELL_TYPE.SHELL_AERIAL)
                mainItem.Constraints.Add(messages.getMessage("PIEffectGround"), VSDSupport.SHELL_TYPE.SHELL_GROUND)
                tag.type = PropertyTag.propertyType.EffectValue
                mainItem.Tag = tag

                'creamos la entrada de descripcion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIEffectDescription"), currentEffect.Description)
                mainItem.Description = messages.getMessage("PIHEffectDescription")
                tag.LayerID = 0
                tag.type = PropertyTag.propertyType.EffectValue
                mainItem.Tag = tag


                'Capa estrella
            Case VSDSupport.TPELayers.PARTICLE
                Dim traceLayer As New VSDSupport.StarLayer
                ' Star entries go straight into the layer's category. The only new category in
                ' this case is the distribution one added later.
                CategoryLayerValues = CategoryLayer
                'creamos la entrada de tipo de estrella
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIStarType"), traceLayer.particleName)
                traceLayer = currentEffect.GetLayer(layer.ID)
                mainItem.Description = messages.getMessage("PIHStarType")

                ' The flags are summed to combine the combo button with the editable flag, unlike
                ' FillProperties, where only the combo flag is set on this entry.
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton + XtremePropertyGrid.PropertyItemFlags.xtpFlagEditable
                Dim i As Integer
                For i = 1 To particlesArray.Count Step 1
                    mainItem.Constraints.Add(particlesArray.Item(i - 1), particlesArray.Item(i - 1))
                Next

                ' The placeholder value from the default StarLayer is replaced with the real
                ' particle name after the list is filled.
                mainItem.Value = traceLayer.particleName
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PITailSize"), traceLayer.sprayCustomData.sprayAmplitude)
                mainItem.Description = messages.getMessage("PIHTailSize")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                tag.additionalInfo = layer.ID
                ' The tail-size item's Id and additionalInfo are both taken from layer.ID. With
                ' several star layers stacked, each tail-size item carries its own layer's ID for
                ' the FindItem calls below.
                mainItem.Id = layer.ID
                mainItem.Tag = tag

                ' This is the same custom-data check as in FillProperties: no custom data for the
                ' particle forces the value to 0 and makes it read-only.
                If pm.HaveParticleCustomData(traceLayer.particleName) Then
                    frmMain.PropertyGrid.propertyGrid.FindItem(CInt(tag.additionalInfo)).ReadOnly = False
                Else
                    frmMain.PropertyGrid.propertyGrid.FindItem(CInt(tag.additionalInfo)).Value = 0
                    frmMain.PropertyGrid.propertyGrid.FindItem(CInt(tag.additionalInfo)).ReadOnly = True
                End If

                'creamos la entrada de numero de estrellas
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PINumberOfStars"), traceLayer.particleCount)
                mainItem.Description = messages.getMessage("PIHNumberOfStars")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de relativo de cantidad
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIQuantityRelated"), traceLayer.caliberRelated)
                mainItem.Description = messages.getMessage("PIHQuantityRelated")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de tamanio de las estrellas
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIStarSize"), traceLayer.particleSize)
                mainItem.Description = messages.getMessage("PIHStarSize")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag


                'creamos la entrada de duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIStarDuration"), traceLayer.particleDuration)
                mainItem.Description = messages.getMessage("PIHStarDuration")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de relativo de la duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIDurationBySD"), traceLayer.SDDuration)
                mainItem.Description = messages.getMessage("PIHDurationBySD")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de indice de color
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIColorIndex"), traceLayer.colorIndex)
                mainItem.Description = messages.getMessage("PIHColorIndex")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Color de la distribucion
                mainItem = CategoryLayerValues.AddChildItem( _
                XtremePropertyGrid.PropertyItemType.xtpItemTypeColor, _
                messages.getMessage("PIStarDistColor"), Conversion.reverseColor(traceLayer.layerColor))
                ' Here the star color entry sits in the layer category and has no combo flag.
                ' layerColor still passes through Conversion.reverseColor.
                mainItem.Description = messages.getMessage("PIHStarDistColor")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Paso en la capa
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIStarLayerStep"), traceLayer.layerStep)
                ' Layer step is a free number here, without the base-caliber choice list that
                ' FillProperties builds.
                mainItem.Description = messages.getMessage("PIHStarLayerStep")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                ' The layer category is expanded before the distribution category is added.
                ' CategoryLayerValues then moves to that new category for the remaining entries.
                CategoryLayerValues.Expanded = True

                'Agregamos la categoria de la distribucion
                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIDistributionSettings"))

                ' This is the same six-field preset lookup as elsewhere; opening, variation and
                ' accuracy stay outside the preset name.
                presetData = New Preset
                presetData.alfa = traceLayer.distribution.alpha
                presetData.beta = traceLayer.distribution.beta
                presetData.creationType = traceLayer.distribution.creationType
                presetData.height = traceLayer.distribution.height
                presetData.surfaceType = traceLayer.distribution.surfaceType
                presetData.width = traceLayer.distribution.width
                s = PresetsManagement.getPresetNameFromParams(presetData)

                'Se da la posibilidad de escoger de una lista 
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIPresets"), s)
                mainItem.Description = messages.getMessage("PIHPresets")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                Dim c As Integer
                For c = 0 To presetArray.Count - 1
                    mainItem.Constraints.Add(presetArray.Item(c).name, presetArray.Item(c).name)
                Next
                'Apertura
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIDistOpening"), traceLayer.distribution.opening)
                ' Opening and opening variation follow the presets entry in the distribution
                ' category, as in FillProperties.
                mainItem.Description = messages.getMessage("PIHDistOpening")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag


                'variacion de la apertura
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                    messages.getMessage("PIDistOpeningVariation"), traceLayer.distribution.openingVariation)
                mainItem.Description = messages.getMessage("PIHDistOpeningVariation")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'precision de la distribucion
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                    messages.getMessage("PIDistAccuracy"), traceLayer.distribution.distributionAccuracy)
                mainItem.Description = messages.getMessage("PIHDistAccuracy")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Distribucion avanzada
                Dim Hijo As XtremePropertyGrid.PropertyGridItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeCategory, messages.getMessage("PIAdvancedDistribution"), "")
                Hijo.Expanded = True
                'PanVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIAlfa"), traceLayer.distribution.alpha)
                mainItem.Description = messages.getMessage("PIHAlfa")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'TiltVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIBeta"), traceLayer.distribution.beta)
                mainItem.Description = messages.getMessage("PIHBeta")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'WidthVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIWidth"), traceLayer.distribution.width)
                mainItem.Description = messages.getMessage("PIWidth")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'HeightVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIHeight"), traceLayer.distribution.height)
                mainItem.Description = messages.getMessage("PIHeight")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'SurfaceType
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PISurfaceType"), traceLayer.distribution.surfaceType)
                mainItem.Description = messages.getMessage("PIHSurfaceType")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Constraints.Add(messages.getMessage("PISphere"), VSDSupport.SURFACE_TYPE.SURFACE_SPHERE)
                mainItem.Constraints.Add(messages.getMessage("PICone"), VSDSupport.SURFACE_TYPE.SURFACE_CONE)
                mainItem.Constraints.Add(messages.getMessage("PICircle"), VSDSupport.SURFACE_TYPE.SURFACE_CIRCLE)
                mainItem.Tag = tag

                'CreationType
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PICreationType"), traceLayer.distribution.creationType)
                mainItem.Description = messages.getMessage("PICreationType")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Constraints.Add(messages.getMessage("PIAroundCenter"), VSDSupport.CREATION_TYPE.CREATION_AROUND_CENTER)
                mainItem.Constraints.Add(messages.getMessage("PIHorizontal"), VSDSupport.CREATION_TYPE.CREATION_HORIZONTAL)
                mainItem.Constraints.Add(messages.getMessage("PIVertical"), VSDSupport.CREATION_TYPE.CREATION_VERTICAL)
                mainItem.Constraints.Add(messages.getMessage("PIDepth"), VSDSupport.CREATION_TYPE.CREATION_DEPTH)
                mainItem.Tag = tag

                ' The distribution category is expanded only after its nested advanced section is
                ' filled.
                CategoryLayerValues.Expanded = True
                'Capa shell
            Case VSDSupport.TPELayers.SHELL
                Dim traceLayer As New VSDSupport.ShellLayer
                ' Shell entries go into the layer category. Only the distribution entries move to
                ' a new category further down.
                CategoryLayerValues = CategoryLayer
                CategoryLayerValues.Expanded = True
                'creamos la entrada de nombre de shell
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIShellName2"), traceLayer.effectName)
                traceLayer = currentEffect.GetLayer(layer.ID)
                mainItem.Description = messages.getMessage("PIHShellName2")

                ' The shell-name combo also gets the editable flag here, so it combines list
                ' choices with free text.
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton + XtremePropertyGrid.PropertyItemFlags.xtpFlagEditable
                Dim i As Integer
                For i = 1 To currentLibrary.ShellLibrary.GetShellCount() Step 1
                    mainItem.Constraints.Add(currentLibrary.ShellLibrary.GetShell(i - 1).Name, currentLibrary.ShellLibrary.GetShell(i - 1).Name)
                Next

                ' The real effectName replaces the placeholder after the library list is built.
                mainItem.Value = traceLayer.effectName
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de numero de shell
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellCount"), traceLayer.effectCount)
                mainItem.Description = messages.getMessage("PIHShellCount")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de relativo de cantidad
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIShellCaliberRelated"), traceLayer.caliberRelated)
                mainItem.Description = messages.getMessage("PIHShellCaliberRelated")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de PFT
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellPFT"), traceLayer.pft)
                mainItem.Description = messages.getMessage("PIHShellPFT")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellDuration"), traceLayer.effectDuration)
                mainItem.Description = messages.getMessage("PIHShellDuration")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de calibre actual
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellCaliber"), traceLayer.caliber)
                mainItem.Description = messages.getMessage("PIHShellCaliber")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'creamos la entrada de indice de color
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellColorIndex"), traceLayer.colorIndex)
                mainItem.Description = messages.getMessage("PIHShellColorIndex")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Color de la distribucion
                mainItem = CategoryLayerValues.AddChildItem( _
                XtremePropertyGrid.PropertyItemType.xtpItemTypeColor, _
                messages.getMessage("PIShellDistColor"), traceLayer.layerColor)
                ' The shell color shows layerColor unchanged and reuses the star color help text,
                ' matching FillProperties.
                mainItem.Description = messages.getMessage("PIHStarDistColor")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Paso en la capa
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIShellLayerStep"), traceLayer.layerStep)
                mainItem.Description = messages.getMessage("PIHStarLayerStep")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                ' The layer category is expanded before the distribution category takes over
                ' CategoryLayerValues.
                CategoryLayerValues.Expanded = True


                'Agregamos la categoria de la distribucion
                CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIDistributionSettings"))

                presetData = New Preset
                presetData.alfa = traceLayer.distribution.alpha
                presetData.beta = traceLayer.distribution.beta
                presetData.creationType = traceLayer.distribution.creationType
                presetData.height = traceLayer.distribution.height
                presetData.surfaceType = traceLayer.distribution.surfaceType
                presetData.width = traceLayer.distribution.width
                s = PresetsManagement.getPresetNameFromParams(presetData)

                'Se da la posibilidad de escoger de una lista 
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIPresets"), s)
                mainItem.Description = messages.getMessage("PIHPresets")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                Dim c As Integer
                For c = 0 To presetArray.Count - 1
                    mainItem.Constraints.Add(presetArray.Item(c).name, presetArray.Item(c).name)
                Next

                'precision de la distribucion
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                    messages.getMessage("PIDistAccuracy"), traceLayer.distribution.distributionAccuracy)
                ' In this method, shell height and its variation sit in the distribution category
                ' after accuracy. The variation entry is still fed from
                ' distribution.openingVariation.
                mainItem.Description = messages.getMessage("PIHDistAccuracy")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'oblicuacion modeable como distancia del suelo de la rafaga
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                    messages.getMessage("PIShellHeight"), traceLayer.height)
                mainItem.Description = messages.getMessage("PIHShellHeight")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'variacion de la altura de la rafaga
                mainItem = CategoryLayerValues.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                    messages.getMessage("PIShellHeightVariation"), traceLayer.distribution.openingVariation)
                mainItem.Description = messages.getMessage("PIHShellHeightVariation")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Distribucion avanzada
                CategoryLayerValues.Expanded = True
                ' The advanced section is added only after the distribution category has been
                ' expanded.
                Dim Hijo As XtremePropertyGrid.PropertyGridItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeCategory, messages.getMessage("PIAdvancedDistribution"), "")
                Hijo.Expanded = True
                'PanVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIAlfa"), traceLayer.distribution.alpha)
                mainItem.Description = messages.getMessage("PIHAlfa")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'TiltVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIBeta"), traceLayer.distribution.beta)
                mainItem.Description = messages.getMessage("PIHBeta")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'WidthVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIWidth"), traceLayer.distribution.width)
                mainItem.Description = messages.getMessage("PIWidth")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'HeightVar
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIHeight"), traceLayer.distribution.height)
                mainItem.Description = messages.getMessage("PIHeight")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'SurfaceType
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PISurfaceType"), traceLayer.distribution.surfaceType)
                ' Surface type offers three members, and creation type below offers four, each
                ' paired with a localized caption.
                mainItem.Description = messages.getMessage("PIHSurfaceType")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Constraints.Add(messages.getMessage("PISphere"), VSDSupport.SURFACE_TYPE.SURFACE_SPHERE)
                mainItem.Constraints.Add(messages.getMessage("PICone"), VSDSupport.SURFACE_TYPE.SURFACE_CONE)
                mainItem.Constraints.Add(messages.getMessage("PICircle"), VSDSupport.SURFACE_TYPE.SURFACE_CIRCLE)
                mainItem.Tag = tag

                'CreationType
                mainItem = Hijo.AddChildItem( _
                    XtremePropertyGrid.PropertyItemType.xtpItemTypeEnum, messages.getMessage("PICreationType"), traceLayer.distribution.creationType)
                mainItem.Description = messages.getMessage("PICreationType")
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Constraints.Add(messages.getMessage("PIAroundCenter"), VSDSupport.CREATION_TYPE.CREATION_AROUND_CENTER)
                mainItem.Constraints.Add(messages.getMessage("PIHorizontal"), VSDSupport.CREATION_TYPE.CREATION_HORIZONTAL)
                mainItem.Constraints.Add(messages.getMessage("PIVertical"), VSDSupport.CREATION_TYPE.CREATION_VERTICAL)
                mainItem.Constraints.Add(messages.getMessage("PIDepth"), VSDSupport.CREATION_TYPE.CREATION_DEPTH)
                mainItem.Tag = tag

                ' Expanding the distribution category here keeps each stacked shell block's
                ' distribution entries visible.
                CategoryLayerValues.Expanded = True


                'Capa Patron
            Case VSDSupport.TPELayers.PATTERN
                ' Pattern entries go into the layer category, with a placeholder PatternLayer
                ' supplying the first name value.
                Dim traceLayer As New VSDSupport.PatternLayer
                CategoryLayerValues = CategoryLayer
                CategoryLayerValues.Expanded = True
                'creamos la entrada de nombre de patron
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIPatternName2"), traceLayer.patternName)
                traceLayer = currentEffect.GetLayer(layer.ID)

                ' The pattern-name combo is editable here as well as offering the library names.
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton + XtremePropertyGrid.PropertyItemFlags.xtpFlagEditable
                Dim i As Integer
                For i = 1 To currentLibrary.PatternLibrary.GetPatternCount() Step 1
                    mainItem.Constraints.Add(currentLibrary.PatternLibrary.GetPattern(i - 1).Name, currentLibrary.PatternLibrary.GetPattern(i - 1).Name)
                Next

                mainItem.Value = traceLayer.patternName
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'calibre
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternCaliber"), traceLayer.caliber)
                ' The caliber description reuses its caption key. The name entry gets no
                ' description, and the remaining pattern entries leave it empty.
                mainItem.Description = messages.getMessage("PIPatternCaliber")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternDuration"), traceLayer.particleDuration)
                mainItem.Description = ""
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'AlfaPatternVar
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternPan"), traceLayer.alpha)
                mainItem.Description = ""
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag


                'BetaPatternVar
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternTilt"), traceLayer.beta)
                mainItem.Description = ""
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'HeigthPatternVar
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIPatternHeight"), traceLayer.height)
                mainItem.Description = ""
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Capa demora
            Case VSDSupport.TPELayers.DELAY

                ' Delay, repeat, behavior and sound entries all land in the layer category here,
                ' instead of going through Categories(2).
                CategoryLayerValues = CategoryLayer
                CategoryLayerValues.Expanded = True
                Dim capaDemora As VSDSupport.DelayLayer
                capaDemora = currentEffect.GetLayer(layer.ID)
                'creamos la entrada de duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIDelayDuration"), capaDemora.duration)
                mainItem.Description = messages.getMessage("PIHDelayDuration")

                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Agrgamos el parametro de duracion
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIDelaySD"), capaDemora.SDDuration)
                mainItem.Description = messages.getMessage("PIHDelaySD")

                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag
            Case VSDSupport.TPELayers.REPEAT
                ' Repeat layers show the count and the SDCount flag from the layer fetched by
                ' layer.ID.
                CategoryLayerValues = CategoryLayer
                CategoryLayerValues.Expanded = True
                Dim capaRepeat As VSDSupport.RepeatLayer
                capaRepeat = currentEffect.GetLayer(layer.ID)
                'creamos la entrada de numero de repeticiones
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIRepeatCount"), capaRepeat.count)
                mainItem.Description = messages.getMessage("PIHRepeatCount")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Agrgamos el parametro de repeticiones
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeBoolean, messages.getMessage("PIRepeatSD"), capaRepeat.SDCount)
                mainItem.Description = messages.getMessage("PIHRepeatSD")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Capa de comportamiento
            Case VSDSupport.TPELayers.BEHAVIOR

                CategoryLayerValues = CategoryLayer
                CategoryLayerValues.Expanded = True
                Dim capaComportamiento As VSDSupport.BehaviorLayer
                capaComportamiento = currentEffect.GetLayer(layer.ID)
                'creamos la entrada de nombre de comportamiento
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIBehaviorName"), capaComportamiento.behaviorName)
                mainItem.Description = messages.getMessage("PIHBehaviorName")
                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton + XtremePropertyGrid.PropertyItemFlags.xtpFlagEditable
                Dim i As Integer
                For i = 1 To behaviorsArray.Count Step 1
                    ' Choices here store their zero-based position, i - 1, as data while the
                    ' caption is the name; FillProperties stores the name instead. With three
                    ' behaviors, the data values are 0, 1 and 2.
                    mainItem.Constraints.Add(behaviorsArray.Item(i - 1), i - 1)
                Next

                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

                'Agrgamos el parametro de tiempo de activacion del comportamiento
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIActivationTime"), capaComportamiento.activationTime)
                mainItem.Description = messages.getMessage("PIHActivationTime")
                ' hijo2 is the activation-time item here, so the parameters nest under activation
                ' time. FillProperties nests both activation time and parameters under the name
                ' item.
                Dim hijo2 As XtremePropertyGrid.PropertyGridItem = mainItem

                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag


                'Obtenemos los valores del comportamiento
                If capaComportamiento.behaviorName = "" Then
                    ' An empty behavior name again falls back to pm's first behavior, which only
                    ' affects the parameter list below.
                    capaComportamiento.behaviorName = pm.GetBehaviorName(0)
                End If

                Dim parametros As Integer = pm.GetBehaviorInformationValue(capaComportamiento.behaviorName, "ParamCount")

                Dim parametro As Integer
                ' Parameter k reads its caption from the "Param" & k entry and its value from
                ' customValues(k - 1), exactly as in FillProperties.
                For parametro = 1 To parametros Step 1
                    mainItem = hijo2.AddChildItem( _
                        XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, _
                        pm.GetBehaviorInformationValue(capaComportamiento.behaviorName, "Param" & parametro), capaComportamiento.customValues(parametro - 1))
                    mainItem.Description = ""
                    tag.LayerID = layer.ID
                    tag.type = PropertyTag.propertyType.DetailsValue
                    mainItem.Tag = tag
                Next
                hijo2.Expanded = True

                'Capa de Sonido
            Case VSDSupport.TPELayers.SOUND


                CategoryLayerValues = CategoryLayer
                CategoryLayerValues.Expanded = True


                Dim capaSonido As VSDSupport.SoundLayer
                capaSonido = currentEffect.GetLayer(layer.ID)


                'creamos la entrada de nombre del archivo de sonido
                mainItem = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PISoundFileName"), capaSonido.filename)
                mainItem.Description = messages.getMessage("PIHSoundFileName")
                ' The sound combo is also editable here, so a name not found in the folder can
                ' still be shown.
                mainItem.Flags = XtremePropertyGrid.PropertyItemFlags.xtpFlagHasComboButton + XtremePropertyGrid.PropertyItemFlags.xtpFlagEditable

                'Obtenemos la lista de los archivos disponibles
                Dim filesEntries As String() = System.IO.Directory.GetFiles(Path.AppPath() + "\resources\sounds", "*.mp3")
                For Each fileEntry As String In filesEntries
                    Dim fileName As String = ""
                    fileName = fileEntry.Substring(fileEntry.LastIndexOf("\") + 1)
                    mainItem.Constraints.Add(fileName, fileEntry)
                Next

                tag.LayerID = layer.ID
                tag.type = PropertyTag.propertyType.DetailsValue
                mainItem.Tag = tag

        End Select
    End Sub

    ''' <summary>
    ''' Shows a library shell as a read-only summary. It clears the grid, then adds name, base
    ''' caliber and description under the effect-properties heading. No tags are attached, and these
    ''' items are not tied to currentEffect.
    ''' </summary>
    Public Sub fillPropertyGridWithEffectData(ByVal effect As VSDSupport.Shell)
        Dim CategoryLayerValues As XtremePropertyGrid.PropertyGridItem
        Dim Item As XtremePropertyGrid.PropertyGridItem

        frmMain.PropertyGrid.propertyGrid.Categories.Clear()

        'PANTALLA DE PROPIEDADES DEL EFECTO
        CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIEffectProperties"))
        CategoryLayerValues.Expanded = True

        'creamos la entrada de nombre del efecto
        Item = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIEffectName"), effect.Name)
        Item.Description = messages.getMessage("PIHEffectName")
        Item.ReadOnly = True

        'creamos la entrada de calibre base
        Item = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PIEffectBaseCaliber"), effect.BaseCaliber)
        Item.Description = messages.getMessage("PIHEffectBaseCaliber")
        Item.ReadOnly = True

        Item = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIEffectDescription"), effect.Description)
        Item.Description = messages.getMessage("PIHEffectDescription")
        Item.ReadOnly = True

    End Sub


    ''' <summary>
    ''' Shows a read-only summary of a pattern after clearing the grid: its name and GetDotCount(),
    ''' the count under the number-of-stars caption. The category reuses the effect-properties
    ''' heading, and the name entry reuses the effect-name description.
    ''' </summary>
    Public Sub fillPropertyGridWithPatternData(ByVal effect As VSDSupport.Pattern)
        Dim CategoryLayerValues As XtremePropertyGrid.PropertyGridItem
        Dim Item As XtremePropertyGrid.PropertyGridItem

        frmMain.PropertyGrid.propertyGrid.Categories.Clear()

        'PANTALLA DE PROPIEDADES DEL PATRON
        CategoryLayerValues = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PIEffectProperties"))
        CategoryLayerValues.Expanded = True

        'creamos la entrada de nombre del patron
        Item = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeText, messages.getMessage("PIPatternName"), effect.Name)
        Item.Description = messages.getMessage("PIHEffectName")
        Item.ReadOnly = True

        'creamos la entrada de numero de estrellas
        Item = CategoryLayerValues.AddChildItem(XtremePropertyGrid.PropertyItemType.xtpItemTypeNumber, messages.getMessage("PINumberOfStars"), effect.GetDotCount())
        Item.Description = messages.getMessage("PIHNumberOfStars")
        Item.ReadOnly = True

    End Sub

End Module
