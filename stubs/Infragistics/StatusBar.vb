' Stand-in for the commercial Infragistics status bar (Infragistics.Win.UltraWinStatusBar), which
' can't be had here: a StatusStrip whose keyed panels are clickable labels raising PanelClick.
Imports System.Collections.ObjectModel

Namespace Infragistics.Win.UltraWinStatusBar

    Public Class PanelEventArgs
        Inherits EventArgs
        Public ReadOnly Property Panel As UltraStatusPanel
        Public Sub New(ByVal panel As UltraStatusPanel)
            Me.Panel = panel
        End Sub
    End Class

    Public Class UltraStatusPanel
        Friend ReadOnly Label As New ToolStripStatusLabel

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public ReadOnly Property Key As String

        Public Property Text As String
            Get
                Return Label.Text
            End Get
            Set(ByVal value As String)
                Label.Text = value
            End Set
        End Property
    End Class

    ' Panels by key (case-insensitive); each one shows as a label on the bar.
    Public Class UltraStatusPanelsCollection
        Inherits KeyedCollection(Of String, UltraStatusPanel)

        Private ReadOnly _bar As UltraStatusBar

        Friend Sub New(ByVal bar As UltraStatusBar)
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            _bar = bar
        End Sub

        Public Overloads Function Add(ByVal key As String, Optional ByVal text As String = "") As UltraStatusPanel
            Dim panel As New UltraStatusPanel(key) With {.Text = text}
            Add(panel)
            Return panel
        End Function

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As UltraStatusPanel)
            MyBase.InsertItem(index, item)
            _bar.Items.Insert(index, item.Label)
            AddHandler item.Label.Click, Sub() _bar.OnPanelClick(item)
        End Sub

        Protected Overrides Function GetKeyForItem(ByVal item As UltraStatusPanel) As String
            Return item.Key
        End Function
    End Class

    Public Class UltraStatusBar
        Inherits StatusStrip

        Public Event PanelClick As EventHandler(Of PanelEventArgs)

        Public Sub New()
            Panels = New UltraStatusPanelsCollection(Me)
            ' Panels wrap onto further lines where the bar is narrower than they are.
            LayoutStyle = ToolStripLayoutStyle.Flow
        End Sub

        Public ReadOnly Property Panels As UltraStatusPanelsCollection

        Friend Sub OnPanelClick(ByVal panel As UltraStatusPanel)
            RaiseEvent PanelClick(Me, New PanelEventArgs(panel))
        End Sub
    End Class

End Namespace
