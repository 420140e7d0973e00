' Derives color strings and color index counts for effects. reBuildColorString joins an effect's
' Color values as dash-separated hex, and colorsInstring counts them back.
' scanLayersForColorIndexes recurses through a layer tree, using particlesArray and pm to find how
' many colors each particle uses.
Imports VSDSupport

Module CheckControls
    Public Function reBuildColorString(ByVal e As Shell) As String
        Dim i As Integer = 1
        Dim s As String = intToHex(e.GetInformationValue("Color0"))
        ' Color0 is always written; Color1 to Color13 follow until the first empty or zero value,
        ' so at most 14 colors appear.
        While e.GetInformationValue("Color" & i) <> "" AndAlso i <= 13 AndAlso e.GetInformationValue("Color" & i) <> 0
            s &= "-" & intToHex(e.GetInformationValue("Color" & i))
            i = i + 1
        End While
        reBuildColorString = s
    End Function
    Public Function EffectCanPlay(ByVal e As Shell)
        Return True
    End Function
    Function colorsInstring(ByVal colorstring As String) As Integer
        ' Each color is 6 hex digits, with a dash between colors, so n colors take 7n-1
        ' characters; e.g. 13 characters give 14\7 = 2.
        Return (colorstring.Length + 1) \ 7
    End Function

    Public Function scanLayersForColorIndexes(ByVal l As Layer, ByVal base As Integer) As Integer
        Dim ret, sum, colorsUsed, maxret As Integer
        Dim s As StarLayer
        Dim sh As ShellLayer, i As Integer
        If l.type = VSDSupport.TPELayers.PARTICLE Then
            s = l
            ret = s.ColorIndex + base
            For i = 0 To particlesArray.Count - 1
                If DirectCast(particlesArray(i), String) = s.particleName Then
                    colorsUsed = pm.GetParticleColorsUsed(i)
                    Exit For
                End If
            Next
            sum = ret + colorsUsed
            For i = 0 To l.childrenList.Count - 1
                ' Children are offset by this particle's ColorIndex, and the largest end index in
                ' the subtree wins; a particle name missing from particlesArray leaves colorsUsed
                ' at 0.
                maxret = scanLayersForColorIndexes(l.childrenList(i), s.ColorIndex + base)
                If maxret > sum Then sum = maxret
            Next
            Return sum
        ElseIf l.type = VSDSupport.TPELayers.SHELL Then
            sh = l
            ret = sh.colorIndex + base
            ' The referenced shell's root layer is scanned from base 0 and its total is added;
            ' this layer's own children are not visited.
            colorsUsed = scanLayersForColorIndexes(currentLibrary.ShellLibrary.GetShell(sh.effectName).GetLayer(0), 0)
            Return ret + colorsUsed
        End If
        sum = base
        For i = 0 To l.childrenList.Count - 1
            maxret = scanLayersForColorIndexes(l.childrenList(i), base)
            If maxret > sum Then sum = maxret
        Next
        Return sum
    End Function
End Module
