' Stand-in for the commercial Infragistics progress bar (Infragistics.Win.UltraWinProgressBar),
' which can't be had here: a plain Windows Forms ProgressBar running from 0 to 100.
Namespace Infragistics.Win.UltraWinProgressBar

    Public Class UltraProgressBar
        Inherits ProgressBar
    End Class

End Namespace
