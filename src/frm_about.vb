''' <summary>
''' About form that fades in when loaded and fades out, then closes, when clicked. Both fades step
''' Opacity by 0.01 in a loop with no pause, between 0 and 1.
''' </summary>
Public Class frm_about

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub frm_about_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call fadeIn()
    End Sub


    Private opacityLevel As Double
    Sub fadeIn()
        opacityLevel = 0
        ' The last steps go past 1, which the form's Opacity caps at 1.
        Do
            Me.Opacity = opacityLevel
            opacityLevel = opacityLevel + 0.01
        Loop Until opacityLevel > 1.01
    End Sub

    Sub fadeOut()
        opacityLevel = 1
        Do
            Me.Opacity = opacityLevel
            opacityLevel = opacityLevel - 0.01
        Loop Until opacityLevel < 0
        Me.Close()
    End Sub

    Private Sub frm_about_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Call fadeOut()
    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
End Class
