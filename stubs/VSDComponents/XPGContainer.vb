' Stand-in for the property grid container control of the VSDComponents library, which can't be
' had here: a user control that holds the property grid (see XtremePropertyGrid) filling it.
Namespace VSDComponents

    Public Class XPGContainer
        Inherits UserControl

        Public ReadOnly propertyGrid As New AxXtremePropertyGrid.AxPropertyGrid With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(propertyGrid)
        End Sub
    End Class

End Namespace
