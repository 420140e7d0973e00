' Builds the application's Infragistics menus and toolbars through a set of helpers that first
' register a tool under a string key in the UltraToolbarsManager's Tools collection and then place
' an instance of that key on a toolbar or inside a popup menu. fillMainMenu drives the main build,
' and its order matters: the main menu bar must exist before CreateMenu adds menus to it, and each
' menu or cascade must exist before CreateButtonTool puts buttons in it. reCreateMRU rebuilds the
' recent-files cascade, and ToolState enables or disables tools by key on the main form's manager.
' createFSToolbar and fillSortCombo build and later refresh a separate toolbar whose combo lists
' sort names from SortFile.
Option Strict On
Option Explicit On 

Imports Infragistics.Win
Imports FXGEN.globals
Imports Infragistics.Win.UltraWinToolbars
Imports System.Windows.Forms

Module Toolbars
    ''' <summary>
    ''' Adds a toolbar keyed by name. Later helpers find it by that same key, so the name passed
    ''' here must match their toolbar or desttoolbar argument exactly. When mainmenu is True the
    ''' toolbar acts as the form's menu bar.
    ''' </summary>
    Public Sub CreateToolbar(ByVal toolbarManager As UltraToolbarsManager, ByVal name As String, ByVal mainmenu As Boolean)
        'Ajout barre d'outils principale
        toolbarManager.Toolbars.AddToolbar(name)
        toolbarManager.Toolbars.Item(name).IsMainMenuBar = mainmenu
    End Sub

    ''' <summary>
    ''' Registers a popup menu in the manager and then places it on the named toolbar. The tool must
    ''' be in toolbarManager.Tools before AddTool, because AddTool only refers to an existing tool
    ''' by key. An empty sidestrip leaves the menu without side-strip text.
    ''' </summary>
    Public Sub CreateMenu(ByVal toolbarManager As UltraToolbarsManager, ByVal toolbar As String, ByVal name As String, ByVal Caption As String, ByVal sidestrip As String, ByVal tearaway As Boolean)
        Dim myDestToolBar As UltraToolbar
        Dim menu As New PopupMenuTool(name)
        menu.SharedProps.Caption = Caption
        If Not sidestrip = "" Then
            menu.Settings.SideStripText = sidestrip
        End If
        menu.AllowTearaway = tearaway
        toolbarManager.Tools.Add(menu)
        myDestToolBar = toolbarManager.Toolbars(toolbar)
        myDestToolBar.Tools.AddTool(name)

    End Sub

    ''' <summary>
    ''' Makes a submenu inside an existing popup menu. The new tool is added to the manager first,
    ''' which lets father.Tools.AddTool(name) find it by key. Children can then be added to it with
    ''' CreateButtonTool, passing this name as the parent.
    ''' </summary>
    Public Sub CreateCascadeMenu(ByVal toolbarmanager As UltraToolbarsManager, ByVal name As String, ByVal caption As String, ByVal father As PopupMenuTool, ByVal icon As String, ByVal tearAway As Boolean)
        Dim cascade As New PopupMenuTool(name)
        toolbarmanager.Tools.Add(cascade)
        cascade.SharedProps.AppearancesSmall.Appearance.Image = icon
        cascade.AllowTearaway = tearAway
        cascade.SharedProps.Caption = caption
        father.Tools.AddTool(name)
    End Sub

    ''' <summary>
    ''' Puts a button straight onto a toolbar rather than into a menu. Its text is bold and coloured
    ''' only where it sits on that toolbar.
    ''' </summary>
    Public Sub CreateButtonOnToolbar(ByVal toolbarManager As UltraToolbarsManager, ByVal desttoolbar As String, ByVal tools As String, ByVal name As String, ByVal Caption As String, ByVal Shortcut As Shortcut, ByVal icon As String, ByVal isFirstInGroup As Boolean, ByVal enabled As Boolean, ByVal color As Color)
        Dim myButton As New ButtonTool(name)
        myButton.SharedProps.Caption = Caption
        myButton.SharedProps.Shortcut = Shortcut
        ' The value "NONE" means no image, so getBitmap is never called for it. Any other value is
        ' looked up as an icon key.
        If Not icon = "NONE" Then myButton.SharedProps.AppearancesSmall.Appearance.Image = globals.Icons.getBitmap(icon)
        myButton.Key = name
        toolbarManager.Tools.Add(myButton)
        Dim mainToolbar As UltraToolbar
        mainToolbar = toolbarManager.Toolbars(desttoolbar)
        mainToolbar.Tools.AddTool(name)
        ' SharedProps settings such as Enabled, DisplayStyle and ToolTipText apply to every
        ' placement of this key. The InstanceProps lines that follow change only this toolbar
        ' placement.
        mainToolbar.Tools.Item(name).SharedProps.Enabled = enabled
        mainToolbar.Tools.Item(name).SharedProps.DisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.ImageAndText
        mainToolbar.Tools.Item(name).InstanceProps.AppearancesSmall.AppearanceOnToolbar.FontData.Bold = DefaultableBoolean.True
        mainToolbar.Tools.Item(name).InstanceProps.AppearancesSmall.AppearanceOnToolbar.ForeColor = color
        ' The tooltip is built from the caption and the shortcut enum's name. For example, caption
        ' "Test" with Shortcut.F8 gives "Test - F8", and a button without a shortcut shows " -
        ' None".
        mainToolbar.Tools.Item(name).SharedProps.ToolTipText = Caption & " - " & Shortcut.ToString
        mainToolbar.Tools.Item(name).InstanceProps.IsFirstInGroup = isFirstInGroup
    End Sub

    ''' <summary>
    ''' Adds a button to an existing popup menu or cascade, named by tools. The parent must already
    ''' have been made with CreateMenu or CreateCascadeMenu.
    ''' </summary>
    Public Sub CreateButtonTool(ByVal toolbarManager As UltraToolbarsManager, ByVal toolbar As String, ByVal tools As String, ByVal name As String, ByVal Caption As String, ByVal Shortcut As Shortcut, ByVal icon As String, ByVal isFirstInGroup As Boolean, ByVal enabled As Boolean)
        Dim myButton As New ButtonTool(name)
        myButton.SharedProps.Caption = Caption
        myButton.SharedProps.Shortcut = Shortcut
        If Not icon = "NONE" Then myButton.SharedProps.AppearancesSmall.Appearance.Image = globals.Icons.getBitmap(icon)
        myButton.Key = name
        toolbarManager.Tools.Add(myButton)
        Dim toolFather As PopupMenuTool
        ' DirectCast fails at run time if the tool under this key is not a PopupMenuTool. Because
        ' of that, a key for a plain button cannot be used as the parent.
        toolFather = DirectCast(toolbarManager.Tools.Item(tools), PopupMenuTool)
        toolFather.Tools.AddTool(name)
        toolFather.Tools.Item(name).SharedProps.Enabled = enabled
        ' IsFirstInGroup draws a separator above this entry in the menu.
        toolFather.Tools.Item(name).InstanceProps.IsFirstInGroup = isFirstInGroup
    End Sub

    ''' <summary>
    ''' Follows the same register-then-place steps as CreateButtonTool, but creates a font list. The
    ''' shortcut is always None.
    ''' </summary>
    Public Sub CreateFontListTool(ByVal toolbarManager As UltraToolbarsManager, ByVal toolbar As String, ByVal tools As String, ByVal name As String, ByVal Caption As String, ByVal icon As String, ByVal isFirstInGroup As Boolean, ByVal enabled As Boolean)
        Dim ListFontTool As New FontListTool(name)
        ListFontTool.SharedProps.Caption = Caption
        ListFontTool.SharedProps.Shortcut = Shortcut.None
        If Not icon = "NONE" Then ListFontTool.SharedProps.AppearancesSmall.Appearance.Image = globals.Icons.getBitmap(icon)
        ListFontTool.Key = name
        toolbarManager.Tools.Add(ListFontTool)
        Dim toolFather As PopupMenuTool
        toolFather = DirectCast(toolbarManager.Tools.Item(tools), PopupMenuTool)
        toolFather.Tools.AddTool(name)
        toolFather.Tools.Item(name).SharedProps.Enabled = enabled
        toolFather.Tools.Item(name).InstanceProps.IsFirstInGroup = isFirstInGroup
    End Sub
    ''' <summary>
    ''' Follows the same steps as CreateFontListTool, but places a popup colour picker inside the
    ''' parent menu.
    ''' </summary>
    Public Sub CreateColorPickerTool(ByVal toolbarManager As UltraToolbarsManager, ByVal toolbar As String, ByVal tools As String, ByVal name As String, ByVal Caption As String, ByVal icon As String, ByVal isFirstInGroup As Boolean, ByVal enabled As Boolean)
        Dim ColorPickerTool As New PopupColorPickerTool(name)
        ColorPickerTool.SharedProps.Caption = Caption
        ColorPickerTool.SharedProps.Shortcut = Shortcut.None
        If Not icon = "NONE" Then ColorPickerTool.SharedProps.AppearancesSmall.Appearance.Image = globals.Icons.getBitmap(icon)
        ColorPickerTool.Key = name
        toolbarManager.Tools.Add(ColorPickerTool)
        Dim toolFather As PopupMenuTool
        toolFather = DirectCast(toolbarManager.Tools.Item(tools), PopupMenuTool)
        toolFather.Tools.AddTool(name)
        toolFather.Tools.Item(name).SharedProps.Enabled = enabled
        toolFather.Tools.Item(name).InstanceProps.IsFirstInGroup = isFirstInGroup
    End Sub

    ''' <summary>
    ''' Puts a labelled text box on a toolbar. A separate LabelTool keyed "lbl_" plus the name
    ''' carries the caption, so the key "lbl_" &amp; name must not already be in use.
    ''' </summary>
    Public Sub CreateTextBoxtoolonToolbar(ByVal toolbarManager As UltraToolbarsManager, ByVal desttoolbar As String, ByVal tools As String, ByVal name As String, ByVal Caption As String, ByVal icon As String, ByVal isFirstInGroup As Boolean, ByVal enabled As Boolean)
        Dim myTextBox As New TextBoxTool(name)
        Dim myLabel As New Infragistics.Win.UltraWinToolbars.LabelTool("lbl_" & name)
        myTextBox.SharedProps.Caption = Caption
        myTextBox.SharedProps.Shortcut = Shortcut.None
        If Not icon = "NONE" Then myTextBox.SharedProps.AppearancesSmall.Appearance.Image = globals.Icons.getBitmap(icon)
        myTextBox.Key = name
        myTextBox.SharedProps.Caption = Caption
        myTextBox.Locked = False
        ' The caption is also set on the instance, so this placement shows it as well as the
        ' shared props.
        myTextBox.InstanceProps.Caption = Caption
        myLabel.SharedProps.Caption = Caption
        toolbarManager.Tools.Add(myTextBox)
        toolbarManager.Tools.Add(myLabel)

        Dim myDestToolBar As UltraToolbar
        myDestToolBar = toolbarManager.Toolbars(desttoolbar)
        ' The label is placed before the text box, so it appears just ahead of it on the toolbar.
        myDestToolBar.Tools.AddTool("lbl_" & name)
        myDestToolBar.Tools.AddTool(name)
        myDestToolBar.Tools.Item(name).SharedProps.Enabled = enabled
        ' The group break is set on the label rather than the text box, so any separator comes
        ' before the label and text box pair.
        myDestToolBar.Tools.Item("lbl_" & name).InstanceProps.IsFirstInGroup = isFirstInGroup

    End Sub

    ''' <summary>
    ''' Builds the whole main menu bar in one pass. Each menu is created before its items, and every
    ''' caption except the MRU file names and the two CT menu titles comes from messages.getMessage
    ''' with the tool's own key.
    ''' </summary>
    Sub fillMainMenu(ByRef menu As UltraToolbarsManager, ByRef messages As Localization.SDLocalization.MsgTexts)

        ' This must run first, because every CreateMenu call below looks up "MainToolBar" by key.
        CreateToolbar(menu, "MainToolBar", True)
        'File in MainMenu
        CreateMenu(menu, "MainToolBar", "MnuFXGLibrary", messages.getMessage("MnuFXGLibrary"), "FX GENERATOR", True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLibrary", "MnuFXGNewLibrary", messages.getMessage("MnuFXGNewLibrary"), Shortcut.CtrlN, "ICO_NEW", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLibrary", "MnuFXGOpenLibrary", messages.getMessage("MnuFXGOpenLibrary"), Shortcut.CtrlO, "ICO_OPEN", False, True)
        'Création du menu recentFiles
        CreateCascadeMenu(menu, "MnuFXGMRU", messages.getMessage("MnuFXGOpenRecent"), DirectCast(menu.Tools("MnuFXGLibrary"), PopupMenuTool), "ICO_OPEN", False)
        ' Each recent file gets a button keyed "MnuFXGMRU_" plus its list index, with the file
        ' entry itself as the caption. Index 2, for example, becomes key MnuFXGMRU_2. An empty
        ' list runs the loop zero times and leaves the cascade empty.
        For I As Integer = 0 To mostRecentFiles.items.Count - 1
            CreateButtonTool(menu, "MainToolBar", "MnuFXGMRU", "MnuFXGMRU_" & CStr(I), CStr(mostRecentFiles.items(I)), Shortcut.None, "ICO_OPEN", False, True)
        Next
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLibrary", "MnuFXGSaveLibrary", messages.getMessage("MnuFXGSaveLibrary"), Shortcut.CtrlS, "ICO_SAVE", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLibrary", "MnuFXGSaveLibraryAs", messages.getMessage("MnuFXGSaveLibraryAs"), Shortcut.None, "NONE", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLibrary", "MnuFXGImportLibrary", messages.getMessage("MnuFXGImportLibrary"), Shortcut.None, "NONE", False, False)
        ' MnuRefresh starts a new group and is created disabled. It and the other items created
        ' with enabled False can be switched later through ToolState using their keys.
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLibrary", "MnuRefresh", messages.getMessage("MnuRefresh"), Shortcut.F3, "NONE", True, False)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLibrary", "MnuFXGExit", messages.getMessage("MnuFXGExit"), Shortcut.None, "ICO_EXIT", True, True)

        'EM Menu
        CreateMenu(menu, "MainToolBar", "MnuFXGEM", messages.getMessage("MnuFXGEM"), "", True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMNew", messages.getMessage("MnuFXGEMNew"), Shortcut.None, "ICO_NEW", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMOpen", messages.getMessage("MnuFXGEMOpen"), Shortcut.None, "ICO_OPEN", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMSaveAs", messages.getMessage("MnuFXGEMSaveAs"), Shortcut.None, "ICO_SAVE", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMExport505", messages.getMessage("MnuFXGEMExport505"), Shortcut.None, "ICO_SAVEALL", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMSortOpen", messages.getMessage("MnuFXGEMSortOpen"), Shortcut.None, "ICO_OPEN", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMSortNew", messages.getMessage("MnuFXGEMSortNew"), Shortcut.None, "ICO_NEW", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMExportExcel", messages.getMessage("MnuFXGEMExportExcel"), Shortcut.None, "NONE", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMCopyToClipboard", messages.getMessage("MnuFXGEMCopyToClipboard"), Shortcut.F5, "ICO_COPY", True, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMAssign", messages.getMessage("MnuFXGEMAssign"), Shortcut.CtrlF5, "ICO_ADDPFT", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMFilldown", messages.getMessage("MnuFXGEMFilldown"), Shortcut.CtrlF9, "ICO_FILLDOWN", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGEM", "MnuFXGEMNewFromLibrary", messages.getMessage("MnuFXGEMNewFromLibrary"), Shortcut.None, "ICO_NEW", True, True)

        'Tools Menu
        CreateMenu(menu, "MainToolBar", "MnuFXGTools", messages.getMessage("MnuFXGTools"), "", False)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGTools", "MnuFXGProducer", messages.getMessage("MnuFXGProducer"), Shortcut.F10, "NONE", False, False)
        'Layouts manager Menu
        CreateCascadeMenu(menu, "MnuFXGLayout", messages.getMessage("MnuFXGLayoutManager"), DirectCast(menu.Tools("MnuFXGTools"), PopupMenuTool), "ICO_WORKSPACE", False)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLayout", "MnuFXGSaveLayout", messages.getMessage("MnuFXGSaveLayout"), Shortcut.None, "ICO_SAVE", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLayout", "MnuFXGOpenLayout", messages.getMessage("MnuFXGOpenLayout"), Shortcut.None, "ICO_OPEN", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLayout", "MnuFXGLayout1", messages.getMessage("MnuFXGLayout1"), Shortcut.None, "NONE", True, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLayout", "MnuFXGLayout2", messages.getMessage("MnuFXGLayout2"), Shortcut.None, "NONE", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLayout", "MnuFXGLayout3", messages.getMessage("MnuFXGLayout3"), Shortcut.None, "NONE", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGLayout", "MnuFXGSaveLayoutAsDefault", messages.getMessage("MnuFXGSaveLayoutAsDefault"), Shortcut.None, "NONE", True, True)

        'Help Menu
        CreateMenu(menu, "MainToolBar", "MnuFXGHelp", messages.getMessage("MnuFXGHelp"), "", False)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGHelp", "MnuFXGUserGuide", messages.getMessage("MnuFXGUserGuide"), Shortcut.F1, "ICO_HELP", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGHelp", "MnuFXGShowDirectorWebSite", messages.getMessage("MnuFXGShowDirectorWebSite"), Shortcut.None, "ICO_HELP", False, True)
        CreateButtonTool(menu, "MainToolBar", "MnuFXGHelp", "MnuFXGDormeZaWebSite", messages.getMessage("MnuFXGDormeZaWebSite"), Shortcut.None, "ICO_HELP", False, True)

        'Menu About
        CreateButtonTool(menu, "MainToolBar", "MnuFXGHelp", "MnuFXGAbout", messages.getMessage("MnuFXGAbout"), Shortcut.None, "NONE", False, True)

        'TOOLBAR
        CreateButtonOnToolbar(menu, "MainToolBar", "MnuFXGTest", "MnuFXGTest", messages.getMessage("MnuFXGTest"), Shortcut.F8, "NONE", False, True, Color.Red)

        'CT Menu
        CreateMenu(menu, "MainToolBar", "MnuCTLayers", "Layers Management", "", True)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGAddStarLayer", messages.getMessage("MnuCTFXGAddStarLayer"), Shortcut.None, "ICO_PARTICLE", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGAddShellLayer", messages.getMessage("MnuCTFXGAddShellLayer"), Shortcut.None, "ICO_SHELL", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGAddPatternLayer", messages.getMessage("MnuCTFXGAddPatternLayer"), Shortcut.None, "ICO_PATTERN", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGAddBehaviorLayer", messages.getMessage("MnuCTFXGAddBehaviorLayer"), Shortcut.None, "ICO_BEHAVIOR", True, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGAddDelayLayer", messages.getMessage("MnuCTFXGAddDelayLayer"), Shortcut.None, "ICO_DELAY", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGAddRepeatLayer", messages.getMessage("MnuCTFXGAddRepeatLayer"), Shortcut.None, "ICO_REPEAT", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGAddSoundLayer", messages.getMessage("MnuCTFXGAddSoundLayer"), Shortcut.None, "ICO_SOUND", False, False)

        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGRemoveLayer", messages.getMessage("MnuCTFXGRemoveLayer"), Shortcut.None, "ICO_DELETE", True, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGRenameLayer", messages.getMessage("MnuCTFXGRenameLayer"), Shortcut.F2, "ICO_RENUMBERADDRESSES", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLayers", "MnuCTFXGDuplicateLayer", messages.getMessage("MnuCTFXGDuplicateLayer"), Shortcut.None, "ICO_INSERTROWS", False, False)

        ' The library management menu is built the same way. Its entries are split into three
        ' groups by the True isFirstInGroup flags.
        CreateMenu(menu, "MainToolBar", "MnuCTLibrary", "Library Management", "", True)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuCTFXGOpenEffect", messages.getMessage("MnuCTFXGOpenEffect"), Shortcut.None, "ICO_OPEN", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuCTFXGNewEffect", messages.getMessage("MnuCTFXGNewEffect"), Shortcut.CtrlShiftN, "ICO_NEW", True, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuCTFXGNewPattern", messages.getMessage("MnuCTFXGNewPattern"), Shortcut.None, "ICO_NEW", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuCTFXGRemoveEffect", messages.getMessage("MnuCTFXGRemoveEffect"), Shortcut.None, "ICO_DELETE", True, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuCTFXGRenameEffect", messages.getMessage("MnuCTFXGRenameEffect"), Shortcut.None, "ICO_RENUMBERADDRESSES", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuCTFXGDuplicate", messages.getMessage("MnuCTFXGDuplicate"), Shortcut.None, "ICO_INSERTROWS", False, False)

        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuFXGOpenEffectFromFx", messages.getMessage("MnuFXGOpenEffectFromFx"), Shortcut.None, "ICO_OPEN", True, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuFXGExportFx", messages.getMessage("MnuFXGExportFx"), Shortcut.None, "NONE", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuFXGExportAll", messages.getMessage("MnuFXGExportAll"), Shortcut.None, "NONE", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuFXGImportFolder", messages.getMessage("MnuFXGImportFolder"), Shortcut.None, "NONE", False, False)
        CreateButtonTool(menu, "MainToolBar", "MnuCTLibrary", "MnuFXGAdvanceExport", messages.getMessage("MnuFXGAdvanceExport"), Shortcut.None, "NONE", False, False)

    End Sub

    ''' <summary>
    ''' Refreshes the recent-files cascade after mostRecentFiles has changed, using the same key
    ''' scheme as fillMainMenu.
    ''' </summary>
    Public Sub reCreateMRU(ByRef menu As UltraToolbarsManager)

        'Création du menu recentFiles
        For I As Integer = 0 To mostRecentFiles.items.Count - 1
            Try
                CreateButtonTool(menu, "MainToolBar", "MnuFXGMRU", "MnuFXGMRU_" & CStr(I), CStr(mostRecentFiles.items(I)), Shortcut.None, "ICO_OPEN", False, True)
            Catch
                menu.Tools("MnuFXGMRU_" & CStr(I)).SharedProps.Caption = CStr(mostRecentFiles.items(I))
            End Try
        Next
    End Sub

    '******************************
    '* Enabling Fx Generator menu *
    '******************************
    Public Sub ToolState(ByVal key As String, ByVal enabled As Boolean)
        ' This always works on the main form's manager rather than taking one as a parameter. The
        ' key must already have been registered there by one of the builders above. Setting
        ' SharedProps affects every placement of the tool at once.
        globals.frmMain.UltraToolbarsManager1.Tools(key).SharedProps.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Puts a labelled combo on a toolbar, using the same "lbl_" label pairing and order as
    ''' CreateTextBoxtoolonToolbar.
    ''' </summary>
    Public Sub CreateComboOnToolbar(ByVal toolbarManager As UltraToolbarsManager, ByVal desttoolbar As String, ByVal tools As String, ByVal name As String, ByVal Caption As String, ByVal icon As String, ByVal isFirstInGroup As Boolean, ByVal enabled As Boolean, ByVal InitValues As ArrayList)
        Dim myCombo As New ComboBoxTool(name)
        Dim myLabel As New Infragistics.Win.UltraWinToolbars.LabelTool("lbl_" & name)
        myLabel.SharedProps.Caption = Caption

        ' A new ValueList is filled with one item per entry in InitValues, in order. Only
        ' DisplayText is set, from CStr of the entry, so an empty list gives an empty combo.
        Dim myValueList As New ValueList
        For i As Integer = 0 To InitValues.Count - 1
            Dim myValueListItem As New ValueListItem()
            myValueListItem.DisplayText = CStr(InitValues(i))
            myValueList.ValueListItems.Add(myValueListItem)
        Next
        myCombo.ValueList = myValueList

        ' Both tools are registered in the manager before they are placed on the toolbar by key.
        toolbarManager.Tools.Add(myCombo)
        toolbarManager.Tools.Add(myLabel)

        Dim myDestToolBar As UltraToolbar
        myDestToolBar = toolbarManager.Toolbars(desttoolbar)
        myDestToolBar.Tools.AddTool("lbl_" & name)
        myDestToolBar.Tools.AddTool(name)
        myDestToolBar.Tools(name).SharedProps.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Creates the FS toolbar as an ordinary toolbar, not the menu bar, and fills its SortCombo
    ''' with the effect sort names available at that moment. fillSortCombo depends on the
    ''' "SortCombo" key created here, so this must run once before it.
    ''' </summary>
    Public Sub createFSToolbar()
        CreateToolbar(frmMain.UltraToolbarsManager1, "FSToolbar", False)
        Dim sorts As ArrayList
        sorts = SortFile.GetSortsNames(FSManager.FS_TYPES.EFFECTSORT)
        CreateComboOnToolbar(frmMain.UltraToolbarsManager1, "FSToolbar", "FSToolbar", "SortCombo", "Sorts", "NONE", False, True, sorts)
    End Sub

    ''' <summary>
    ''' Lists the sorts of the sort file now open in the FS toolbar made for an earlier one.
    ''' </summary>
    Public Sub fillSortCombo()
        ' The existing combo's ValueList is reused and emptied, then filled again, instead of
        ' calling createFSToolbar a second time. A second call would try to add the toolbar and
        ' its tools again under the same keys.
        Dim myValueList As ValueList = CType(frmMain.UltraToolbarsManager1.Tools("SortCombo"), ComboBoxTool).ValueList
        myValueList.ValueListItems.Clear()
        ' The names are read again from SortFile on each call, in the order GetSortsNames returns
        ' them, with each one converted by CStr for display.
        For Each sortName As Object In SortFile.GetSortsNames(FSManager.FS_TYPES.EFFECTSORT)
            Dim myValueListItem As New ValueListItem()
            myValueListItem.DisplayText = CStr(sortName)
            myValueList.ValueListItems.Add(myValueListItem)
        Next
    End Sub


End Module
