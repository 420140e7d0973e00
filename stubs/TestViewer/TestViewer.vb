' Stand-in for a renderer: the program maker's 3D test viewer, which can't be had here. It draws
' no animation; it shows as text what it was handed (effect, caliber, duration, colours) and its
' play state, and keeps a camera the program can read back.
Namespace TestViewer

    Public Enum RENDER_TYPE
        WINDOWS_32
    End Enum

    Public Class PlayerParams
        Public randomRotation As Boolean
        Public caliber As Double
        Public duration As Integer
        Public effectName As String
        Public effectLibrary As Object
        Public particleLibraryFilename As String
        ' "RRGGBB-RRGGBB-..."
        Public colorString As String
        Public renderType As RENDER_TYPE
    End Class

    Public Class CameraProp
        Public x, y, z, rx, ry, rz As Double
    End Class

    Public Class TestViewerControl
        Inherits Control

        Private params As PlayerParams
        Private state As String = "Stopped"
        Private camera As New CameraProp

        Public Sub New()
            DoubleBuffered = True
            ForeColor = Color.White
        End Sub

        Public Sub InitializePlayer(ByVal p As PlayerParams)
            params = p
            SetState("Ready")
        End Sub

        Public Sub DeinitializePlayer()
            params = Nothing
            SetState("Stopped")
        End Sub

        Public Sub ExecutePlay()
            SetState("Playing")
        End Sub

        Public Sub ExecuteStop()
            SetState("Stopped")
        End Sub

        Public Sub ExecutePause()
            SetState("Paused")
        End Sub

        Public Sub ExecuteSnapshot()
            SetState("Snapshot (nothing rendered)")
        End Sub

        Public Sub ExecuteResetCamera()
            camera = New CameraProp
            Invalidate()
        End Sub

        Public Function GetCamera() As CameraProp
            Return camera
        End Function

        Private Sub SetState(ByVal s As String)
            state = s
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim info As String = "Test viewer (no 3D renderer)" & vbLf & "State: " & state & vbLf
            If params Is Nothing Then
                info &= "No effect loaded"
            Else
                info &= "Effect: " & params.effectName & vbLf & "Caliber: " & params.caliber & vbLf &
                    "Duration: " & params.duration & " ms" & vbLf & "Colours: " & params.colorString
            End If
            Using brush As New SolidBrush(ForeColor)
                e.Graphics.DrawString(info, Font, brush, New RectangleF(4, 4, Width - 8, Height - 8))
            End Using
            If params Is Nothing OrElse params.colorString Is Nothing Then Return
            ' One swatch per colour under the text.
            Dim top As Integer = 8 + CInt(e.Graphics.MeasureString(info, Font, Width - 8).Height)
            Dim parts As String() = params.colorString.Split("-"c)
            For i As Integer = 0 To parts.Length - 1
                Dim rgb As Integer
                If Integer.TryParse(parts(i), Globalization.NumberStyles.HexNumber, Nothing, rgb) Then
                    Using brush As New SolidBrush(Color.FromArgb(rgb Or &HFF000000))
                        e.Graphics.FillRectangle(brush, 4 + (i Mod 8) * 18, top + (i \ 8) * 18, 16, 16)
                        e.Graphics.DrawRectangle(Pens.Gray, 4 + (i Mod 8) * 18, top + (i \ 8) * 18, 16, 16)
                    End Using
                End If
            Next
        End Sub
    End Class

End Namespace
