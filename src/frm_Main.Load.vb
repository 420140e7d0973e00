' Builds the main window at startup and writes database identity values back into rows after OleDb
' inserts. The Load handler runs in a fixed order. It sets the message language first, so every
' later getMessage call returns text in that language. It builds the toolbar menu before looking
' up the menu tools, and loads the saved dock layout before setting pane captions. Property grid
' change handlers are attached near the end, and libraryIsModified is cleared last. The particle
' library file feeds particlesArray and behaviorsArray through pm.
#Region "  Imports  "

Imports System.Console
Imports PureComponents.TreeView
Imports System.ComponentModel
Imports System.IO
Imports System.Data.OleDb
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports System.Runtime.Serialization.Formatters.Binary

#End Region

Partial Public Class frm_Main
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
	Friend WithEvents PropertyGrid As VSDComponents.XPGContainer
	Friend WithEvents TestingParameters As VSDComponents.XPGContainer

	Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList

	Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
	Friend WithEvents Components_Tree As PureComponents.TreeView.TreeView
	Friend WithEvents Layers_Tree As PureComponents.TreeView.TreeView
	Friend WithEvents Library_tree As PureComponents.TreeView.TreeView
	Friend WithEvents DistributionViewerControl1 As DistributionViewer.DistributionViewerControl
#End Region

