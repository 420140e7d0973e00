' Stand-in for the commercial UltraDockManager component, which can't be had here. It lays the
' panes out over plain Windows Forms containers: each dock area is a panel docked to its side of
' the host with a splitter, a tab group is a TabControl, split panes are stacked with a caption.
' No dragging, floating or auto-hide (floating areas show docked right). Layout files are its own
' small binary format, written by SaveAsBinary and read by LoadFromBinary.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO

Namespace Infragistics.Win.UltraWinDock

    ''' <summary>
    ''' Control panes become known to ControlPanes (their Manager set) when their area is added to
    ''' DockAreas, and Relayout rebuilds the host's docked controls from DockAreas when the host is
    ''' set outside BeginInit/EndInit, at EndInit, and after a layout file loads. A saved layout
    ''' names panes by key and skips areas without control panes, so LoadFromBinary needs each saved
    ''' key already in ControlPanes. Tab changes and splitter drags write back into the areas and
    ''' panes, so the next SaveAsBinary keeps them.
    ''' </summary>
    Public Class DockAreasCollection
        Inherits Collection(Of DockAreaPane)

        Private ReadOnly manager As UltraDockManager

        Friend Sub New(manager As UltraDockManager)
            Me.manager = manager
        End Sub

        Public Sub AddRange(areas As DockAreaPane())
            For Each area In areas
                Add(area)
            Next
        End Sub

        ' Every control pane of an added area becomes known to ControlPanes.
        Protected Overrides Sub InsertItem(index As Integer, area As DockAreaPane)
            MyBase.InsertItem(index, area)
            For Each pane In area.Panes.OfType(Of DockableControlPane)()
                If Not manager.ControlPanes.Contains(pane) Then
                    pane.Manager = manager
                    manager.ControlPanes.Add(pane)
                End If
            Next
        End Sub
    End Class

    Public Class ControlPanesCollection
        Inherits Collection(Of DockableControlPane)

        ' Case-insensitive; an unknown key throws.
        Default Public Overloads ReadOnly Property Item(key As String) As DockableControlPane
            Get
                For Each pane In Me
                    If String.Equals(pane.Key, key, StringComparison.OrdinalIgnoreCase) Then Return pane
                Next
                Throw New KeyNotFoundException("No dockable control pane with the key '" & key & "'.")
            End Get
        End Property
    End Class

    Public Class UltraDockManager
        Inherits Component
        Implements ISupportInitialize

        Private Const FileMark As String = "FXGEN dock layout 1"
        Private host As Control
        Private initializing As Boolean

        Public Sub New()
            DockAreas = New DockAreasCollection(Me)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public Property CaptionStyle As CaptionStyle
        Public ReadOnly Property DefaultGroupSettings As New GroupSettings
        Public Property LayoutStyle As DockAreaLayoutStyle
        Public Property WindowStyle As WindowStyle
        Public ReadOnly Property DockAreas As DockAreasCollection
        Public ReadOnly Property ControlPanes As New ControlPanesCollection

        ' The control (the form) whose sides the areas dock to.
        Public Property HostControl As Control
            Get
                Return host
            End Get
            Set(value As Control)
                host = value
                If Not initializing Then Relayout()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            Relayout()
        End Sub

        Friend Function AreaOf(pane As DockableControlPane) As DockAreaPane
            Return DockAreas.FirstOrDefault(Function(a) a.Panes.Contains(pane))
        End Function

        ' Writes every area holding control panes: where it docks, how its panes are shown, its
        ' size and front tab, then each pane's key, closed state and size.
        Public Sub SaveAsBinary(fileName As String)
            Using w As New BinaryWriter(File.Create(fileName))
                w.Write(FileMark)
                Dim areas = DockAreas.Where(Function(a) a.Panes.OfType(Of DockableControlPane)().Any()).ToList()
                w.Write(areas.Count)
                For Each area In areas
                    w.Write(CInt(area.Location))
                    w.Write(CInt(area.ChildPaneStyle))
                    w.Write(area.Size.Width)
                    w.Write(area.Size.Height)
                    w.Write(area.SelectedTabIndex)
                    Dim panes = area.Panes.OfType(Of DockableControlPane)().ToList()
                    w.Write(panes.Count)
                    For Each pane In panes
                        w.Write(pane.Key)
                        w.Write(pane.Closed)
                        w.Write(pane.Size.Width)
                        w.Write(pane.Size.Height)
                    Next
                Next
            End Using
        End Sub

        ' Replaces the areas with those of the file. A file in another format throws.
        Public Sub LoadFromBinary(fileName As String)
            Dim areas As New List(Of DockAreaPane)
            Using r As New BinaryReader(File.OpenRead(fileName))
                If r.ReadString() <> FileMark Then Throw New InvalidDataException(fileName & " is not a dock layout file.")
                For i = 1 To r.ReadInt32()
                    Dim area As New DockAreaPane(CType(r.ReadInt32(), DockedLocation), Guid.NewGuid())
                    area.ChildPaneStyle = CType(r.ReadInt32(), ChildPaneStyle)
                    area.Size = New Size(r.ReadInt32(), r.ReadInt32())
                    area.SelectedTabIndex = r.ReadInt32()
                    For j = 1 To r.ReadInt32()
                        Dim pane = ControlPanes(r.ReadString())
                        pane.Closed = r.ReadBoolean()
                        pane.Size = New Size(r.ReadInt32(), r.ReadInt32())
                        area.Panes.Add(pane)
                    Next
                    areas.Add(area)
                Next
            End Using
            DockAreas.Clear()
            DockAreas.AddRange(areas.ToArray())
            Relayout()
        End Sub

        ' Rebuilds the host's dock areas from DockAreas. The first area docks outermost.
        Friend Sub Relayout()
            If host Is Nothing Then Return
            host.SuspendLayout()
            For Each c In host.Controls.Cast(Of Control)().ToList()
                If c.Tag Is Me OrElse TypeOf c Is WindowDockingArea OrElse TypeOf c Is UnpinnedTabArea OrElse TypeOf c Is AutoHideControl Then host.Controls.Remove(c)
            Next
            For Each pane In ControlPanes
                pane.TextShownBy = Nothing
            Next
            For Each area In DockAreas
                Dim shown = area.Panes.OfType(Of DockableControlPane)().Where(Function(p) Not p.Closed AndAlso p.Control IsNot Nothing).ToList()
                If shown.Count = 0 Then Continue For
                Dim side = DockStyle.Right
                Select Case area.Location
                    Case DockedLocation.DockedLeft : side = DockStyle.Left
                    Case DockedLocation.DockedTop : side = DockStyle.Top
                    Case DockedLocation.DockedBottom : side = DockStyle.Bottom
                End Select
                Dim box As New WindowDockingArea With {.Owner = Me, .Tag = Me, .Dock = side, .Size = area.Size}
                If area.ChildPaneStyle = ChildPaneStyle.TabGroup AndAlso shown.Count > 1 Then
                    box.Controls.Add(MakeTabs(area, shown))
                Else
                    AddSplitPanes(box, shown)
                End If
                ' Only the size across the side is the area's own (a dragged splitter).
                If side = DockStyle.Left OrElse side = DockStyle.Right Then
                    AddHandler box.Resize, Sub() area.Size = New Size(box.Width, area.Size.Height)
                Else
                    AddHandler box.Resize, Sub() area.Size = New Size(area.Size.Width, box.Height)
                End If
                host.Controls.Add(box)
                box.BringToFront()
                Dim bar As New Splitter With {.Tag = Me, .Dock = side}
                host.Controls.Add(bar)
                bar.BringToFront()
            Next
            ' A filling control (the MDI client) takes what the areas leave.
            For Each c In host.Controls.Cast(Of Control)().Where(Function(x) x.Dock = DockStyle.Fill).ToList()
                c.BringToFront()
            Next
            host.ResumeLayout(True)
        End Sub

        Private Function MakeTabs(area As DockAreaPane, shown As List(Of DockableControlPane)) As TabControl
            Dim tabs As New TabControl With {.Dock = DockStyle.Fill, .Alignment = TabAlignment.Bottom}
            For Each pane In shown
                Dim page As New TabPage(pane.Text)
                pane.Control.Dock = DockStyle.Fill
                page.Controls.Add(pane.Control)
                tabs.TabPages.Add(page)
                pane.TextShownBy = page
            Next
            Dim front = shown.IndexOf(TryCast(If(area.SelectedTabIndex >= 0 AndAlso area.SelectedTabIndex < area.Panes.Count, area.Panes(area.SelectedTabIndex), Nothing), DockableControlPane))
            tabs.SelectedIndex = Math.Max(front, 0)
            AddHandler tabs.SelectedIndexChanged, Sub() If tabs.SelectedIndex >= 0 Then area.SelectedTabIndex = area.Panes.IndexOf(shown(tabs.SelectedIndex))
            Return tabs
        End Function

        ' Each pane gets a section with a caption; the last fills, the others keep their height.
        Private Sub AddSplitPanes(box As Control, shown As List(Of DockableControlPane))
            For i = 0 To shown.Count - 1
                Dim pane = shown(i)
                Dim section As New Panel With {.Dock = If(i = shown.Count - 1, DockStyle.Fill, DockStyle.Top), .Height = pane.Size.Height}
                Dim caption As New Label With {.Dock = DockStyle.Top, .Height = 18, .Text = pane.Text, .BackColor = SystemColors.ActiveCaption, .ForeColor = SystemColors.ActiveCaptionText, .TextAlign = ContentAlignment.MiddleLeft}
                pane.Control.Dock = DockStyle.Fill
                section.Controls.Add(pane.Control)
                section.Controls.Add(caption)
                pane.TextShownBy = caption
                If section.Dock = DockStyle.Top Then AddHandler section.Resize, Sub() pane.Size = New Size(pane.Size.Width, section.Height)
                box.Controls.Add(section)
                section.BringToFront()
                If i < shown.Count - 1 Then
                    Dim bar As New Splitter With {.Dock = DockStyle.Top}
                    box.Controls.Add(bar)
                    bar.BringToFront()
                End If
            Next
        End Sub

    End Class

End Namespace
