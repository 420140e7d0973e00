' Keeps a list of named distribution presets in presetArray and copies their six numbers onto star
' or shell layers. InitPresetList fills the list through addPreset, and the order of those calls
' fixes each preset's index for getPreset(index). applyPreset looks a preset up by name and writes
' it into a layer's distribution. getPresetNameFromParams works the other way: it returns the name
' of the first preset whose numbers equal a given set.
Imports VSDSupport
Module PresetsManagement
    Public Function getPreset(ByVal index As Integer) As Preset
        Return CType(presetArray(index), Preset)
    End Function

    Public Function addPreset(ByVal name As String, ByVal alfa As Integer, ByVal beta As Integer, ByVal width As Integer, ByVal height As Integer, ByVal surfaceType As Integer, ByVal creationType As Integer) As Integer
        ' returns the index in presetArray of the added preset
        Dim p As New Preset()
        p.name = name
        p.alfa = alfa
        p.beta = beta
        p.width = width
        p.height = height
        p.creationType = creationType
        p.surfaceType = surfaceType
        Return presetArray.Add(p)
    End Function

    Public Sub InitPresetList()
        ' Arguments follow addPreset's order, so in each call the sixth number is surfaceType and
        ' the seventh is creationType; for example, FXGPresets4 gets beta 90, surfaceType 1 and
        ' creationType 2.
        addPreset(messages.getMessage("FXGPresets1"), 0, 0, 360, 180, 1, 1)
        addPreset(messages.getMessage("FXGPresets2"), 180, 0, 180, 180, 1, 1)
        addPreset(messages.getMessage("FXGPresets3"), 0, 0, 180, 180, 1, 1)
        addPreset(messages.getMessage("FXGPresets4"), 0, 90, 180, 180, 1, 2)
        addPreset(messages.getMessage("FXGPresets5"), 0, -90, 180, 180, 1, 2)
        addPreset(messages.getMessage("FXGPresets6"), 0, 0, 360, 0, 3, 1)
        addPreset(messages.getMessage("FXGPresets7"), 0, 0, 0, 360, 3, 1)
        addPreset(messages.getMessage("FXGPresets8"), 0, 90, 15, 15, 2, 1)
        addPreset(messages.getMessage("FXGPresets9"), 0, 90, 40, 40, 2, 1)
        addPreset(messages.getMessage("FXGPresets10"), 0, 90, 60, 60, 2, 1)
        addPreset(messages.getMessage("FXGPresets11"), 0, 90, 1, 1, 3, 4)
    End Sub

    ''' <summary>
    ''' Linear search by name: the first match wins, and Nothing comes back when no preset has that
    ''' name.
    ''' </summary>
    Public Function getPreset(ByVal name As String) As Preset
        Dim i As Integer
        Dim p As Preset
        For i = 0 To presetArray.Count - 1
            p = CType(presetArray(i), Preset)
            If p.name = name Then
                Return p
            End If
        Next
        Return Nothing
    End Function

    Public Sub applyPreset(ByVal name As String, ByRef layer As VSDSupport.Layer)
        Dim p As New Preset
        p = getPreset(name)
        ' Only star and shell layers are written, and a layer of any other type is left as it was;
        ' the preset field alfa feeds distribution.alpha.
        Select Case layer.type
            Case VSDSupport.Layer.LAYER_TYPE.STAR_LAYER
                With CType(layer, VSDSupport.StarLayer)
                    .distribution.alpha = p.alfa
                    .distribution.beta = p.beta
                    .distribution.width = p.width
                    .distribution.height = p.height
                    .distribution.creationType = p.creationType
                    .distribution.surfaceType = p.surfaceType
                End With
            Case VSDSupport.Layer.LAYER_TYPE.SHELL_LAYER
                With CType(layer, VSDSupport.ShellLayer)
                    .distribution.alpha = p.alfa
                    .distribution.beta = p.beta
                    .distribution.width = p.width
                    .distribution.height = p.height
                    .distribution.creationType = p.creationType
                    .distribution.surfaceType = p.surfaceType
                End With
        End Select
    End Sub

    Public Function getPresetNameFromParams(ByVal p As Preset) As String
        Dim pResult As Preset
        Dim i As Integer
        ' The result starts as User Defined, so an empty preset list returns that text.
        Dim presetName As String = "User Defined"
        For i = 0 To presetArray.Count - 1
            pResult = CType(presetArray(i), Preset)
            ' Only the six numbers are compared, never the name; with the presets from
            ' InitPresetList, alfa 0, beta 90, width 40, height 40, surfaceType 2 and creationType
            ' 1 return the FXGPresets9 message.
            If pResult.alfa = p.alfa And _
                 pResult.beta = p.beta And _
                 pResult.creationType = p.creationType And _
                 pResult.height = p.height And _
                 pResult.surfaceType = p.surfaceType And _
                 pResult.width = p.width Then
                presetName = pResult.name
            Else : presetName = "User Defined"
            End If
            ' A matched preset whose own name is User Defined does not end the loop, so the search
            ' goes on to later entries.
            If presetName <> "User Defined" Then
                Return presetName
            End If
        Next
        Return presetName
    End Function
End Module
