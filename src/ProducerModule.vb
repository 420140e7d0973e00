''' <summary>
''' Builds the parameter set for the effect producer and starts it. fillProducerParams reads one of
''' four sources, chosen by the testing value: the live TestingParams for the current effect, the
''' shell or pattern selected in the library tree, or the active row of the effects manager grid.
''' Every branch copies the camera position and rotation, fixes a 256 by 256 frame at 30 frames per
''' second and points at the particle library under the application path. Every branch also turns a
''' millisecond duration into hours, minutes, seconds and frames through TimeOp.toTime. initProducer
''' is the entry point, and it hands the result straight to RunProducer.
''' </summary>
Module ProducerModule
    Public Function fillProducerParams(ByVal from As TestViewerParams.testing, ByVal camera As TestViewer.CameraProp) As Producer.ProducerEffectParams
        Dim p As New Producer.ProducerEffectParams
        Dim t As TimeOp
        Dim colorstring As String
        Dim i, tempIndex As Integer

        Select Case from
            Case TestViewerParams.testing.CURRENTEFFECT
                p.caliber = TestingParams.Caliber
                t = New TimeOp
                ' toTime returns a new TimeOp, which replaces t; a duration of 3000 ms gives the
                ' fields 0, 0, 3 and 0.
                t = t.toTime(TestingParams.duration)
                p.duration.hh = t.hh
                p.duration.mm = t.mm
                p.duration.ss = t.ss
                p.duration.ff = t.ff
                p.cameraX = camera.x
                p.cameraY = camera.y
                p.cameraZ = camera.z
                p.cameraRX = camera.rx
                p.cameraRY = camera.ry
                p.cameraRZ = camera.rz
                p.effectName = currentEffect.Name
                p.effectLibrary = currentLibrary
                p.particleLibraryFilename = Path.AppPath + "\resources\particles\particlelibrary.lib"
                p.frameHeight = 256
                p.frameWidth = 256
                ' Slots 0 to 15 are read, so the colour indexer must accept index 15. The loop
                ' walks down from the top slot past zero values and stops at 0, so slot 0 is
                ' always kept even when it is zero.
                tempIndex = 15
                While TestingParams.color(tempIndex) = 0 And tempIndex > 0
                    tempIndex = tempIndex - 1
                End While
                If tempIndex >= 0 Then
                    colorstring = intToHex(TestingParams.color(0))
                    ' Slots are joined in hex with dashes up to the last non-zero one, and zero
                    ' slots below it stay in; with colours 0 to 2 non-zero and the rest zero,
                    ' tempIndex ends at 2 and the string holds three hex values.
                    For i = 1 To tempIndex
                        colorstring = colorstring + "-" + intToHex(TestingParams.color(i))
                    Next
                End If
                p.colorString = colorstring
                p.frameRate = 30
                Return p

            ' Values come from the shell stored in the library under the selected tree key. An
            ' empty value takes the preview's default, as fillTestViewerParams does.
            Case TestViewerParams.testing.EFFECTLIBRARY
                Dim shellToTest As New VSDSupport.Shell
                ' The selected node's Key doubles as the shell name for GetShell, so a tree node
                ' must be selected when this branch runs.
                p.effectName = frmMain.Library_tree.SelectedNode.Key
                shellToTest = currentLibrary.ShellLibrary.GetShell(p.effectName)

                Dim tmp As String = shellToTest.GetInformationValue("TestingCaliber")
                If tmp = "" Then tmp = CStr(shellToTest.BaseCaliber)
                ' CDbl and CInt throw on stored text that is not numeric, and no branch here
                ' catches that.
                p.caliber = CDbl(tmp)
                tmp = shellToTest.GetInformationValue("TestingDuration")
                If tmp = "" Then tmp = "3000"
                t = New TimeOp
                ' milliseconds is set only to pass it back into toTime, whose result then replaces
                ' t.
                t.milliseconds = CInt(tmp)
                t = t.toTime(t.milliseconds)
                p.duration.hh = t.hh
                p.duration.mm = t.mm
                p.duration.ss = t.ss
                p.duration.ff = t.ff
                p.cameraX = camera.x
                p.cameraY = camera.y
                p.cameraZ = camera.z
                p.cameraRX = camera.rx
                p.cameraRY = camera.ry
                p.cameraRZ = camera.rz
                p.frameHeight = 256
                p.frameWidth = 256

                tempIndex = 15
                ' Same trimming as above, but on the stored strings. The text "0" or an empty
                ' value counts as an unused slot.
                While Val(shellToTest.GetInformationValue("Color" & CStr(tempIndex))) = 0 And tempIndex > 0
                    tempIndex = tempIndex - 1
                End While
                If tempIndex >= 0 Then
                    colorstring = intToHex(CInt(Val(shellToTest.GetInformationValue("Color0"))))
                    For i = 1 To tempIndex
                        colorstring = colorstring + "-" + intToHex(CInt(Val(shellToTest.GetInformationValue("Color" & CStr(i)))))
                    Next
                End If
                p.colorString = colorstring

                p.effectLibrary = currentLibrary
                p.frameRate = 30
                p.particleLibraryFilename = Path.AppPath + "\resources\particles\particlelibrary.lib"
                Return p
            Case TestViewerParams.testing.PATTERNLIBRARY
                Dim patternToTest As New VSDSupport.Pattern
                p.effectName = frmMain.Library_tree.SelectedNode.Key
                patternToTest = currentLibrary.PatternLibrary.GetPattern(p.effectName)

                ' Empty values take the preview's defaults, 100 and 2000 ms.
                Dim tmp As String = patternToTest.GetInformationValue("TestingCaliber")
                If tmp = "" Then tmp = "100"
                p.caliber = CDbl(tmp)
                tmp = patternToTest.GetInformationValue("TestingDuration")
                If tmp = "" Then tmp = "2000"
                t = New TimeOp
                t.milliseconds = CInt(tmp)
                t = t.toTime(t.milliseconds)
                p.duration.hh = t.hh
                p.duration.mm = t.mm
                p.duration.ss = t.ss
                p.duration.ff = t.ff
                p.cameraX = camera.x
                p.cameraY = camera.y
                p.cameraZ = camera.z
                p.cameraRX = camera.rx
                p.cameraRY = camera.ry
                p.cameraRZ = camera.rz
                p.frameHeight = 256
                p.frameWidth = 256

                ' Patterns get no colour keys from attachToPattern, so the producer always
                ' receives the single colour intToHex(0).
                colorstring = intToHex(0)
                p.colorString = colorstring

                p.effectLibrary = currentLibrary
                p.frameRate = 30
                p.particleLibraryFilename = Path.AppPath + "\resources\particles\particlelibrary.lib"
                Return p
            Case TestViewerParams.testing.EFFECTSMANAGER
                Dim shellToTest As New VSDSupport.Shell
                ' The grid must have an active cell and row, and CInt throws if the CAL or DUR
                ' cell holds non-numeric text.
                Dim value As String = frmMain.UltraGrid1.ActiveCell.Text
                Dim caliber As Integer = CInt(frmMain.UltraGrid1.ActiveRow.Cells("CAL").Text)
                Dim duration As Integer = CInt(frmMain.UltraGrid1.ActiveRow.Cells("DUR").Text)

                ' Mid is 1-based, so this drops the first six characters. The rest must read
                ' name*colours: the part before the first asterisk is the shell name, and the
                ' second part goes on unchanged as the colour string.
                value = Mid(value, 7)
                Dim array() As String
                Dim effectname As String
                ' Without an asterisk the array has one element and array(1) throws; unlike in
                ' fillTestViewerParams, this branch has no Try, so the exception reaches the
                ' caller.
                array = Split(value, "*")
                effectname = array(0)
                colorstring = array(1)
                p.effectName = effectname
                shellToTest = currentLibrary.ShellLibrary.GetShell(p.effectName)
                ' Caliber and duration come from the row's CAL and DUR cells, and the duration is
                ' taken directly as milliseconds.
                p.caliber = caliber
                t = New TimeOp
                t = t.toTime(duration)
                p.duration.hh = t.hh
                p.duration.mm = t.mm
                p.duration.ss = t.ss
                p.duration.ff = t.ff
                p.cameraX = camera.x
                p.cameraY = camera.y
                p.cameraZ = camera.z
                p.cameraRX = camera.rx
                p.cameraRY = camera.ry
                p.cameraRZ = camera.rz
                p.frameHeight = 256
                p.frameWidth = 256
                p.frameRate = 30
                p.colorString = colorstring
                p.effectLibrary = currentLibrary
                p.particleLibraryFilename = Path.AppPath + "\resources\particles\particlelibrary.lib"
                Return p
        End Select
    End Function

    Public Sub initProducer(ByVal from As TestViewerParams.testing, ByVal camera As TestViewer.CameraProp)
        Dim producer As New Producer.EffectProducerForm
        Dim params As New Producer.ProducerEffectParams

        params = fillProducerParams(from, camera)

        ' A new producer form is created on each call and receives the filled parameters.
        producer.RunProducer(params)
    End Sub
End Module
