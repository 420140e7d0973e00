' Stand-in for a renderer: the program maker's effect producer, which renders an effect to frames
' and can't be had here. RunProducer renders nothing; it shows in a dialog what would be produced.
Namespace Producer

    ' The duration holder: hours, minutes, seconds and frames.
    Public Class ProducerTime
        Public hh, mm, ss, ff As Byte
    End Class

    Public Class ProducerEffectParams
        Public caliber As Double
        ' Any object with hh, mm, ss and ff (read late-bound).
        Public duration As Object = New ProducerTime
        Public cameraX, cameraY, cameraZ, cameraRX, cameraRY, cameraRZ As Double
        Public effectName As String
        Public colorString As String
        Public effectLibrary As Object
        Public particleLibraryFilename As String
        Public frameHeight, frameWidth, frameRate As Integer
    End Class

    Public Class EffectProducerForm
        Inherits Form

        Private ReadOnly summary As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(8)}

        Public Sub New()
            Text = "Producer"
            ClientSize = New Size(380, 220)
            StartPosition = FormStartPosition.CenterParent
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Controls.Add(summary)
            Controls.Add(ok)
            AcceptButton = ok
        End Sub

        ' Shows, modal, the effect, duration, frame size and rate, colours and camera it was handed.
        Public Sub RunProducer(ByVal p As ProducerEffectParams)
            If p Is Nothing Then
                summary.Text = "Nothing to produce."
            Else
                Dim d As Object = p.duration
                Dim time As String = "?"
                If d IsNot Nothing Then time = String.Format("{0:00}:{1:00}:{2:00}:{3:00}", d.hh, d.mm, d.ss, d.ff)
                summary.Text = "Rendering is not available here. It would produce:" & vbLf & vbLf &
                    "Effect: " & p.effectName & vbLf & "Caliber: " & p.caliber & vbLf &
                    "Duration (hh:mm:ss:ff): " & time & vbLf &
                    "Frames: " & p.frameWidth & " x " & p.frameHeight & " at " & p.frameRate & " fps" & vbLf &
                    "Colours: " & p.colorString & vbLf &
                    "Camera: " & String.Join(", ", p.cameraX, p.cameraY, p.cameraZ, p.cameraRX, p.cameraRY, p.cameraRZ)
            End If
            ShowDialog()
        End Sub
    End Class

End Namespace
