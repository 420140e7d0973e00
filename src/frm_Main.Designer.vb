#Region " Imports "
Imports System.Data.OleDb
Imports DistributionViewer
Imports TestViewer
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinStatusBar
Imports Localization
Imports VSDComponents
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDock
Imports Producer
Imports Infragistics.Excel
Imports PureComponents.TreeView

#End Region

Partial Public Class frm_Main
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Band1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Band2 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim Band3 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("", -1)
        Dim ContextMenuStrings1 As PureComponents.TreeView.ContextMenuStrings = New PureComponents.TreeView.ContextMenuStrings()
        Dim TreeViewStyle1 As PureComponents.TreeView.TreeViewStyle = New PureComponents.TreeView.TreeViewStyle()
        Dim NodeStyle1 As PureComponents.TreeView.NodeStyle = New PureComponents.TreeView.NodeStyle()
        Dim CheckBoxStyle1 As PureComponents.TreeView.CheckBoxStyle = New PureComponents.TreeView.CheckBoxStyle()
        Dim ExpandBoxStyle1 As PureComponents.TreeView.ExpandBoxStyle = New PureComponents.TreeView.ExpandBoxStyle()
        Dim NodeTooltipStyle1 As PureComponents.TreeView.NodeTooltipStyle = New PureComponents.TreeView.NodeTooltipStyle()
        Dim ContextMenuStrings2 As PureComponents.TreeView.ContextMenuStrings = New PureComponents.TreeView.ContextMenuStrings()
        Dim TreeViewStyle2 As PureComponents.TreeView.TreeViewStyle = New PureComponents.TreeView.TreeViewStyle()
        Dim NodeStyle2 As PureComponents.TreeView.NodeStyle = New PureComponents.TreeView.NodeStyle()
        Dim CheckBoxStyle2 As PureComponents.TreeView.CheckBoxStyle = New PureComponents.TreeView.CheckBoxStyle()
        Dim ExpandBoxStyle2 As PureComponents.TreeView.ExpandBoxStyle = New PureComponents.TreeView.ExpandBoxStyle()
        Dim NodeTooltipStyle2 As PureComponents.TreeView.NodeTooltipStyle = New PureComponents.TreeView.NodeTooltipStyle()
        Dim ContextMenuStrings3 As PureComponents.TreeView.ContextMenuStrings = New PureComponents.TreeView.ContextMenuStrings()
        Dim TreeViewStyle3 As PureComponents.TreeView.TreeViewStyle = New PureComponents.TreeView.TreeViewStyle()
        Dim NodeStyle3 As PureComponents.TreeView.NodeStyle = New PureComponents.TreeView.NodeStyle()
        Dim CheckBoxStyle3 As PureComponents.TreeView.CheckBoxStyle = New PureComponents.TreeView.CheckBoxStyle()
        Dim ExpandBoxStyle3 As PureComponents.TreeView.ExpandBoxStyle = New PureComponents.TreeView.ExpandBoxStyle()
        Dim NodeTooltipStyle3 As PureComponents.TreeView.NodeTooltipStyle = New PureComponents.TreeView.NodeTooltipStyle()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Main))
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DockAreaPane1 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedBottom, New System.Guid("561e272a-7449-47de-890e-6298d41266fa"))
        Dim DockableControlPane1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("c716b6c0-c268-40ff-95d4-104626b96360"), New System.Guid("922f302b-6050-4e59-a35d-69bee236a252"), -1, New System.Guid("561e272a-7449-47de-890e-6298d41266fa"), 1)
        Dim DockAreaPane2 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.Floating, New System.Guid("922f302b-6050-4e59-a35d-69bee236a252"))
        Dim DockAreaPane3 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.Floating, New System.Guid("d25f7683-cc73-48b5-ac37-09a86a95b8a1"))
        Dim DockAreaPane4 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.Floating, New System.Guid("a52b1f32-e868-4824-9c3e-2e2e3aaa679f"))
        Dim DockAreaPane5 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedTop, New System.Guid("5b2fa2eb-de69-4b96-8e30-58500e77b47f"))
        Dim DockableControlPane2 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("db587eb5-cf85-4209-897c-696133c87bb6"), New System.Guid("d25f7683-cc73-48b5-ac37-09a86a95b8a1"), -1, New System.Guid("5b2fa2eb-de69-4b96-8e30-58500e77b47f"), 0)
        Dim DockableControlPane3 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("f7ee1262-e92a-4531-8c1c-518f87281e27"), New System.Guid("a52b1f32-e868-4824-9c3e-2e2e3aaa679f"), -1, New System.Guid("5b2fa2eb-de69-4b96-8e30-58500e77b47f"), 0)
        Dim DockAreaPane6 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.Floating, New System.Guid("408e765f-88e6-40df-b980-2181a9007f11"))
        Dim DockAreaPane7 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.Floating, New System.Guid("edfc9736-c365-41e6-be8d-9e91d834abd0"))
        Dim DockAreaPane8 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedTop, New System.Guid("cd26d9c7-baa6-45c7-9da3-3f77020ffdfb"))
        Dim DockableControlPane4 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("40b0ca6b-ddec-4d83-a4ce-4bc7981f5ee5"), New System.Guid("408e765f-88e6-40df-b980-2181a9007f11"), -1, New System.Guid("cd26d9c7-baa6-45c7-9da3-3f77020ffdfb"), 1)
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DockAreaPane9 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedTop, New System.Guid("3f749be5-ee16-4256-b348-73621f3ac83e"))
        Dim DockableControlPane5 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("ad263ad3-64b2-455c-8bf9-7ef940068e86"), New System.Guid("edfc9736-c365-41e6-be8d-9e91d834abd0"), 1, New System.Guid("3f749be5-ee16-4256-b348-73621f3ac83e"), 0)
        Dim DockableControlPane6 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("f798aad7-8bf9-4189-945e-0a3307c91644"), New System.Guid("edfc9736-c365-41e6-be8d-9e91d834abd0"), 0, New System.Guid("3f749be5-ee16-4256-b348-73621f3ac83e"), 1)
        Dim DockableControlPane7 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("93988a5d-aace-446c-8c9d-0afc26b66005"), New System.Guid("edfc9736-c365-41e6-be8d-9e91d834abd0"), 0, New System.Guid("3f749be5-ee16-4256-b348-73621f3ac83e"), 2)
        Dim DockAreaPane10 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedRight, New System.Guid("991d1054-097b-4f91-8c68-a4856eccc819"))
        Dim DockableControlPane8 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("13289606-0506-4df3-96bb-cc4e9d3ac8be"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("991d1054-097b-4f91-8c68-a4856eccc819"), -1)
        Dim DockAreaPane11 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, New System.Guid("c7720ad3-5c73-4e16-90f6-1b95937c164b"))
        Dim DockableControlPane9 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("0d2d7ee4-9bd6-40ad-a962-e15d32d92e5b"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("c7720ad3-5c73-4e16-90f6-1b95937c164b"), -1)
        Dim DockAreaPane12 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedBottom, New System.Guid("db2210dc-d8c5-4e11-b04f-57b1ce3bd966"))
        Dim DockableControlPane10 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("458041c4-dd6c-45db-a4a2-daf69a6afa79"), New System.Guid("00000000-0000-0000-0000-000000000000"), -1, New System.Guid("db2210dc-d8c5-4e11-b04f-57b1ce3bd966"), -1)
        Me.UltraGrid3 = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.UltraGrid1 = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.UltraGrid2 = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.DistributionViewerControl1 = New DistributionViewer.DistributionViewerControl()
        Me.Library_tree = New PureComponents.TreeView.TreeView()
        Me.Components_Tree = New PureComponents.TreeView.TreeView()
        Me.Layers_Tree = New PureComponents.TreeView.TreeView()
        Me.TestViewerControl1 = New TestViewer.TestViewerControl()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._frm_Main_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._frm_Main_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._frm_Main_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me._frm_Main_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea()
        Me.UltraDockManager1 = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
        Me._frm_MainUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._frm_MainUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._frm_MainUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._frm_MainUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._frm_MainAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl()
        Me.DockableWindow5 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.DockableWindow6 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.DockableWindow7 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.DockableWindow8 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.DockableWindow9 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.DockableWindow2 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.WindowDockingArea11 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.UltraGridExcelExporter1 = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter()
        Me.DockableWindow4 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.WindowDockingArea3 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea14 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea5 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea7 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea8 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea9 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea15 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.WindowDockingArea2 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.DockableWindow12 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.TestingParameters = New VSDComponents.XPGContainer()
        Me.PropertyGrid = New VSDComponents.XPGContainer()
        Me.WindowDockingArea4 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.DockableWindow3 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.WindowDockingArea6 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.DockableWindow11 = New Infragistics.Win.UltraWinDock.DockableWindow()
        CType(Me.UltraGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DockableWindow5.SuspendLayout()
        Me.DockableWindow6.SuspendLayout()
        Me.DockableWindow7.SuspendLayout()
        Me.DockableWindow8.SuspendLayout()
        Me.DockableWindow9.SuspendLayout()
        Me.DockableWindow2.SuspendLayout()
        Me.WindowDockingArea11.SuspendLayout()
        Me.DockableWindow4.SuspendLayout()
        Me.WindowDockingArea5.SuspendLayout()
        Me.WindowDockingArea9.SuspendLayout()
        Me.WindowDockingArea15.SuspendLayout()
        Me.WindowDockingArea2.SuspendLayout()
        Me.DockableWindow12.SuspendLayout()
        Me.WindowDockingArea4.SuspendLayout()
        Me.DockableWindow3.SuspendLayout()
        Me.WindowDockingArea6.SuspendLayout()
        Me.DockableWindow11.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraGrid3
        '
        Me.UltraGrid3.Cursor = System.Windows.Forms.Cursors.Default
        Band1.AddButtonCaption = "DummyBand 1"
        Me.UltraGrid3.DisplayLayout.BandsSerializer.Add(Band1)
        Me.UltraGrid3.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop
        Me.UltraGrid3.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraGrid3.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraGrid3.DisplayLayout.Override.CellPadding = 0
        Me.UltraGrid3.DisplayLayout.Override.CellSpacing = 0
        Me.UltraGrid3.DisplayLayout.Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.Both
        Me.UltraGrid3.Location = New System.Drawing.Point(0, 29)
        Me.UltraGrid3.Name = "UltraGrid3"
        Me.UltraGrid3.Size = New System.Drawing.Size(287, 248)
        Me.UltraGrid3.TabIndex = 74
        '
        'UltraGrid1
        '
        Me.UltraGrid1.Cursor = System.Windows.Forms.Cursors.Default
        Band2.AddButtonCaption = "DummyBand 1"
        Me.UltraGrid1.DisplayLayout.BandsSerializer.Add(Band2)
        Me.UltraGrid1.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop
        Me.UltraGrid1.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraGrid1.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraGrid1.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraGrid1.DisplayLayout.Override.CellPadding = 0
        Me.UltraGrid1.DisplayLayout.Override.CellSpacing = 0
        Me.UltraGrid1.DisplayLayout.Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.Both
        Me.UltraGrid1.DisplayLayout.UseFixedHeaders = True
        Me.UltraGrid1.Location = New System.Drawing.Point(0, 29)
        Me.UltraGrid1.Name = "UltraGrid1"
        Me.UltraGrid1.Size = New System.Drawing.Size(992, 33)
        Me.UltraGrid1.SupportThemes = False
        Me.UltraGrid1.TabIndex = 68
        Me.UltraGrid1.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnCellChange
        '
        'UltraGrid2
        '
        Me.UltraGrid2.Cursor = System.Windows.Forms.Cursors.Default
        Band3.AddButtonCaption = "DummyBand 1"
        Me.UltraGrid2.DisplayLayout.BandsSerializer.Add(Band3)
        Me.UltraGrid2.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.FixedAddRowOnTop
        Me.UltraGrid2.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraGrid2.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraGrid2.DisplayLayout.Override.CellPadding = 0
        Me.UltraGrid2.DisplayLayout.Override.CellSpacing = 0
        Me.UltraGrid2.DisplayLayout.Scrollbars = Infragistics.Win.UltraWinGrid.Scrollbars.Both
        Me.UltraGrid2.Location = New System.Drawing.Point(0, 29)
        Me.UltraGrid2.Name = "UltraGrid2"
        Me.UltraGrid2.Size = New System.Drawing.Size(992, 33)
        Me.UltraGrid2.SupportThemes = False
        Me.UltraGrid2.TabIndex = 74
        Me.UltraGrid2.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnCellChange
        '
        'DistributionViewerControl1
        '
        Me.DistributionViewerControl1.AllowDrop = True
        Me.DistributionViewerControl1.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.DistributionViewerControl1.Location = New System.Drawing.Point(0, 29)
        Me.DistributionViewerControl1.Name = "DistributionViewerControl1"
        Me.DistributionViewerControl1.Size = New System.Drawing.Size(992, 91)
        Me.DistributionViewerControl1.TabIndex = 38
        '
        'Library_tree
        '
        Me.Library_tree.AllowAdding = False
        Me.Library_tree.AllowArranging = False
        Me.Library_tree.AllowDeleting = False
        Me.Library_tree.AllowEditing = False
        Me.Library_tree.AutoDragDrop = False
        Me.Library_tree.BackColor = System.Drawing.SystemColors.Control
        Me.Library_tree.CheckBoxes = False
        Me.Library_tree.ContextMenuArranging = False
        Me.Library_tree.ContextMenuEditing = False
        ContextMenuStrings1.AddNode = "Add Node"
        ContextMenuStrings1.Collapse = "Collapse"
        ContextMenuStrings1.Copy = "Copy"
        ContextMenuStrings1.DeleteNode = "Delete Node"
        ContextMenuStrings1.EditNode = "Edit Node"
        ContextMenuStrings1.Expand = "Expand"
        ContextMenuStrings1.LoadXml = "Load Xml..."
        ContextMenuStrings1.MoveBottom = "Move Bottom"
        ContextMenuStrings1.MoveDown = "Move Down"
        ContextMenuStrings1.MoveLeft = "Move Left"
        ContextMenuStrings1.MoveRight = "Move Right"
        ContextMenuStrings1.MoveTop = "Move Top"
        ContextMenuStrings1.MoveUp = "Move Up"
        ContextMenuStrings1.Paste = "Paste"
        ContextMenuStrings1.SaveXml = "Save Xml..."
        Me.Library_tree.ContextMenuStrings = ContextMenuStrings1
        Me.Library_tree.ContextMenuXmlOperations = False
        Me.Library_tree.ExpandOnDblClick = True
        Me.Library_tree.Flags = False
        Me.Library_tree.HideSelection = False
        Me.Library_tree.ImageList = Nothing
        Me.Library_tree.LabelEdit = True
        Me.Library_tree.Location = New System.Drawing.Point(0, 29)
        Me.Library_tree.Multiline = True
        Me.Library_tree.Name = "Library_tree"
        Me.Library_tree.NodeAutoNumbering = False
        Me.Library_tree.PathSeparator = "\"
        Me.Library_tree.SelectionMode = PureComponents.TreeView.SelectionMode.Single
        Me.Library_tree.Size = New System.Drawing.Size(992, 52)
        Me.Library_tree.Sorted = False
        TreeViewStyle1.AutoCollapse = False
        TreeViewStyle1.BackColor = System.Drawing.Color.White
        TreeViewStyle1.BorderColor = System.Drawing.Color.RoyalBlue
        TreeViewStyle1.BorderStyle = PureComponents.TreeView.BorderStyle.FixedSingle
        TreeViewStyle1.FadeColor = System.Drawing.Color.LightSteelBlue
        TreeViewStyle1.FillStyle = PureComponents.TreeView.FillStyle.LeftToRight
        TreeViewStyle1.FlashColor = System.Drawing.Color.Red
        TreeViewStyle1.FullRowSelect = True
        TreeViewStyle1.HighlightSelectedPath = False
        TreeViewStyle1.LineColor = System.Drawing.Color.Gray
        TreeViewStyle1.LineStyle = PureComponents.TreeView.LineStyle.Solid
        TreeViewStyle1.NodeSpaceHorizontal = 0
        TreeViewStyle1.NodeSpaceVertical = 0
        CheckBoxStyle1.BackColor = System.Drawing.Color.White
        CheckBoxStyle1.BorderColor = System.Drawing.Color.CornflowerBlue
        CheckBoxStyle1.BorderStyle = PureComponents.TreeView.CheckBoxBorderStyle.RaisedThin
        CheckBoxStyle1.CheckColor = System.Drawing.Color.RoyalBlue
        CheckBoxStyle1.HoverBackColor = System.Drawing.Color.LightSteelBlue
        CheckBoxStyle1.HoverBorderColor = System.Drawing.Color.RoyalBlue
        CheckBoxStyle1.HoverCheckColor = System.Drawing.Color.Black
        NodeStyle1.CheckBoxStyle = CheckBoxStyle1
        ExpandBoxStyle1.BackColor = System.Drawing.Color.CornflowerBlue
        ExpandBoxStyle1.BorderColor = System.Drawing.Color.RoyalBlue
        ExpandBoxStyle1.ForeColor = System.Drawing.Color.RoyalBlue
        ExpandBoxStyle1.Shape = PureComponents.TreeView.ExpandBoxShape.Square
        NodeStyle1.ExpandBoxStyle = ExpandBoxStyle1
        NodeStyle1.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        NodeStyle1.ForeColor = System.Drawing.Color.Black
        NodeStyle1.HoverBackColor = System.Drawing.Color.LightSteelBlue
        NodeStyle1.HoverForeColor = System.Drawing.Color.Black
        NodeStyle1.Parent = Nothing
        NodeStyle1.SelectedBackColor = System.Drawing.Color.LightSteelBlue
        NodeStyle1.SelectedBorderColor = System.Drawing.Color.CornflowerBlue
        NodeStyle1.SelectedFillStyle = PureComponents.TreeView.FillStyle.TopToBottom
        NodeStyle1.SelectedForeColor = System.Drawing.Color.Black
        NodeTooltipStyle1.BackColor = System.Drawing.Color.LightSteelBlue
        NodeTooltipStyle1.BorderColor = System.Drawing.Color.RoyalBlue
        NodeTooltipStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        NodeTooltipStyle1.ForeColor = System.Drawing.Color.Black
        NodeStyle1.TooltipStyle = NodeTooltipStyle1
        NodeStyle1.UnderlineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        NodeStyle1.UnderlineStyle = PureComponents.TreeView.UnderlineStyle.RowMouseOver
        TreeViewStyle1.NodeStyle = NodeStyle1
        TreeViewStyle1.ShowLines = True
        TreeViewStyle1.ShowPlusMinus = True
        TreeViewStyle1.ShowSubitemsIndicator = False
        TreeViewStyle1.TrackNodeHover = True
        Me.Library_tree.Style = TreeViewStyle1
        Me.Library_tree.TabIndex = 18
        Me.Library_tree.TooltipPopDelay = 1500
        '
        'Components_Tree
        '
        Me.Components_Tree.AllowAdding = False
        Me.Components_Tree.AllowArranging = False
        Me.Components_Tree.AllowDeleting = False
        Me.Components_Tree.AllowEditing = False
        Me.Components_Tree.AutoDragDrop = False
        Me.Components_Tree.BackColor = System.Drawing.SystemColors.Control
        Me.Components_Tree.CheckBoxes = False
        Me.Components_Tree.ContextMenuArranging = False
        Me.Components_Tree.ContextMenuEditing = False
        ContextMenuStrings2.AddNode = "Add Node"
        ContextMenuStrings2.Collapse = "Collapse"
        ContextMenuStrings2.Copy = "Copy"
        ContextMenuStrings2.DeleteNode = "Delete Node"
        ContextMenuStrings2.EditNode = "Edit Node"
        ContextMenuStrings2.Expand = "Expand"
        ContextMenuStrings2.LoadXml = "Load Xml..."
        ContextMenuStrings2.MoveBottom = "Move Bottom"
        ContextMenuStrings2.MoveDown = "Move Down"
        ContextMenuStrings2.MoveLeft = "Move Left"
        ContextMenuStrings2.MoveRight = "Move Right"
        ContextMenuStrings2.MoveTop = "Move Top"
        ContextMenuStrings2.MoveUp = "Move Up"
        ContextMenuStrings2.Paste = "Paste"
        ContextMenuStrings2.SaveXml = "Save Xml..."
        Me.Components_Tree.ContextMenuStrings = ContextMenuStrings2
        Me.Components_Tree.ContextMenuXmlOperations = False
        Me.Components_Tree.ExpandOnDblClick = True
        Me.Components_Tree.Flags = False
        Me.Components_Tree.HideSelection = False
        Me.Components_Tree.ImageList = Nothing
        Me.Components_Tree.LabelEdit = True
        Me.Components_Tree.Location = New System.Drawing.Point(0, 29)
        Me.Components_Tree.Multiline = True
        Me.Components_Tree.Name = "Components_Tree"
        Me.Components_Tree.NodeAutoNumbering = False
        Me.Components_Tree.PathSeparator = "\"
        Me.Components_Tree.SelectionMode = PureComponents.TreeView.SelectionMode.Single
        Me.Components_Tree.Size = New System.Drawing.Size(992, 52)
        Me.Components_Tree.Sorted = False
        TreeViewStyle2.AutoCollapse = False
        TreeViewStyle2.BackColor = System.Drawing.Color.White
        TreeViewStyle2.BorderColor = System.Drawing.Color.RoyalBlue
        TreeViewStyle2.BorderStyle = PureComponents.TreeView.BorderStyle.FixedSingle
        TreeViewStyle2.FadeColor = System.Drawing.Color.LightSteelBlue
        TreeViewStyle2.FillStyle = PureComponents.TreeView.FillStyle.LeftToRight
        TreeViewStyle2.FlashColor = System.Drawing.Color.Red
        TreeViewStyle2.FullRowSelect = True
        TreeViewStyle2.HighlightSelectedPath = False
        TreeViewStyle2.LineColor = System.Drawing.Color.Gray
        TreeViewStyle2.LineStyle = PureComponents.TreeView.LineStyle.Solid
        TreeViewStyle2.NodeSpaceHorizontal = 0
        TreeViewStyle2.NodeSpaceVertical = 0
        CheckBoxStyle2.BackColor = System.Drawing.Color.White
        CheckBoxStyle2.BorderColor = System.Drawing.Color.CornflowerBlue
        CheckBoxStyle2.BorderStyle = PureComponents.TreeView.CheckBoxBorderStyle.RaisedThin
        CheckBoxStyle2.CheckColor = System.Drawing.Color.RoyalBlue
        CheckBoxStyle2.HoverBackColor = System.Drawing.Color.LightSteelBlue
        CheckBoxStyle2.HoverBorderColor = System.Drawing.Color.RoyalBlue
        CheckBoxStyle2.HoverCheckColor = System.Drawing.Color.Black
        NodeStyle2.CheckBoxStyle = CheckBoxStyle2
        ExpandBoxStyle2.BackColor = System.Drawing.Color.CornflowerBlue
        ExpandBoxStyle2.BorderColor = System.Drawing.Color.RoyalBlue
        ExpandBoxStyle2.ForeColor = System.Drawing.Color.RoyalBlue
        ExpandBoxStyle2.Shape = PureComponents.TreeView.ExpandBoxShape.Square
        NodeStyle2.ExpandBoxStyle = ExpandBoxStyle2
        NodeStyle2.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        NodeStyle2.ForeColor = System.Drawing.Color.Black
        NodeStyle2.HoverBackColor = System.Drawing.Color.LightSteelBlue
        NodeStyle2.HoverForeColor = System.Drawing.Color.Black
        NodeStyle2.Parent = Nothing
        NodeStyle2.SelectedBackColor = System.Drawing.Color.LightSteelBlue
        NodeStyle2.SelectedBorderColor = System.Drawing.Color.CornflowerBlue
        NodeStyle2.SelectedFillStyle = PureComponents.TreeView.FillStyle.TopToBottom
        NodeStyle2.SelectedForeColor = System.Drawing.Color.Black
        NodeTooltipStyle2.BackColor = System.Drawing.Color.LightSteelBlue
        NodeTooltipStyle2.BorderColor = System.Drawing.Color.RoyalBlue
        NodeTooltipStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        NodeTooltipStyle2.ForeColor = System.Drawing.Color.Black
        NodeStyle2.TooltipStyle = NodeTooltipStyle2
        NodeStyle2.UnderlineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        NodeStyle2.UnderlineStyle = PureComponents.TreeView.UnderlineStyle.RowMouseOver
        TreeViewStyle2.NodeStyle = NodeStyle2
        TreeViewStyle2.ShowLines = True
        TreeViewStyle2.ShowPlusMinus = True
        TreeViewStyle2.ShowSubitemsIndicator = False
        TreeViewStyle2.TrackNodeHover = True
        Me.Components_Tree.Style = TreeViewStyle2
        Me.Components_Tree.TabIndex = 12
        Me.Components_Tree.TooltipPopDelay = 1500
        '
        'Layers_Tree
        '
        Me.Layers_Tree.AllowAdding = False
        Me.Layers_Tree.AllowArranging = False
        Me.Layers_Tree.AllowDeleting = False
        Me.Layers_Tree.AllowEditing = False
        Me.Layers_Tree.AutoDragDrop = True
        Me.Layers_Tree.BackColor = System.Drawing.SystemColors.Control
        Me.Layers_Tree.CheckBoxes = False
        Me.Layers_Tree.ContextMenuArranging = False
        Me.Layers_Tree.ContextMenuEditing = False
        ContextMenuStrings3.AddNode = "Add Node"
        ContextMenuStrings3.Collapse = "Collapse"
        ContextMenuStrings3.Copy = "Copy"
        ContextMenuStrings3.DeleteNode = "Delete Node"
        ContextMenuStrings3.EditNode = "Edit Node"
        ContextMenuStrings3.Expand = "Expand"
        ContextMenuStrings3.LoadXml = "Load Xml..."
        ContextMenuStrings3.MoveBottom = "Move Bottom"
        ContextMenuStrings3.MoveDown = "Move Down"
        ContextMenuStrings3.MoveLeft = "Move Left"
        ContextMenuStrings3.MoveRight = "Move Right"
        ContextMenuStrings3.MoveTop = "Move Top"
        ContextMenuStrings3.MoveUp = "Move Up"
        ContextMenuStrings3.Paste = "Paste"
        ContextMenuStrings3.SaveXml = "Save Xml..."
        Me.Layers_Tree.ContextMenuStrings = ContextMenuStrings3
        Me.Layers_Tree.ContextMenuXmlOperations = False
        Me.Layers_Tree.ExpandOnDblClick = True
        Me.Layers_Tree.Flags = False
        Me.Layers_Tree.HideSelection = False
        Me.Layers_Tree.ImageList = Nothing
        Me.Layers_Tree.LabelEdit = True
        Me.Layers_Tree.Location = New System.Drawing.Point(0, 29)
        Me.Layers_Tree.Multiline = True
        Me.Layers_Tree.Name = "Layers_Tree"
        Me.Layers_Tree.NodeAutoNumbering = False
        Me.Layers_Tree.PathSeparator = "\"
        Me.Layers_Tree.SelectionMode = PureComponents.TreeView.SelectionMode.Single
        Me.Layers_Tree.Size = New System.Drawing.Size(992, 52)
        Me.Layers_Tree.Sorted = False
        TreeViewStyle3.AutoCollapse = False
        TreeViewStyle3.BackColor = System.Drawing.Color.White
        TreeViewStyle3.BorderColor = System.Drawing.Color.RoyalBlue
        TreeViewStyle3.BorderStyle = PureComponents.TreeView.BorderStyle.FixedSingle
        TreeViewStyle3.FadeColor = System.Drawing.Color.LightSteelBlue
        TreeViewStyle3.FillStyle = PureComponents.TreeView.FillStyle.LeftToRight
        TreeViewStyle3.FlashColor = System.Drawing.Color.Red
        TreeViewStyle3.FullRowSelect = True
        TreeViewStyle3.HighlightSelectedPath = False
        TreeViewStyle3.LineColor = System.Drawing.Color.Gray
        TreeViewStyle3.LineStyle = PureComponents.TreeView.LineStyle.Solid
        TreeViewStyle3.NodeSpaceHorizontal = 0
        TreeViewStyle3.NodeSpaceVertical = 0
        CheckBoxStyle3.BackColor = System.Drawing.Color.White
        CheckBoxStyle3.BorderColor = System.Drawing.Color.CornflowerBlue
        CheckBoxStyle3.BorderStyle = PureComponents.TreeView.CheckBoxBorderStyle.RaisedThin
        CheckBoxStyle3.CheckColor = System.Drawing.Color.RoyalBlue
        CheckBoxStyle3.HoverBackColor = System.Drawing.Color.LightSteelBlue
        CheckBoxStyle3.HoverBorderColor = System.Drawing.Color.RoyalBlue
        CheckBoxStyle3.HoverCheckColor = System.Drawing.Color.Black
        NodeStyle3.CheckBoxStyle = CheckBoxStyle3
        ExpandBoxStyle3.BackColor = System.Drawing.Color.CornflowerBlue
        ExpandBoxStyle3.BorderColor = System.Drawing.Color.RoyalBlue
        ExpandBoxStyle3.ForeColor = System.Drawing.Color.RoyalBlue
        ExpandBoxStyle3.Shape = PureComponents.TreeView.ExpandBoxShape.Square
        NodeStyle3.ExpandBoxStyle = ExpandBoxStyle3
        NodeStyle3.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        NodeStyle3.ForeColor = System.Drawing.Color.Black
        NodeStyle3.HoverBackColor = System.Drawing.Color.LightSteelBlue
        NodeStyle3.HoverForeColor = System.Drawing.Color.Black
        NodeStyle3.Parent = Nothing
        NodeStyle3.SelectedBackColor = System.Drawing.Color.LightSteelBlue
        NodeStyle3.SelectedBorderColor = System.Drawing.Color.CornflowerBlue
        NodeStyle3.SelectedFillStyle = PureComponents.TreeView.FillStyle.TopToBottom
        NodeStyle3.SelectedForeColor = System.Drawing.Color.Black
        NodeTooltipStyle3.BackColor = System.Drawing.Color.LightSteelBlue
        NodeTooltipStyle3.BorderColor = System.Drawing.Color.RoyalBlue
        NodeTooltipStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        NodeTooltipStyle3.ForeColor = System.Drawing.Color.Black
        NodeStyle3.TooltipStyle = NodeTooltipStyle3
        NodeStyle3.UnderlineColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        NodeStyle3.UnderlineStyle = PureComponents.TreeView.UnderlineStyle.RowMouseOver
        TreeViewStyle3.NodeStyle = NodeStyle3
        TreeViewStyle3.ShowLines = True
        TreeViewStyle3.ShowPlusMinus = True
        TreeViewStyle3.ShowSubitemsIndicator = False
        TreeViewStyle3.TrackNodeHover = True
        Me.Layers_Tree.Style = TreeViewStyle3
        Me.Layers_Tree.TabIndex = 16
        Me.Layers_Tree.TooltipPopDelay = 1500
        '
        'TestViewerControl1
        '
        Me.TestViewerControl1.BackColor = System.Drawing.Color.Black
        Me.TestViewerControl1.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TestViewerControl1.Location = New System.Drawing.Point(0, 29)
        Me.TestViewerControl1.Name = "TestViewerControl1"
        Me.TestViewerControl1.Size = New System.Drawing.Size(193, 343)
        Me.TestViewerControl1.TabIndex = 108
        Dim TestViewerStatusBar As New Infragistics.Win.UltraWinStatusBar.UltraStatusBar With {.Dock = System.Windows.Forms.DockStyle.Bottom}
        For Each PanelKey As String In New String() {"stop", "play", "pause", "snapshot", "resetCamera"} : TestViewerStatusBar.Panels.Add(PanelKey, PanelKey) : Next
        AddHandler TestViewerStatusBar.PanelClick, AddressOf Me.TestViewerHandler
        Me.TestViewerControl1.Controls.Add(TestViewerStatusBar)
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'UltraToolbarsManager1
        '
        Appearance1.FontData.Name = "Arial Unicode MS"
        Me.UltraToolbarsManager1.Appearance = Appearance1
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me
        Me.UltraToolbarsManager1.ImageListSmall = Me.ImageList1
        Appearance2.FontData.Name = "Arial Unicode MS"
        Me.UltraToolbarsManager1.MenuSettings.Appearance = Appearance2
        Me.UltraToolbarsManager1.ShowFullMenusDelay = 500
        Me.UltraToolbarsManager1.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.OfficeXP
        Appearance3.FontData.Name = "Arial Unicode MS"
        Me.UltraToolbarsManager1.ToolbarSettings.Appearance = Appearance3
        '
        '_frm_Main_Toolbars_Dock_Area_Left
        '
        Me._frm_Main_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frm_Main_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._frm_Main_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._frm_Main_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frm_Main_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 0)
        Me._frm_Main_Toolbars_Dock_Area_Left.Name = "_frm_Main_Toolbars_Dock_Area_Left"
        Me._frm_Main_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 696)
        Me._frm_Main_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_frm_Main_Toolbars_Dock_Area_Right
        '
        Me._frm_Main_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frm_Main_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._frm_Main_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._frm_Main_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frm_Main_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(992, 0)
        Me._frm_Main_Toolbars_Dock_Area_Right.Name = "_frm_Main_Toolbars_Dock_Area_Right"
        Me._frm_Main_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 696)
        Me._frm_Main_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_frm_Main_Toolbars_Dock_Area_Top
        '
        Me._frm_Main_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frm_Main_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._frm_Main_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._frm_Main_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frm_Main_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._frm_Main_Toolbars_Dock_Area_Top.Name = "_frm_Main_Toolbars_Dock_Area_Top"
        Me._frm_Main_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(992, 0)
        Me._frm_Main_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_frm_Main_Toolbars_Dock_Area_Bottom
        '
        Me._frm_Main_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._frm_Main_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(158, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(245, Byte), Integer))
        Me._frm_Main_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._frm_Main_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._frm_Main_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 696)
        Me._frm_Main_Toolbars_Dock_Area_Bottom.Name = "_frm_Main_Toolbars_Dock_Area_Bottom"
        Me._frm_Main_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(992, 0)
        Me._frm_Main_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraDockManager1
        '
        Me.UltraDockManager1.CaptionStyle = Infragistics.Win.UltraWinDock.CaptionStyle.OffNotice
        Appearance4.FontData.Name = "Arial Unicode MS"
        Me.UltraDockManager1.DefaultGroupSettings.TabAreaAppearance = Appearance4
        DockAreaPane1.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockAreaPane1.DefaultPaneSettings.AllowMaximize = Infragistics.Win.DefaultableBoolean.[True]
        DockAreaPane1.DockedBefore = New System.Guid("922f302b-6050-4e59-a35d-69bee236a252")
        DockAreaPane1.Maximized = True
        DockableControlPane1.Closed = True
        DockableControlPane1.Control = Me.UltraGrid3
        DockableControlPane1.Key = "FilterManager"
        DockableControlPane1.OriginalControlBounds = New System.Drawing.Rectangle(408, 384, 376, 304)
        DockableControlPane1.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
        DockableControlPane1.Size = New System.Drawing.Size(992, 345)
        DockableControlPane1.Text = "Effects Filters"
        DockAreaPane1.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane1})
        DockAreaPane1.Size = New System.Drawing.Size(992, 345)
        DockAreaPane1.Text = "Properties Inspector"
        DockAreaPane2.DockedBefore = New System.Guid("d25f7683-cc73-48b5-ac37-09a86a95b8a1")
        DockAreaPane2.FloatingLocation = New System.Drawing.Point(182, 186)
        DockAreaPane2.Size = New System.Drawing.Size(411, 350)
        DockAreaPane3.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockAreaPane3.DefaultPaneSettings.AllowMaximize = Infragistics.Win.DefaultableBoolean.[True]
        DockAreaPane3.DockedBefore = New System.Guid("a52b1f32-e868-4824-9c3e-2e2e3aaa679f")
        DockAreaPane3.FloatingLocation = New System.Drawing.Point(352, 464)
        DockAreaPane3.Maximized = True
        DockAreaPane3.Size = New System.Drawing.Size(992, 345)
        DockAreaPane3.Text = "Properties Inspector"
        DockAreaPane4.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockAreaPane4.DefaultPaneSettings.AllowMaximize = Infragistics.Win.DefaultableBoolean.[True]
        DockAreaPane4.DockedBefore = New System.Guid("5b2fa2eb-de69-4b96-8e30-58500e77b47f")
        DockAreaPane4.FloatingLocation = New System.Drawing.Point(419, 513)
        DockAreaPane4.Maximized = True
        DockAreaPane4.Size = New System.Drawing.Size(992, 345)
        DockAreaPane4.Text = "Properties Inspector"
        DockAreaPane5.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockAreaPane5.DefaultPaneSettings.AllowMaximize = Infragistics.Win.DefaultableBoolean.[True]
        DockAreaPane5.DockedBefore = New System.Guid("408e765f-88e6-40df-b980-2181a9007f11")
        DockAreaPane5.FloatingLocation = New System.Drawing.Point(419, 513)
        DockAreaPane5.Maximized = True
        DockableControlPane2.Control = Me.UltraGrid1
        DockableControlPane2.Key = "EffectsManager"
        DockableControlPane2.OriginalControlBounds = New System.Drawing.Rectangle(24, 16, 550, 256)
        DockableControlPane2.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
        DockableControlPane2.Size = New System.Drawing.Size(992, 64)
        DockableControlPane2.Text = "Effect Manager"
        DockableControlPane3.Control = Me.UltraGrid2
        DockableControlPane3.Key = "EffectsSortGrid"
        DockableControlPane3.OriginalControlBounds = New System.Drawing.Rectangle(240, 384, 488, 304)
        DockableControlPane3.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
        DockableControlPane3.Size = New System.Drawing.Size(992, 64)
        DockableControlPane3.Text = "Effects Sort"
        DockAreaPane5.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane2, DockableControlPane3})
        DockAreaPane5.SelectedTabIndex = 1
        DockAreaPane5.Size = New System.Drawing.Size(992, 85)
        DockAreaPane5.Text = "Properties Inspector"
        DockAreaPane6.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.HorizontalSplit
        DockAreaPane6.DockedBefore = New System.Guid("edfc9736-c365-41e6-be8d-9e91d834abd0")
        DockAreaPane6.FloatingLocation = New System.Drawing.Point(461, 298)
        DockAreaPane6.Size = New System.Drawing.Size(299, 306)
        DockAreaPane7.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockAreaPane7.DockedBefore = New System.Guid("cd26d9c7-baa6-45c7-9da3-3f77020ffdfb")
        DockAreaPane7.FloatingLocation = New System.Drawing.Point(-106, 411)
        DockAreaPane7.Size = New System.Drawing.Size(992, 341)
        DockAreaPane8.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.HorizontalSplit
        DockAreaPane8.DockedBefore = New System.Guid("3f749be5-ee16-4256-b348-73621f3ac83e")
        DockAreaPane8.FloatingLocation = New System.Drawing.Point(461, 298)
        DockableControlPane4.Control = Me.DistributionViewerControl1
        DockableControlPane4.Key = "DistributionViewer"
        DockableControlPane4.MinimumSize = New System.Drawing.Size(100, 100)
        DockableControlPane4.OriginalControlBounds = New System.Drawing.Rectangle(168, 16, 270, 270)
        DockableControlPane4.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
        Appearance14.FontData.Name = "Arial Unicode MS"
        DockableControlPane4.Settings.CaptionAppearance = Appearance14
        Appearance15.FontData.Name = "Arial Unicode MS"
        DockableControlPane4.Settings.PaneAppearance = Appearance15
        Appearance16.FontData.Name = "Arial Unicode MS"
        DockableControlPane4.Settings.TabAppearance = Appearance16
        DockableControlPane4.Size = New System.Drawing.Size(432, 341)
        DockableControlPane4.Text = "Distribution Viewer"
        DockAreaPane8.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane4})
        DockAreaPane8.Size = New System.Drawing.Size(992, 120)
        DockAreaPane9.ChildPaneStyle = Infragistics.Win.UltraWinDock.ChildPaneStyle.TabGroup
        DockAreaPane9.DockedBefore = New System.Guid("991d1054-097b-4f91-8c68-a4856eccc819")
        DockAreaPane9.FloatingLocation = New System.Drawing.Point(-106, 411)
        DockableControlPane5.Control = Me.Library_tree
        DockableControlPane5.Key = "LibraryTree"
        DockableControlPane5.OriginalControlBounds = New System.Drawing.Rectangle(536, 96, 160, 296)
        DockableControlPane5.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
        DockableControlPane5.Size = New System.Drawing.Size(992, 83)
        DockableControlPane5.Text = "Library"
        DockableControlPane6.Control = Me.Components_Tree
        DockableControlPane6.FlyoutSize = New System.Drawing.Size(158, -1)
        DockableControlPane6.Key = "ComponentsTree"
        DockableControlPane6.OriginalControlBounds = New System.Drawing.Rectangle(24, 24, 184, 160)
        DockableControlPane6.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
        DockableControlPane6.Size = New System.Drawing.Size(992, 83)
        DockableControlPane6.Text = "Components"
        DockableControlPane7.Control = Me.Layers_Tree
        DockableControlPane7.FlyoutSize = New System.Drawing.Size(158, -1)
        DockableControlPane7.Key = "LayersTree"
        DockableControlPane7.OriginalControlBounds = New System.Drawing.Rectangle(192, 176, 112, 120)
        DockableControlPane7.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
        DockableControlPane7.Size = New System.Drawing.Size(992, 83)
        DockableControlPane7.Text = "Layers"
        DockAreaPane9.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane5, DockableControlPane6, DockableControlPane7})
        DockAreaPane9.SelectedTabIndex = 2
        DockAreaPane9.Size = New System.Drawing.Size(992, 104)
        DockableControlPane8.Control = Me.TestViewerControl1
        DockableControlPane8.Key = "TestViewer"
        DockableControlPane8.OriginalControlBounds = New System.Drawing.Rectangle(272, 432, 160, 136)
        DockableControlPane8.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[False]
        DockableControlPane8.Size = New System.Drawing.Size(100, 100)
        DockableControlPane8.Text = "TestViewerControl1"
        DockAreaPane10.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane8})
        DockAreaPane10.Size = New System.Drawing.Size(193, 372)
        DockableControlPane9.Control = Me.TestingParameters
        DockableControlPane9.Key = "TestingParametersPanel"
        DockableControlPane9.OriginalControlBounds = New System.Drawing.Rectangle(343, 352, 76, 144)
        DockableControlPane9.Size = New System.Drawing.Size(100, 100)
        DockableControlPane9.Text = "TestingParameters"
        DockAreaPane11.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane9})
        DockAreaPane11.Size = New System.Drawing.Size(173, 372)
        DockableControlPane10.Control = Me.PropertyGrid
        DockableControlPane10.Key = "PropertyGridPanel"
        DockableControlPane10.OriginalControlBounds = New System.Drawing.Rectangle(407, 382, 72, 144)
        DockableControlPane10.Size = New System.Drawing.Size(100, 100)
        DockableControlPane10.Text = "PropertyGrid"
        DockAreaPane12.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane10})
        DockAreaPane12.Size = New System.Drawing.Size(616, 95)
        Me.UltraDockManager1.DockAreas.AddRange(New Infragistics.Win.UltraWinDock.DockAreaPane() {DockAreaPane1, DockAreaPane2, DockAreaPane3, DockAreaPane4, DockAreaPane5, DockAreaPane6, DockAreaPane7, DockAreaPane8, DockAreaPane9, DockAreaPane10, DockAreaPane11, DockAreaPane12})
        Me.UltraDockManager1.HostControl = Me
        Me.UltraDockManager1.LayoutStyle = Infragistics.Win.UltraWinDock.DockAreaLayoutStyle.SeparateDockAreas
        Me.UltraDockManager1.WindowStyle = Infragistics.Win.UltraWinDock.WindowStyle.VisualStudio2005
        '
        '_frm_MainUnpinnedTabAreaLeft
        '
        Me._frm_MainUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me._frm_MainUnpinnedTabAreaLeft.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frm_MainUnpinnedTabAreaLeft.Location = New System.Drawing.Point(0, 0)
        Me._frm_MainUnpinnedTabAreaLeft.Name = "_frm_MainUnpinnedTabAreaLeft"
        Me._frm_MainUnpinnedTabAreaLeft.Owner = Me.UltraDockManager1
        Me._frm_MainUnpinnedTabAreaLeft.Size = New System.Drawing.Size(0, 696)
        Me._frm_MainUnpinnedTabAreaLeft.TabIndex = 7
        '
        '_frm_MainUnpinnedTabAreaRight
        '
        Me._frm_MainUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
        Me._frm_MainUnpinnedTabAreaRight.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frm_MainUnpinnedTabAreaRight.Location = New System.Drawing.Point(992, 0)
        Me._frm_MainUnpinnedTabAreaRight.Name = "_frm_MainUnpinnedTabAreaRight"
        Me._frm_MainUnpinnedTabAreaRight.Owner = Me.UltraDockManager1
        Me._frm_MainUnpinnedTabAreaRight.Size = New System.Drawing.Size(0, 696)
        Me._frm_MainUnpinnedTabAreaRight.TabIndex = 8
        '
        '_frm_MainUnpinnedTabAreaTop
        '
        Me._frm_MainUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
        Me._frm_MainUnpinnedTabAreaTop.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frm_MainUnpinnedTabAreaTop.Location = New System.Drawing.Point(0, 0)
        Me._frm_MainUnpinnedTabAreaTop.Name = "_frm_MainUnpinnedTabAreaTop"
        Me._frm_MainUnpinnedTabAreaTop.Owner = Me.UltraDockManager1
        Me._frm_MainUnpinnedTabAreaTop.Size = New System.Drawing.Size(992, 0)
        Me._frm_MainUnpinnedTabAreaTop.TabIndex = 9
        '
        '_frm_MainUnpinnedTabAreaBottom
        '
        Me._frm_MainUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._frm_MainUnpinnedTabAreaBottom.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frm_MainUnpinnedTabAreaBottom.Location = New System.Drawing.Point(0, 696)
        Me._frm_MainUnpinnedTabAreaBottom.Name = "_frm_MainUnpinnedTabAreaBottom"
        Me._frm_MainUnpinnedTabAreaBottom.Owner = Me.UltraDockManager1
        Me._frm_MainUnpinnedTabAreaBottom.Size = New System.Drawing.Size(992, 0)
        Me._frm_MainUnpinnedTabAreaBottom.TabIndex = 10
        '
        '_frm_MainAutoHideControl
        '
        Me._frm_MainAutoHideControl.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._frm_MainAutoHideControl.Location = New System.Drawing.Point(22, 0)
        Me._frm_MainAutoHideControl.Name = "_frm_MainAutoHideControl"
        Me._frm_MainAutoHideControl.Owner = Me.UltraDockManager1
        Me._frm_MainAutoHideControl.Size = New System.Drawing.Size(163, 598)
        Me._frm_MainAutoHideControl.TabIndex = 11
        '
        'DockableWindow5
        '
        Me.DockableWindow5.Controls.Add(Me.UltraGrid3)
        Me.DockableWindow5.Location = New System.Drawing.Point(-10000, 0)
        Me.DockableWindow5.Name = "DockableWindow5"
        Me.DockableWindow5.Owner = Me.UltraDockManager1
        Me.DockableWindow5.Size = New System.Drawing.Size(325, 279)
        Me.DockableWindow5.TabIndex = 0
        '
        'DockableWindow6
        '
        Me.DockableWindow6.Controls.Add(Me.UltraGrid1)
        Me.DockableWindow6.Location = New System.Drawing.Point(-10000, 0)
        Me.DockableWindow6.Name = "DockableWindow6"
        Me.DockableWindow6.Owner = Me.UltraDockManager1
        Me.DockableWindow6.Size = New System.Drawing.Size(992, 64)
        Me.DockableWindow6.TabIndex = 0
        '
        'DockableWindow7
        '
        Me.DockableWindow7.Controls.Add(Me.UltraGrid2)
        Me.DockableWindow7.Location = New System.Drawing.Point(0, 0)
        Me.DockableWindow7.Name = "DockableWindow7"
        Me.DockableWindow7.Owner = Me.UltraDockManager1
        Me.DockableWindow7.Size = New System.Drawing.Size(992, 64)
        Me.DockableWindow7.TabIndex = 0
        '
        'DockableWindow8
        '
        Me.DockableWindow8.Controls.Add(Me.DistributionViewerControl1)
        Me.DockableWindow8.Location = New System.Drawing.Point(0, 0)
        Me.DockableWindow8.Name = "DockableWindow8"
        Me.DockableWindow8.Owner = Me.UltraDockManager1
        Me.DockableWindow8.Size = New System.Drawing.Size(992, 120)
        Me.DockableWindow8.TabIndex = 0
        '
        'DockableWindow9
        '
        Me.DockableWindow9.Controls.Add(Me.Library_tree)
        Me.DockableWindow9.Location = New System.Drawing.Point(-10000, 0)
        Me.DockableWindow9.Name = "DockableWindow9"
        Me.DockableWindow9.Owner = Me.UltraDockManager1
        Me.DockableWindow9.Size = New System.Drawing.Size(992, 83)
        Me.DockableWindow9.TabIndex = 0
        '
        'DockableWindow2
        '
        Me.DockableWindow2.Controls.Add(Me.Components_Tree)
        Me.DockableWindow2.Location = New System.Drawing.Point(-10000, 0)
        Me.DockableWindow2.Name = "DockableWindow2"
        Me.DockableWindow2.Owner = Me.UltraDockManager1
        Me.DockableWindow2.Size = New System.Drawing.Size(992, 83)
        Me.DockableWindow2.TabIndex = 0
        '
        'WindowDockingArea11
        '
        Me.WindowDockingArea11.Controls.Add(Me.DockableWindow5)
        Me.WindowDockingArea11.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WindowDockingArea11.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea11.Location = New System.Drawing.Point(0, 346)
        Me.WindowDockingArea11.Name = "WindowDockingArea11"
        Me.WindowDockingArea11.Owner = Me.UltraDockManager1
        Me.WindowDockingArea11.Size = New System.Drawing.Size(992, 350)
        Me.WindowDockingArea11.TabIndex = 76
        '
        'DockableWindow4
        '
        Me.DockableWindow4.Controls.Add(Me.Layers_Tree)
        Me.DockableWindow4.Location = New System.Drawing.Point(0, 0)
        Me.DockableWindow4.Name = "DockableWindow4"
        Me.DockableWindow4.Owner = Me.UltraDockManager1
        Me.DockableWindow4.Size = New System.Drawing.Size(992, 83)
        Me.DockableWindow4.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Interval = 15000
        '
        'WindowDockingArea3
        '
        Me.WindowDockingArea3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WindowDockingArea3.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea3.Location = New System.Drawing.Point(4, 4)
        Me.WindowDockingArea3.Name = "WindowDockingArea3"
        Me.WindowDockingArea3.Owner = Me.UltraDockManager1
        Me.WindowDockingArea3.Size = New System.Drawing.Size(411, 350)
        Me.WindowDockingArea3.TabIndex = 0
        '
        'WindowDockingArea14
        '
        Me.WindowDockingArea14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WindowDockingArea14.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea14.Location = New System.Drawing.Point(4, 4)
        Me.WindowDockingArea14.Name = "WindowDockingArea14"
        Me.WindowDockingArea14.Owner = Me.UltraDockManager1
        Me.WindowDockingArea14.Size = New System.Drawing.Size(992, 345)
        Me.WindowDockingArea14.TabIndex = 0
        '
        'WindowDockingArea1
        '
        Me.WindowDockingArea1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WindowDockingArea1.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea1.Location = New System.Drawing.Point(0, 0)
        Me.WindowDockingArea1.Name = "WindowDockingArea1"
        Me.WindowDockingArea1.Owner = Me.UltraDockManager1
        Me.WindowDockingArea1.Size = New System.Drawing.Size(992, 345)
        Me.WindowDockingArea1.TabIndex = 83
        '
        'WindowDockingArea5
        '
        Me.WindowDockingArea5.Controls.Add(Me.DockableWindow6)
        Me.WindowDockingArea5.Controls.Add(Me.DockableWindow7)
        Me.WindowDockingArea5.Dock = System.Windows.Forms.DockStyle.Top
        Me.WindowDockingArea5.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea5.Location = New System.Drawing.Point(0, 0)
        Me.WindowDockingArea5.Name = "WindowDockingArea5"
        Me.WindowDockingArea5.Owner = Me.UltraDockManager1
        Me.WindowDockingArea5.Size = New System.Drawing.Size(992, 90)
        Me.WindowDockingArea5.TabIndex = 0
        '
        'WindowDockingArea7
        '
        Me.WindowDockingArea7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WindowDockingArea7.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea7.Location = New System.Drawing.Point(4, 4)
        Me.WindowDockingArea7.Name = "WindowDockingArea7"
        Me.WindowDockingArea7.Owner = Me.UltraDockManager1
        Me.WindowDockingArea7.Size = New System.Drawing.Size(299, 306)
        Me.WindowDockingArea7.TabIndex = 0
        '
        'WindowDockingArea8
        '
        Me.WindowDockingArea8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WindowDockingArea8.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea8.Location = New System.Drawing.Point(0, 90)
        Me.WindowDockingArea8.Name = "WindowDockingArea8"
        Me.WindowDockingArea8.Owner = Me.UltraDockManager1
        Me.WindowDockingArea8.Size = New System.Drawing.Size(992, 341)
        Me.WindowDockingArea8.TabIndex = 84
        '
        'WindowDockingArea9
        '
        Me.WindowDockingArea9.Controls.Add(Me.DockableWindow8)
        Me.WindowDockingArea9.Dock = System.Windows.Forms.DockStyle.Top
        Me.WindowDockingArea9.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea9.Location = New System.Drawing.Point(0, 90)
        Me.WindowDockingArea9.Name = "WindowDockingArea9"
        Me.WindowDockingArea9.Owner = Me.UltraDockManager1
        Me.WindowDockingArea9.Size = New System.Drawing.Size(992, 125)
        Me.WindowDockingArea9.TabIndex = 85
        '
        'WindowDockingArea15
        '
        Me.WindowDockingArea15.Controls.Add(Me.DockableWindow9)
        Me.WindowDockingArea15.Controls.Add(Me.DockableWindow2)
        Me.WindowDockingArea15.Controls.Add(Me.DockableWindow4)
        Me.WindowDockingArea15.Dock = System.Windows.Forms.DockStyle.Top
        Me.WindowDockingArea15.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea15.Location = New System.Drawing.Point(0, 215)
        Me.WindowDockingArea15.Name = "WindowDockingArea15"
        Me.WindowDockingArea15.Owner = Me.UltraDockManager1
        Me.WindowDockingArea15.Size = New System.Drawing.Size(992, 109)
        Me.WindowDockingArea15.TabIndex = 0
        '
        'WindowDockingArea2
        '
        Me.WindowDockingArea2.Controls.Add(Me.DockableWindow12)
        Me.WindowDockingArea2.Dock = System.Windows.Forms.DockStyle.Right
        Me.WindowDockingArea2.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea2.Location = New System.Drawing.Point(794, 324)
        Me.WindowDockingArea2.Name = "WindowDockingArea2"
        Me.WindowDockingArea2.Owner = Me.UltraDockManager1
        Me.WindowDockingArea2.Size = New System.Drawing.Size(198, 372)
        Me.WindowDockingArea2.TabIndex = 109
        '
        'DockableWindow12
        '
        Me.DockableWindow12.Controls.Add(Me.TestViewerControl1)
        Me.DockableWindow12.Location = New System.Drawing.Point(5, 0)
        Me.DockableWindow12.Name = "DockableWindow12"
        Me.DockableWindow12.Owner = Me.UltraDockManager1
        Me.DockableWindow12.Size = New System.Drawing.Size(193, 372)
        Me.DockableWindow12.TabIndex = 0
        '
        'TestingParameters
        '
        Me.TestingParameters.Location = New System.Drawing.Point(0, 29)
        Me.TestingParameters.Name = "TestingParameters"
        Me.TestingParameters.Size = New System.Drawing.Size(173, 343)
        Me.TestingParameters.TabIndex = 125
        '
        'PropertyGrid
        '
        Me.PropertyGrid.Location = New System.Drawing.Point(0, 29)
        Me.PropertyGrid.Name = "PropertyGrid"
        Me.PropertyGrid.Size = New System.Drawing.Size(616, 66)
        Me.PropertyGrid.TabIndex = 126
        '
        'WindowDockingArea4
        '
        Me.WindowDockingArea4.Controls.Add(Me.DockableWindow3)
        Me.WindowDockingArea4.Dock = System.Windows.Forms.DockStyle.Left
        Me.WindowDockingArea4.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea4.Location = New System.Drawing.Point(0, 324)
        Me.WindowDockingArea4.Name = "WindowDockingArea4"
        Me.WindowDockingArea4.Owner = Me.UltraDockManager1
        Me.WindowDockingArea4.Size = New System.Drawing.Size(178, 372)
        Me.WindowDockingArea4.TabIndex = 132
        '
        'DockableWindow3
        '
        Me.DockableWindow3.Controls.Add(Me.TestingParameters)
        Me.DockableWindow3.Location = New System.Drawing.Point(0, 0)
        Me.DockableWindow3.Name = "DockableWindow3"
        Me.DockableWindow3.Owner = Me.UltraDockManager1
        Me.DockableWindow3.Size = New System.Drawing.Size(173, 372)
        Me.DockableWindow3.TabIndex = 0
        '
        'WindowDockingArea6
        '
        Me.WindowDockingArea6.Controls.Add(Me.DockableWindow11)
        Me.WindowDockingArea6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WindowDockingArea6.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea6.Location = New System.Drawing.Point(178, 596)
        Me.WindowDockingArea6.Name = "WindowDockingArea6"
        Me.WindowDockingArea6.Owner = Me.UltraDockManager1
        Me.WindowDockingArea6.Size = New System.Drawing.Size(616, 100)
        Me.WindowDockingArea6.TabIndex = 133
        '
        'DockableWindow11
        '
        Me.DockableWindow11.Controls.Add(Me.PropertyGrid)
        Me.DockableWindow11.Location = New System.Drawing.Point(0, 5)
        Me.DockableWindow11.Name = "DockableWindow11"
        Me.DockableWindow11.Owner = Me.UltraDockManager1
        Me.DockableWindow11.Size = New System.Drawing.Size(616, 95)
        Me.DockableWindow11.TabIndex = 0
        '
        'frm_Main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 15)
        Me.ClientSize = New System.Drawing.Size(992, 696)
        Me.Controls.Add(Me._frm_MainAutoHideControl)
        Me.Controls.Add(Me.WindowDockingArea6)
        Me.Controls.Add(Me.WindowDockingArea4)
        Me.Controls.Add(Me.WindowDockingArea2)
        Me.Controls.Add(Me.WindowDockingArea15)
        Me.Controls.Add(Me.WindowDockingArea9)
        Me.Controls.Add(Me.WindowDockingArea5)
        Me.Controls.Add(Me.WindowDockingArea11)
        Me.Controls.Add(Me._frm_MainUnpinnedTabAreaTop)
        Me.Controls.Add(Me._frm_MainUnpinnedTabAreaBottom)
        Me.Controls.Add(Me._frm_MainUnpinnedTabAreaLeft)
        Me.Controls.Add(Me._frm_MainUnpinnedTabAreaRight)
        Me.Controls.Add(Me._frm_Main_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._frm_Main_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._frm_Main_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._frm_Main_Toolbars_Dock_Area_Bottom)
        Me.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "frm_Main"
        Me.Text = "VISUAL SHOW DIRECTOR - FX GENERATOR"
        CType(Me.UltraGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DockableWindow5.ResumeLayout(False)
        Me.DockableWindow6.ResumeLayout(False)
        Me.DockableWindow7.ResumeLayout(False)
        Me.DockableWindow8.ResumeLayout(False)
        Me.DockableWindow9.ResumeLayout(False)
        Me.DockableWindow2.ResumeLayout(False)
        Me.WindowDockingArea11.ResumeLayout(False)
        Me.DockableWindow4.ResumeLayout(False)
        Me.WindowDockingArea5.ResumeLayout(False)
        Me.WindowDockingArea9.ResumeLayout(False)
        Me.WindowDockingArea15.ResumeLayout(False)
        Me.WindowDockingArea2.ResumeLayout(False)
        Me.DockableWindow12.ResumeLayout(False)
        Me.WindowDockingArea4.ResumeLayout(False)
        Me.DockableWindow3.ResumeLayout(False)
        Me.WindowDockingArea6.ResumeLayout(False)
        Me.DockableWindow11.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
