' Stand-in for the commercial Infragistics button control (Infragistics.Win.Misc), which can't be
' had here: a plain Windows Forms Button.
Namespace Infragistics.Win.Misc

    Public Class UltraButton
        Inherits Button
    End Class

End Namespace
