''' <summary>
''' Builds the TestViewer player parameters for previewing an effect or pattern, from the same four
''' sources the producer reads. fillTestViewerParams sets random rotation, the current renderer, the
''' library and the particle library path on every path, and it keeps the duration as plain
''' milliseconds. Colour and default rules match fillProducerParams with two exceptions. Patterns
''' take the first TestingParams colour. The effects manager case returns Nothing instead of
''' throwing when the grid selection cannot be read.
''' </summary>
Module TestViewerParams
    ' tiene traccia se devo creare effetto testing, oppure view Library ... etc...
    Enum testing
        CURRENTEFFECT
        EFFECTLIBRARY
        EFFECTSMANAGER
        PATTERNLIBRARY
    End Enum


    Public Function fillTestViewerParams(ByVal from As TestViewerParams.testing) As TestViewer.PlayerParams
        Dim ptv As New TestViewer.PlayerParams
        Dim col As String
        Dim i As Integer
        ' This is set before the Select, so it holds for every source.
        ptv.randomRotation = True

        Select Case from
            Case TestViewerParams.testing.CURRENTEFFECT
                ptv.caliber = TestingParams.Caliber
                ptv.duration = TestingParams.duration
                ' Any value of elementToTest other than EFFECT, including an empty one, previews
                ' currentPattern.
                If elementToTest = "EFFECT" Then
                    ptv.effectName = currentEffect.Name
                Else : ptv.effectName = currentPattern.Name
                End If

                ptv.effectLibrary = currentLibrary
                ptv.particleLibraryFilename = Path.AppPath + "\resources\particles\particlelibrary.lib"
                ' Slots 0 to 15 are scanned from the top, so TestingParams must hold at least 16
                ' colours; slot 0 always stays in the string, zero or not.
                Dim tempIndex As Integer = 15
                While TestingParams.color(tempIndex) = 0 And tempIndex > 0
                    tempIndex = tempIndex - 1
                End While

                If tempIndex >= 0 Then
                    col = intToHex(TestingParams.color(0))
                    For i = 1 To tempIndex
                        ' For example, colours 5 and 7 in slots 0 and 1 with the rest zero leave
                        ' tempIndex at 1 and give the hex of 5, a dash, then the hex of 7.
                        col = col + "-" + intToHex(TestingParams.color(i))
                    Next
                End If
                ptv.colorString = col
                ptv.renderType = currentRenderer
                Return ptv
            Case TestViewerParams.testing.EFFECTLIBRARY
                Dim h As VSDSupport.Shell
                ptv.effectName = frmMain.Library_tree.SelectedNode.Key
                h = currentLibrary.ShellLibrary.GetShell(ptv.effectName)
                ' Empty values take the defaults that opening the effect gives (getFromEffect):
                ' the base caliber, 3000 ms and colour 0.
                Dim tmp As String = h.GetInformationValue("TestingCaliber")
                If tmp = "" Then tmp = CStr(h.BaseCaliber)
                ' CDbl here and CInt below throw on non-numeric stored text, and this branch has
                ' no Try.
                ptv.caliber = CDbl(tmp)
                tmp = h.GetInformationValue("TestingDuration")
                If tmp = "" Then tmp = "3000"
                ptv.duration = CInt(tmp)
                ' The stored text "0" or an empty value counts as an unused colour slot.
                Dim tempIndex As Integer = 15

                ' attach to testing the color of library
                While Val(h.GetInformationValue("Color" & CStr(tempIndex))) = 0 And tempIndex > 0
                    tempIndex = tempIndex - 1
                End While
                If tempIndex >= 0 Then
                    col = intToHex(CInt(Val(h.GetInformationValue("Color0"))))
                    For i = 1 To tempIndex
                        col = col + "-" + intToHex(CInt(Val(h.GetInformationValue("Color" & CStr(i)))))
                    Next
                End If
                ptv.colorString = col
                ptv.renderType = currentRenderer
                ptv.effectLibrary = currentLibrary
                ptv.particleLibraryFilename = Path.AppPath + "\resources\particles\particlelibrary.lib"
                Return ptv
            Case TestViewerParams.testing.PATTERNLIBRARY
                Dim p As VSDSupport.Pattern
                Dim tmp As String
                Dim tmp2 As String
                ptv.effectName = frmMain.Library_tree.SelectedNode.Key
                p = currentLibrary.PatternLibrary.GetPattern(ptv.effectName)

                ' The defaults of 100 and 2000 ms apply here and in the producer; TestingParameters
                ' uses 3000 ms when it loads a pattern.
                tmp = p.GetInformationValue("TestingCaliber")
                If tmp = "" Then
                    tmp = "100"
                End If
                ptv.caliber = CDbl(tmp)
                tmp2 = p.GetInformationValue("TestingDuration")
                If tmp2 = "" Then
                    tmp2 = "2000"
                End If
                ptv.duration = CInt(tmp2)

                ' The pattern's stored values hold no colours, so the first TestingParams colour
                ' is used; after getFromPattern that slot is 0.
                col = intToHex(CInt(TestingParams.color(0)))
                If col = "" Then
                    col = "000000"
                End If
                ptv.colorString = col
                ptv.renderType = currentRenderer
                ptv.effectLibrary = currentLibrary
                ptv.particleLibraryFilename = Path.AppPath + "\resources\particles\particlelibrary.lib"
                Return ptv
            Case TestViewerParams.testing.EFFECTSMANAGER
                Dim caliber As Integer
                Dim duration As Integer
                Dim element As String
                Dim h As VSDSupport.Shell
                Dim effectname As String
                Dim colorstring As String
                Dim array() As String
                ' The Try covers the whole branch, including the grid reads and GetShell, so any
                ' failure yields Nothing and the caller must check for it.
                Try
                    element = frmMain.UltraGrid1.ActiveCell.Text
                    caliber = CInt(frmMain.UltraGrid1.ActiveRow.Cells("CAL").Text)
                    duration = CInt(frmMain.UltraGrid1.ActiveRow.Cells("DUR").Text)
                    ' Mid drops the first six characters. The remainder splits on asterisks into
                    ' the shell name and the colour string, and text without an asterisk makes
                    ' array(1) throw into the Catch.
                    element = Mid(element, 7)
                    array = Split(element, "*")
                    effectname = array(0)
                    colorstring = array(1)
                    ptv.effectName = effectname
                    h = currentLibrary.ShellLibrary.GetShell(ptv.effectName)
                    ptv.caliber = caliber
                    ' Caliber and duration come from the row's CAL and DUR cells, and the duration
                    ' is taken as milliseconds.
                    ptv.duration = duration
                    ptv.colorString = colorstring
                    ptv.renderType = currentRenderer
                    ptv.effectLibrary = currentLibrary
                    ptv.particleLibraryFilename = Path.AppPath + "\resources\particles\particlelibrary.lib"
                Catch
                    ' dentro effects manager l'utente può selezionare una cella vuota e andare a guardarla!
                    ' ad esempio clicca su layer0 e poi clicca su Producer: ecco cosa è successo. 
                    Return Nothing
                End Try
                Return ptv
        End Select
    End Function

End Module