#Region " Row updated handlers"


	''' <summary>
	''' After an insert that succeeded, runs cmdGetIdentity and stores the new key in the row's ID
	''' column, so the in-memory row matches the database. AcceptChanges runs for every status and
	''' statement type, so the row counts as unchanged and a later Update does not send it again.
	''' </summary>
	Private Sub HandleRowUpdated(ByVal sender As Object, ByVal e As OleDbRowUpdatedEventArgs)

		If e.Status = UpdateStatus.Continue And e.StatementType = StatementType.Insert Then
			'Get the Identity column value
			e.Row("ID") = Int32.Parse(cmdGetIdentity.ExecuteScalar().ToString())
		End If

		e.Row.AcceptChanges()
	End Sub

	''' <summary>
	''' Works the same way as HandleRowUpdated, but for sort rows, reading the new key through
	''' cmdSortGetIdentity.
	''' </summary>
	Private Sub HandleSortRowUpdated(ByVal sender As Object, ByVal e As OleDbRowUpdatedEventArgs)

		If e.Status = UpdateStatus.Continue And e.StatementType = StatementType.Insert Then
			'Get the Identity column value
			e.Row("ID") = Int32.Parse(cmdSortGetIdentity.ExecuteScalar().ToString())
		End If

		e.Row.AcceptChanges()
	End Sub
#End Region

#Region "Event Handlers"

	Private Sub frm_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


		'get messages
		'get strings for messages class
		messages.messageFileName = "FXGenMessages"
		' en-US is set as the starting language, then replaced by the language value read from
		' visual.cfg.
		messages.language("en-US")

		Dim visualConfig As New VSDSupport.VisualConfigFile
		visualConfig.Load("visual.cfg")
		messages.language(visualConfig.GetValue("language"))

		LoadIconSet("FxGenGrayscale")
		'RECENT FILES
		'--------------------------------------------------------
		mostRecentFiles.load(Path.AppPath() & "\fxgen_recentfiles.cfg")
		'--------------------------------------------------------
		Dim i As Integer


		Components_Tree.ExpandAll()


		'FLUSHING ANY COMPONENT BEFORE LOADING THE LIBRARY
		'SERIOUS STATE POINT
		Toolbars.fillMainMenu(UltraToolbarsManager1, messages)
		' Fills the library tree from currentLibrary before the particle and behavior lists are
		' built.
		FillLibraryTree(currentLibrary)
		' InitParticles and InitBehaviors each load particlelibrary.lib on their own, so the file
		' is read twice.
		InitParticles()
		InitBehaviors()

		' Hides both context menu tools as toolbar items. SetContextMenuUltra below still attaches
		' them to the trees, and it needs the tools that fillMainMenu created.
		UltraToolbarsManager1.Tools("MnuCTLayers").InstanceProps.Visible = DefaultableBoolean.Default
		UltraToolbarsManager1.Tools("MnuCTLayers").SharedProps.Visible = False

		UltraToolbarsManager1.Tools("MnuCTLibrary").InstanceProps.Visible = DefaultableBoolean.Default
		UltraToolbarsManager1.Tools("MnuCTLibrary").SharedProps.Visible = False

		' An empty path means no library file is open yet.
		currentLibraryPath = ""
		UltraToolbarsManager1.SetContextMenuUltra(Layers_Tree, "MnuCTLayers")
		UltraToolbarsManager1.SetContextMenuUltra(Library_tree, "MnuCTLibrary")

		' Node text comes from messages and follows the language, while the keys are fixed
		' strings. GetNodeByKey lookups therefore work in any language.
		Components_Tree.Nodes.Add(messages.getMessage("FXGCTAvailableComponents"), "Available Components")


		Components_Tree.GetNodeByKey("Available Components").Nodes.Add(messages.getMessage("FXGCTStar"), "STAR")
		Components_Tree.GetNodeByKey("Available Components").Nodes.Add(messages.getMessage("FXGCTShell"), "SHELL")
		Components_Tree.GetNodeByKey("Available Components").Nodes.Add(messages.getMessage("FXGCTPattern"), "PATTERN")
		Components_Tree.GetNodeByKey("Available Components").Nodes.Add(messages.getMessage("FXGCTDelay"), "DELAY")
		Components_Tree.GetNodeByKey("Available Components").Nodes.Add(messages.getMessage("FXGCTRepeat"), "REPEAT")
		Components_Tree.GetNodeByKey("Available Components").Nodes.Add(messages.getMessage("FXGCTBehavior"), "BEHAVIOR")
		Components_Tree.GetNodeByKey("Available Components").Nodes.Add(messages.getMessage("FXGCTSound"), "SOUND")

		Components_Tree.ImageList = ImageList1

		' The bitmaps come from the icon set chosen by LoadIconSet at the start of Load.
		Components_Tree.GetNodeByKey("STAR").Image = Icons.getBitmap("ICO_PARTICLE")
		Components_Tree.GetNodeByKey("SHELL").Image = Icons.getBitmap("ICO_SHELL")
		Components_Tree.GetNodeByKey("PATTERN").Image = Icons.getBitmap("ICO_PATTERN")
		Components_Tree.GetNodeByKey("DELAY").Image = Icons.getBitmap("ICO_DELAY")
		Components_Tree.GetNodeByKey("REPEAT").Image = Icons.getBitmap("ICO_REPEAT")
		Components_Tree.GetNodeByKey("BEHAVIOR").Image = Icons.getBitmap("ICO_BEHAVIOR")
		Components_Tree.GetNodeByKey("SOUND").Image = Icons.getBitmap("ICO_SOUND")

		' Passes False to ToolState for the save, save as, refresh and producer tools at startup.
		Toolbars.ToolState("MnuFXGSaveLibrary", False)
		Toolbars.ToolState("MnuFXGSaveLibraryAs", False)
		Toolbars.ToolState("MnuRefresh", False)
		Toolbars.ToolState("MnuFXGProducer", False)

		TestingParams.initColors()
		TestingParams.List()

		DistributionViewerControl1.InitializeViewer()

		PresetsManagement.InitPresetList()


		' If the saved layout cannot be loaded, the Catch writes the current layout to the same
		' path, so the next start finds a file. AdjustLayoutPanelProperties runs only when the
		' load succeeds.
		Try
			UltraDockManager1.LoadFromBinary(Path.AppPath() & "\resources\fxg layouts\default.fxl")
			AdjustLayoutPanelProperties()
		Catch
			UltraDockManager1.SaveAsBinary(Path.AppPath() & "\resources\fxg layouts\default.fxl")
		End Try


		' Each caption is set inside its own Try. A pane missing from the loaded layout then skips
		' only its own caption, and the other nine are still set.
		For i = 0 To 10 - 1
			Try
				Select Case i
					Case 0 : UltraDockManager1.ControlPanes("PropertyGridPanel").Text = messages.getMessage("FXGCPPropertyGrid")
					Case 1 : UltraDockManager1.ControlPanes("TestingParametersPanel").Text = messages.getMessage("FXGCPTestingParameters")
					Case 2 : UltraDockManager1.ControlPanes("FilterManager").Text = messages.getMessage("FXGCPFilterManager")
					Case 3 : UltraDockManager1.ControlPanes("EffectsSortGrid").Text = messages.getMessage("FXGCPEffectsSortGrid")
					Case 4 : UltraDockManager1.ControlPanes("LibraryTree").Text = messages.getMessage("FXGCPLibraryTree")
					Case 5 : UltraDockManager1.ControlPanes("LayersTree").Text = messages.getMessage("FXGCPLayersTree")
					Case 6 : UltraDockManager1.ControlPanes("ComponentsTree").Text = messages.getMessage("FXGCPComponentsTree")
					Case 7 : UltraDockManager1.ControlPanes("EffectsManager").Text = messages.getMessage("FXGCPEffectsManager")
					Case 8 : UltraDockManager1.ControlPanes("TestViewer").Text = messages.getMessage("FXGCPTestViewer")
					Case 9 : UltraDockManager1.ControlPanes("DistributionViewer").Text = messages.getMessage("FXGCPDistributionViewer")
				End Select
			Catch
			End Try
		Next


		' load the studio color schema
		currentSchema.loadSchema(Path.AppPath() & "\resources\color schemas\studio.csc")
		' Applies the schema loaded from studio.csc just before.
		colorSchemaManager.applyschema(currentSchema)

		Key = New clsKey

		patternEditorIsOpen = False


		' These handlers are attached only after the grids and viewers above have been set up.
		AddHandler PropertyGrid.propertyGrid.ValueChanged, AddressOf Me.PropertyGrid_ValueChanged1
		AddHandler Me.TestingParameters.propertyGrid.ValueChanged, AddressOf Me.TestingParameters_ValueChanged1

		' Cleared at the very end, so starting the program never counts as an unsaved library
		' change.
		libraryIsModified = False

	End Sub

	''' <summary>
	''' Sends each status bar panel key to the matching test viewer command. Keys with no Case are
	''' ignored.
	''' </summary>
	Public Sub TestViewerHandler(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinStatusBar.PanelEventArgs)
		Select Case e.Panel.Key
			Case "stop"
				Me.TestViewerControl1.ExecuteStop()
			Case "play"
				Me.TestViewerControl1.ExecutePlay()
			Case "pause"
				Me.TestViewerControl1.ExecutePause()
			Case "snapshot"
				Me.TestViewerControl1.ExecuteSnapshot()
			Case "resetCamera"
				Me.TestViewerControl1.ExecuteResetCamera()

		End Select
	End Sub


#End Region


	''' <summary>
	''' Only stores the set name. Icons.getBitmap reads from it later, so this must run before any
	''' icons are fetched.
	''' </summary>
	Public Sub LoadIconSet(ByVal collection As String)
		Icons.CurrentIconSet = collection
	End Sub

	''' <summary>
	''' Loads the library, then adds the names at indexes 0 to count minus 1 to particlesArray. A
	''' count of 0 adds nothing. The list is not cleared first, so calling this twice adds the names
	''' twice.
	''' </summary>
	Public Sub InitParticles()
		Dim myParticleCount As Integer
		Dim j As Integer
		pm.Load(Path.AppPath() & "\resources\particles\particlelibrary.lib")
		myParticleCount = pm.GetParticleCount()
		For j = 1 To myParticleCount
			particlesArray.Add(pm.GetParticleName(j - 1))
		Next
	End Sub

	''' <summary>
	''' Reloads the same library file and fills behaviorsArray in the same way as InitParticles.
	''' </summary>
	Public Sub InitBehaviors()
		Dim myBehaviorCount As Integer
		Dim j As Integer
		pm.Load(Path.AppPath() & "\resources\particles\particlelibrary.lib")
		myBehaviorCount = pm.GetBehaviorCount()
		For j = 1 To myBehaviorCount
			behaviorsArray.Add(pm.GetBehaviorName(j - 1))
		Next

	End Sub

#Region "support functions"

	''' <summary>
	''' Clears the distribution viewer and both property grids, then deinitializes the test player.
	''' </summary>
	Private Sub ResetLayoutComponentProperties()
		DistributionViewerControl1.ResetCamera()
		DistributionViewerControl1.ClearDistributions()
		DistributionViewerControl1.Refresh()

		TestingParameters.propertyGrid.Categories.Clear()
		TestingParameters.propertyGrid.Refresh()

		PropertyGrid.propertyGrid.Categories.Clear()
		PropertyGrid.propertyGrid.Refresh()


		TestViewerControl1.DeinitializePlayer()
	End Sub

	''' <summary>
	''' Makes every pane in the loaded layout impossible to close. It must run after LoadFromBinary,
	''' which replaces the panes' settings.
	''' </summary>
	Private Sub AdjustLayoutPanelProperties()
		Dim i As Integer
		For i = 0 To UltraDockManager1.ControlPanes.Count - 1
			UltraDockManager1.ControlPanes(i).Settings.AllowClose = DefaultableBoolean.False
		Next
	End Sub

#End Region

	''' <summary>
	''' Marks unsaved library changes. Load sets it to False as its last step.
	''' </summary>
	Dim libraryIsModified As Boolean
	''' <summary>
	''' Does nothing when EffectManagerfile is Nothing. For SortCombo with text in it, finds the
	''' effect sort with that name and applies it. An empty selection leaves the current sort as it
	''' is.
	''' </summary>
	Private Sub UltraToolbarsManager1_AfterToolCloseup(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolDropdownEventArgs) Handles UltraToolbarsManager1.AfterToolCloseup

		If IsNothing(EffectManagerfile) Then
			Return
		End If

		Select Case e.Tool.Key
			Case "SortCombo"
				If CType(e.Tool, ComboBoxTool).Text <> "" Then

					ApplySort(SortFile.GetSort(CType(e.Tool, ComboBoxTool).Text, FSManager.FS_TYPES.EFFECTSORT))
				End If
		End Select
	End Sub
End Class
