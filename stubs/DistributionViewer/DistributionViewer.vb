' Stand-in for a renderer: the program maker's 3D star distribution viewer, which can't be had
' here. It draws each distribution it holds plainly: a ring of dots in the layer's colour over
' the distribution's angle range, with its values as text.
Imports System.Collections.Generic

Namespace DistributionViewer

    Public Class DistributionData
        Public alpha, beta, width, height As Double
        Public surfaceType, creationType As Integer
        Public layerStep As Integer
        ' &HRRGGBB
        Public layerColor As Integer
    End Class

    Public Class DistributionViewerControl
        Inherits Control

        Private ReadOnly distributions As New List(Of DistributionData)

        Public Sub New()
            DoubleBuffered = True
        End Sub

        Public Sub InitializeViewer()
            Invalidate()
        End Sub

        Public Sub ClearDistributions()
            distributions.Clear()
            Invalidate()
        End Sub

        Public Sub AddDistribution(ByVal d As DistributionData)
            If d IsNot Nothing Then distributions.Add(d)
            Invalidate()
        End Sub

        ' There is no camera to reset in this plain view.
        Public Sub ResetCamera()
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For i As Integer = 0 To distributions.Count - 1
                Dim d As DistributionData = distributions(i)
                Dim left As Integer = 4 + i * 170
                Using brush As New SolidBrush(Color.FromArgb(d.layerColor Or &HFF000000))
                    ' 12 dots from alpha over width degrees, around a 12 pixel circle.
                    For k As Integer = 0 To 11
                        Dim a As Double = (d.alpha + d.width * k / 12) * Math.PI / 180
                        e.Graphics.FillEllipse(brush, CSng(left + 14 + 12 * Math.Cos(a)), CSng(18 - 12 * Math.Sin(a)), 4, 4)
                    Next
                End Using
                Using brush As New SolidBrush(ForeColor)
                    e.Graphics.DrawString("alpha " & d.alpha & "  beta " & d.beta & vbLf &
                        "width " & d.width & "  height " & d.height & vbLf &
                        "surface " & d.surfaceType & "  creation " & d.creationType & "  step " & d.layerStep,
                        Font, brush, left, 36)
                End Using
            Next
        End Sub
    End Class

End Namespace
