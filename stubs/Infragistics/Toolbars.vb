' Stand-in for the commercial Infragistics toolbars manager (UltraWinToolbars), which can't be
' had here. Tools are registered by key and placed with AddTool; each placement is drawn as a
' standard ToolStrip item (MenuStrip for the main menu bar, ToolStrip for other toolbars,
' ContextMenuStrip for SetContextMenuUltra). Only what FXGEN calls; appearance members are plain
' properties.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinToolbars

    Public Enum ToolbarStyle
        [Default]
        OfficeXP
    End Enum

    Public Enum DockedPosition
        Left
        Right
        Top
        Bottom
    End Enum

    Public Enum ToolDisplayStyle
        [Default]
        ImageAndText
    End Enum

    Public Class ToolClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Tool As ToolBase
        Public Sub New(ByVal tool As ToolBase)
            Me.Tool = tool
        End Sub
    End Class

    Public Class ToolDropdownEventArgs
        Inherits EventArgs
        Public ReadOnly Property Tool As ToolBase
        Public Sub New(ByVal tool As ToolBase)
            Me.Tool = tool
        End Sub
    End Class

    ' Holder of an appearance, for the manager's MenuSettings and ToolbarSettings.
    Public Class ToolbarsManagerSettings
        Public Property Appearance As New Appearance
    End Class

    Public Class UltraToolbarsManager
        Inherits Component
        Implements ISupportInitialize

        Private _container As Control

        Public Event ToolClick As EventHandler(Of ToolClickEventArgs)
        Public Event AfterToolCloseup As EventHandler(Of ToolDropdownEventArgs)

        Public Sub New()
            Toolbars = New UltraToolbarsCollection(Me)
            Tools = New RootToolsCollection(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public ReadOnly Property Toolbars As UltraToolbarsCollection
        Public ReadOnly Property Tools As RootToolsCollection
        Public Property Appearance As New Appearance
        Public Property DesignerFlags As Integer
        Public Property ImageListSmall As ImageList
        Public ReadOnly Property MenuSettings As New ToolbarsManagerSettings
        Public ReadOnly Property ToolbarSettings As New ToolbarsManagerSettings
        Public Property ShowFullMenusDelay As Integer
        Public Property Style As ToolbarStyle

        ' The control the toolbars dock in (the form). Shortcut keys are read from its key preview.
        Public Property DockWithinContainer As Control
            Get
                Return _container
            End Get
            Set(ByVal value As Control)
                _container = value
                If TypeOf value Is Form Then DirectCast(value, Form).KeyPreview = True
                AddHandler value.KeyDown, AddressOf ContainerKeyDown
            End Set
        End Property

        ' Gives the control the popup menu of that key as its right-click menu.
        Public Sub SetContextMenuUltra(ByVal control As Control, ByVal popupMenuKey As String)
            Dim popup = DirectCast(Tools(popupMenuKey), PopupMenuTool)
            Dim menu As New ContextMenuStrip
            popup.AddTarget(menu.Items)
            control.ContextMenuStrip = menu
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Friend Sub OnToolClick(ByVal tool As ToolBase)
            RaiseEvent ToolClick(Me, New ToolClickEventArgs(tool))
        End Sub

        Friend Sub OnAfterToolCloseup(ByVal tool As ToolBase)
            RaiseEvent AfterToolCloseup(Me, New ToolDropdownEventArgs(tool))
        End Sub

        ' A key press matching an enabled button's shortcut clicks that button (first one wins).
        Private Sub ContainerKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            For Each t In Tools
                If TypeOf t Is ButtonTool AndAlso t.SharedProps.Shortcut <> Shortcut.None AndAlso
                        CInt(t.SharedProps.Shortcut) = CInt(e.KeyData) AndAlso t.SharedProps.Enabled Then
                    e.Handled = True
                    e.SuppressKeyPress = True
                    OnToolClick(t)
                    Return
                End If
            Next
        End Sub

        ' Puts the toolbars' strips at the outer edge of the container, the first toolbar outermost.
        Friend Sub PlaceStrips()
            If _container Is Nothing Then Return
            For i = Toolbars.Count - 1 To 0 Step -1
                Dim s = Toolbars(i).Made
                If s IsNot Nothing Then _container.Controls.SetChildIndex(s, _container.Controls.Count - 1)
            Next
        End Sub
    End Class

    ' Placeholder for the four designer dock areas; the strips dock directly in the container.
    Public Class UltraToolbarsDockArea
        Inherits Control
        Public Property DockedPosition As DockedPosition
        Public Property ToolbarsManager As UltraToolbarsManager
    End Class

    Public Class UltraToolbarsCollection
        Inherits KeyedCollection(Of String, UltraToolbar)

        Private ReadOnly _manager As UltraToolbarsManager

        Friend Sub New(ByVal manager As UltraToolbarsManager)
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            _manager = manager
        End Sub

        Public Function AddToolbar(ByVal key As String) As UltraToolbar
            Dim tb As New UltraToolbar(key, _manager)
            Add(tb)
            Return tb
        End Function

        Protected Overrides Function GetKeyForItem(ByVal item As UltraToolbar) As String
            Return item.Key
        End Function
    End Class

    Public Class UltraToolbar
        Friend ReadOnly Manager As UltraToolbarsManager
        ' The strip, once made.
        Friend Made As ToolStrip
        Private _visible As Boolean = True

        Friend Sub New(ByVal key As String, ByVal manager As UltraToolbarsManager)
            Me.Key = key
            Me.Manager = manager
            Tools = New ToolsCollection(Me)
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Tools As ToolsCollection
        ' Set before tools are placed: the bar becomes the form's MenuStrip.
        Public Property IsMainMenuBar As Boolean

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                Strip.Visible = value
            End Set
        End Property

        ' The strip is made on first use, as a MenuStrip or a ToolStrip, and docked in the container.
        Friend ReadOnly Property Strip As ToolStrip
            Get
                If Made Is Nothing Then
                    Made = If(IsMainMenuBar, New MenuStrip, New ToolStrip)
                    Made.Visible = _visible
                    Dim host = Manager.DockWithinContainer
                    If host IsNot Nothing Then
                        host.Controls.Add(Made)
                        If IsMainMenuBar AndAlso TypeOf host Is Form Then DirectCast(host, Form).MainMenuStrip = DirectCast(Made, MenuStrip)
                        Manager.PlaceStrips()
                    End If
                End If
                Return Made
            End Get
        End Property
    End Class

    ' The manager's registry of root tools, by key (case-insensitive; a duplicate key throws).
    Public Class RootToolsCollection
        Inherits KeyedCollection(Of String, ToolBase)

        Private ReadOnly _manager As UltraToolbarsManager

        Friend Sub New(ByVal manager As UltraToolbarsManager)
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            _manager = manager
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ToolBase)
            MyBase.InsertItem(index, item)
            item.Manager = _manager
        End Sub

        Protected Overrides Function GetKeyForItem(ByVal item As ToolBase) As String
            Return item.Key
        End Function
    End Class

    ' Tools placed on a toolbar or in a popup menu: instances of root tools.
    Public Class ToolsCollection
        Inherits KeyedCollection(Of String, ToolBase)

        Private ReadOnly _owner As Object

        Friend Sub New(ByVal owner As Object)
            MyBase.New(StringComparer.OrdinalIgnoreCase)
            _owner = owner
        End Sub

        ' Places an instance of the registered tool of that key, in every place its owner is shown.
        Public Function AddTool(ByVal key As String) As ToolBase
            Dim toolbar = TryCast(_owner, UltraToolbar)
            Dim popup = TryCast(_owner, PopupMenuTool)
            Dim manager = If(toolbar IsNot Nothing, toolbar.Manager, popup.Manager)
            Dim tool = manager.Tools(key).NewInstance()
            Add(tool)
            If toolbar IsNot Nothing Then
                tool.ShowIn(toolbar.Strip.Items)
            Else
                For Each target In popup.Targets
                    tool.ShowIn(target)
                Next
            End If
            Return tool
        End Function

        Protected Overrides Function GetKeyForItem(ByVal item As ToolBase) As String
            Return item.Key
        End Function
    End Class

    Public Class ToolAppearances
        Public Property Appearance As New Appearance
        Public Property AppearanceOnToolbar As New Appearance
    End Class

    ' Properties shared by every instance of a key; changes reach every shown item.
    Public Class SharedProps
        Private ReadOnly _tool As ToolBase
        Private _caption As String = ""
        Private _enabled As Boolean = True
        Private _visible As Boolean = True

        Friend Sub New(ByVal tool As ToolBase)
            _tool = tool
        End Sub

        Public ReadOnly Property AppearancesSmall As New ToolAppearances
        Public Property DisplayStyle As ToolDisplayStyle
        ' Shortcut and tooltip are set before the tool is shown, and read when its items refresh.
        Public Property Shortcut As Shortcut
        Public Property ToolTipText As String = ""

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(ByVal value As String)
                _caption = value
                Refresh()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                Refresh()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                Refresh()
            End Set
        End Property

        Private Sub Refresh()
            For Each inst In _tool.Instances
                inst.Refresh()
            Next
        End Sub
    End Class

    ' Properties of one placement of a tool.
    Public Class InstanceProps
        Private ReadOnly _tool As ToolBase
        Private _isFirstInGroup As Boolean

        Friend Sub New(ByVal tool As ToolBase)
            _tool = tool
        End Sub

        Public ReadOnly Property AppearancesSmall As New ToolAppearances
        Public Property Caption As String
        ' Default defers to SharedProps.Visible.
        Public Property Visible As DefaultableBoolean

        ' True puts a separator before the tool.
        Public Property IsFirstInGroup As Boolean
            Get
                Return _isFirstInGroup
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso Not _isFirstInGroup Then
                    For Each item In _tool.Items
                        Dim owner = item.Owner
                        If owner IsNot Nothing Then owner.Items.Insert(owner.Items.IndexOf(item), New ToolStripSeparator)
                    Next
                End If
                _isFirstInGroup = value
            End Set
        End Property
    End Class

    Public MustInherit Class ToolBase
        Friend Manager As UltraToolbarsManager
        ' The registered tool; an instance shares its SharedProps.
        Friend Root As ToolBase
        Friend Instances As New List(Of ToolBase)
        ' The strip items showing this instance.
        Friend Items As New List(Of ToolStripItem)
        Private _sharedProps As SharedProps
        Private _instanceProps As InstanceProps

        Protected Sub New(ByVal key As String)
            Me.Key = key
            Root = Me
            _sharedProps = New SharedProps(Me)
            _instanceProps = New InstanceProps(Me)
        End Sub

        Public Property Key As String

        Public ReadOnly Property SharedProps As SharedProps
            Get
                Return _sharedProps
            End Get
        End Property

        Public ReadOnly Property InstanceProps As InstanceProps
            Get
                Return _instanceProps
            End Get
        End Property

        Friend Function NewInstance() As ToolBase
            Dim t = DirectCast(MemberwiseClone(), ToolBase)
            t.Root = Me
            t._instanceProps = New InstanceProps(t)
            t.Items = New List(Of ToolStripItem)
            t.Instances = Nothing
            Instances.Add(t)
            Return t
        End Function

        ' Makes the strip item for this instance (a menu item unless overridden).
        Protected Overridable Function NewItem() As ToolStripItem
            Return New ToolStripMenuItem
        End Function

        ' Adds an item for this instance, with its separator, to a strip or drop-down.
        Friend Sub ShowIn(ByVal target As ToolStripItemCollection)
            If InstanceProps.IsFirstInGroup Then target.Add(New ToolStripSeparator)
            Dim item = NewItem()
            item.Name = Key
            Dim img = TryCast(SharedProps.AppearancesSmall.Appearance.Image, Image)
            If img IsNot Nothing Then item.Image = img
            Items.Add(item)
            target.Add(item)
            Refresh()
        End Sub

        ' Applies the shared and instance properties to the items of this instance.
        Friend Sub Refresh()
            Dim p = SharedProps
            Dim shown = If(InstanceProps.Visible = DefaultableBoolean.Default, p.Visible, InstanceProps.Visible = DefaultableBoolean.True)
            For Each item In Items
                If Not TypeOf item Is ToolStripControlHost Then item.Text = p.Caption
                item.Enabled = p.Enabled
                item.Available = shown
                item.ToolTipText = p.ToolTipText
                Dim mi = TryCast(item, ToolStripMenuItem)
                If mi IsNot Nothing AndAlso p.Shortcut <> Shortcut.None Then
                    mi.ShortcutKeyDisplayString = TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(CType(p.Shortcut, Keys))
                End If
            Next
        End Sub
    End Class

    Public Class ButtonTool
        Inherits ToolBase
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub

        Protected Overrides Function NewItem() As ToolStripItem
            Dim item As New ToolStripMenuItem
            AddHandler item.Click, Sub() Manager.OnToolClick(Me)
            Return item
        End Function
    End Class

    Public Class LabelTool
        Inherits ToolBase
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub

        Protected Overrides Function NewItem() As ToolStripItem
            Return New ToolStripLabel
        End Function
    End Class

    Public Class PopupMenuToolSettings
        Public Property SideStripText As String
    End Class

    ' A menu of tools, shown as a menu item with a drop-down, or as a context menu.
    Public Class PopupMenuTool
        Inherits ToolBase

        ' Every drop-down or context menu currently showing this popup's tools.
        Friend Targets As New List(Of ToolStripItemCollection)

        Public Sub New(ByVal key As String)
            MyBase.New(key)
            Tools = New ToolsCollection(Me)
        End Sub

        Public ReadOnly Property Tools As ToolsCollection
        Public ReadOnly Property Settings As New PopupMenuToolSettings
        Public Property AllowTearaway As Boolean

        Friend Sub AddTarget(ByVal target As ToolStripItemCollection)
            Targets.Add(target)
            For Each t In Tools
                t.ShowIn(target)
            Next
        End Sub

        Protected Overrides Function NewItem() As ToolStripItem
            Dim item As New ToolStripMenuItem
            AddTarget(item.DropDownItems)
            Return item
        End Function
    End Class

    Public Class TextBoxTool
        Inherits ToolBase
        Private _text As String = ""

        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub

        Public Property Locked As Boolean

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                If Root IsNot Me Then DirectCast(Root, TextBoxTool)._text = value
            End Set
        End Property

        Protected Overrides Function NewItem() As ToolStripItem
            Dim box As New ToolStripTextBox With {.Text = Text}
            AddHandler box.TextChanged, Sub() Text = box.Text
            Return box
        End Function
    End Class

    ' A drop-down list filled from ValueList; closing it raises AfterToolCloseup with Text set.
    Public Class ComboBoxTool
        Inherits TextBoxTool

        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub

        Public Property ValueList As ValueList

        Protected Overrides Function NewItem() As ToolStripItem
            Dim combo As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
            ' The list is read from ValueList again when it drops down, so later changes to the
            ' ValueList's items show.
            Dim fill = Sub()
                           Dim names = If(ValueList Is Nothing, New List(Of String), ValueList.ValueListItems.ConvertAll(Function(v) v.DisplayText))
                           If names.SequenceEqual(combo.Items.Cast(Of String)) Then Return
                           combo.Items.Clear()
                           combo.Items.AddRange(names.ToArray())
                       End Sub
            fill()
            AddHandler combo.DropDown, Sub() fill()
            AddHandler combo.SelectedIndexChanged, Sub() Text = combo.Text
            AddHandler combo.DropDownClosed,
                Sub()
                    Text = combo.Text
                    Manager.OnAfterToolCloseup(Me)
                End Sub
            Return combo
        End Function
    End Class

    Public Class FontListTool
        Inherits ToolBase
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class PopupColorPickerTool
        Inherits ToolBase
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
    End Class

End Namespace
