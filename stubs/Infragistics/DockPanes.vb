' Stand-in for the panes, designer controls and enums of the commercial UltraWinDock library,
' which can't be had here. The panes only hold what the designer code sets; UltraDockManager
' (DockManager.vb) lays their controls out. Appearance members are plain properties.
Imports System.Collections.ObjectModel

Namespace Infragistics.Win.UltraWinDock

    Public Enum DockedLocation
        Floating
        DockedLeft
        DockedRight
        DockedTop
        DockedBottom
    End Enum

    ' TabGroup shows the panes as tabs; HorizontalSplit stacks them top to bottom.
    Public Enum ChildPaneStyle
        HorizontalSplit
        TabGroup
    End Enum

    Public Enum CaptionStyle
        OffNotice
    End Enum

    Public Enum DockAreaLayoutStyle
        SeparateDockAreas
    End Enum

    Public Enum WindowStyle
        VisualStudio2005
    End Enum

    Public Class PaneSettings
        Public Property AllowClose As DefaultableBoolean
        Public Property AllowMaximize As DefaultableBoolean
        Public Property CaptionAppearance As Appearance
        Public Property PaneAppearance As Appearance
        Public Property TabAppearance As Appearance
    End Class

    Public Class GroupSettings
        Public Property TabAreaAppearance As Appearance
    End Class

    Public Class PanesCollection
        Inherits Collection(Of DockablePaneBase)

        Public Sub AddRange(panes As DockablePaneBase())
            For Each pane In panes
                Add(pane)
            Next
        End Sub
    End Class

    Public MustInherit Class DockablePaneBase
        Private paneText As String
        ' The tab page or caption label currently showing the text, if any.
        Friend TextShownBy As Control

        Public Property Key As String
        Public Property Size As Size

        Public Property Text As String
            Get
                Return paneText
            End Get
            Set(value As String)
                paneText = value
                If TextShownBy IsNot Nothing Then TextShownBy.Text = value
            End Set
        End Property
    End Class

    Public Class DockAreaPane
        Inherits DockablePaneBase

        Friend ReadOnly Location As DockedLocation

        Public Sub New(location As DockedLocation, id As Guid)
            Me.Location = location
        End Sub

        Public Property ChildPaneStyle As ChildPaneStyle
        Public ReadOnly Property Panes As New PanesCollection
        ' Index in Panes of the tab in front.
        Public Property SelectedTabIndex As Integer
        Public ReadOnly Property DefaultPaneSettings As New PaneSettings
        Public Property DockedBefore As Guid
        Public Property FloatingLocation As Point
        Public Property Maximized As Boolean
    End Class

    Public Class DockableControlPane
        Inherits DockablePaneBase

        Friend Manager As UltraDockManager

        ' Where the pane floats or docks is taken from the DockAreaPane whose Panes hold it.
        Public Sub New(id As Guid, floatingParentId As Guid, floatingIndex As Integer, dockedParentId As Guid, dockedIndex As Integer)
        End Sub

        Public Property Control As Control
        Public Property Closed As Boolean
        Public ReadOnly Property Settings As New PaneSettings
        Public Property OriginalControlBounds As Rectangle
        Public Property MinimumSize As Size
        Public Property FlyoutSize As Size

        Public Sub Show()
            If Closed Then
                Closed = False
                If Manager IsNot Nothing Then Manager.Relayout()
            End If
        End Sub

        ' Brings the pane's tab to the front and focuses its control.
        Public Sub Activate()
            Dim page = TryCast(TextShownBy, TabPage)
            If page IsNot Nothing AndAlso page.Parent IsNot Nothing Then CType(page.Parent, TabControl).SelectedTab = page
            Dim area = If(Manager Is Nothing, Nothing, Manager.AreaOf(Me))
            If area IsNot Nothing Then area.SelectedTabIndex = area.Panes.IndexOf(Me)
            If Control IsNot Nothing Then Control.Focus()
        End Sub
    End Class

    ' The designer's containers. UltraDockManager takes the pane controls out of them and puts
    ' up its own WindowDockingArea panels instead.
    Public Class WindowDockingArea
        Inherits Panel
        Public Property Owner As UltraDockManager
    End Class

    Public Class DockableWindow
        Inherits Panel
        Public Property Owner As UltraDockManager
    End Class

    ' No auto-hide here: these stay hidden.
    Public Class UnpinnedTabArea
        Inherits Control
        Public Property Owner As UltraDockManager
        Public Sub New()
            Visible = False
        End Sub
    End Class

    Public Class AutoHideControl
        Inherits Control
        Public Property Owner As UltraDockManager
        Public Sub New()
            Visible = False
        End Sub
    End Class

End Namespace
