' Stand-in for the commercial Infragistics button control (Infragistics.Win.Misc), which can't be
' had here: a plain Windows Forms Button.
Namespace Infragistics.Win.Misc

    Public Class UltraButton
        Inherits Button

        ' Mono's Button leaves its caption out when the room inside its border (4 px a side) is
        ' less than a line, as at the designers' 20 px height: the caption is drawn here then.
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If TextRenderer.MeasureText(Text, Font).Height > ClientSize.Height - 8 Then
                TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
        End Sub
    End Class

End Namespace
