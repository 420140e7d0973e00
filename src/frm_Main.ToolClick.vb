' Routes every menu and toolbar click of the main form through one Select Case on the tool key,
' covering dock layouts, the effects-manager database grid, effect sort files, the effect library
' tree, layer editing, .fx import and export, and help and web links. Most cases follow one
' pattern: show a file or folder dialog, treat an empty FileName as a cancel, call into the
' library, database or layout objects, then refresh the grids, trees and tool states. State such
' as currentLibrary, currentLibraryPath, currentEffect, EffectManagerfile, gridDataTable and
' libraryIsModified is shared across cases and with other handlers, so each case must leave these
' consistent with one another for the next click.
#Region "Imports"

Imports VSDComponents
Imports VSDSupport
Imports PureComponents.TreeView
Imports FXGEN.FSManager
Imports System.Drawing
Imports DistributionViewer
Imports XtremePropertyGrid
Imports System
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.Win32
Imports Infragistics.Win.UltraWinTabbedMdi
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports Infragistics.Win.UltraWinStatusBar
Imports System.Data.OleDb
Imports TestViewer
Imports Producer
Imports FXGEN.Toolbars
Imports FXGEN.EffectsManagement
Imports VSDSupport.EffectDescription
#End Region

Partial Public Class frm_Main
    Inherits System.Windows.Forms.Form

#Region "Handlers"

    ''' <summary>
    ''' A single handler serves every tool, and the clicked tool's Key picks the case. A key with no
    ''' matching case does nothing, and so does the matched MnuFXGStudio case. Several cases leave
    ''' the whole handler early with Exit Sub, which is harmless because nothing follows the Select.
    ''' </summary>
    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Select Case e.Tool.Key
            ' Saves the current arrangement of docked panes to a .fxl file chosen by the user. The
            ' dialog result is not read: an empty FileName is what marks a cancel, here and in
            ' most other dialog cases.
            Case "MnuFXGSaveLayout"
                Dim sw As New SaveFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterLayoutFiles") & " (*.fxl)|*.fxl"
                    .Title = messages.getMessage("TitlesSaveLayout")
                    .OverwritePrompt = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .ShowDialog(Me)
                    If sw.FileName <> "" Then
                        ' SaveAsBinary writes the dock manager's pane layout in the binary form
                        ' that LoadFromBinary reads back in the open and preset cases.
                        UltraDockManager1.SaveAsBinary(sw.FileName)
                    End If
                End With
            ' Loads a layout file chosen by the user. CheckFileExists and CheckPathExists make the
            ' dialog refuse missing files, so only an existing path or an empty one reaches the
            ' load.
            Case "MnuFXGOpenLayout"
                Dim sw As New OpenFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterLayoutFiles") & " (*.fxl)|*.fxl"
                    .Title = messages.getMessage("TitlesOpenLayout")
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .ShowDialog(Me)
                    If sw.FileName <> "" Then
                        UltraDockManager1.LoadFromBinary(sw.FileName)
                        ' Each load, whether from this dialog or from a preset, is followed by
                        ' AdjustLayoutPanelProperties, so any new load path should keep that
                        ' pairing.
                        AdjustLayoutPanelProperties()
                    End If
                End With
            ' The three preset layouts are fixed file names in the resources\fxg layouts subfolder
            ' of the program folder, and each is loaded the same way as a user-chosen layout.
            Case "MnuFXGLayout1"
                UltraDockManager1.LoadFromBinary(Path.AppPath() & "\resources\fxg layouts\designer.fxl")
                AdjustLayoutPanelProperties()
            Case "MnuFXGLayout2"
                UltraDockManager1.LoadFromBinary(Path.AppPath() & "\resources\fxg layouts\EmOriented.fxl")
                AdjustLayoutPanelProperties()
            Case "MnuFXGLayout3"
                UltraDockManager1.LoadFromBinary(Path.AppPath() & "\resources\fxg layouts\ReviewManager.fxl")
                AdjustLayoutPanelProperties()
            ' Overwrites default.fxl in the same folder as the presets, but only after the user
            ' answers Yes to the warning. Any other answer leaves the file as it is.
            Case "MnuFXGSaveLayoutAsDefault"
                If MsgBox(messages.getMessage("FXGMSGOverwriteDefaultLayout"), MsgBoxStyle.Question + MsgBoxStyle.YesNo, messages.getMessage("TitlesWarning")) = MsgBoxResult.Yes Then
                    UltraDockManager1.SaveAsBinary(Path.AppPath & "\resources\fxg layouts\default.fxl")
                End If

            ' Exports the effects-manager grid to a spreadsheet .xls file. A grid with no data
            ' source means neither New nor Open has bound it, so an error box is shown instead of
            ' the dialog.
            Case "MnuFXGEMExportExcel"
                If Not IsNothing(UltraGrid1.DataSource) Then
                    Dim sw As New SaveFileDialog()
                    With sw
                        .Filter = messages.getMessage("FXGMSGFilterExcel") & " (*.xls)|*.xls"
                        .Title = messages.getMessage("TitlesExportEMasExcel")
                        .OverwritePrompt = True
                        .ValidateNames = True
                        .DereferenceLinks = True
                        .ShowDialog(Me)
                        If sw.FileName <> "" Then
                            ' The exporter component is reached through frmMain, but the grid
                            ' passed to it is this form's own UltraGrid1.
                            frmMain.UltraGridExcelExporter1.Export(UltraGrid1, sw.FileName)
                        End If
                    End With
                Else
                    MsgBox("Unable to find a valid Effects Manager to Export", MsgBoxStyle.Critical, "ERROR")
                End If
            ' Opens an effect sort file (.esr), binds its effect sorts to UltraGrid2, captions the
            ' grid with the file name and brings the EffectsSortGrid pane forward.
            Case "MnuFXGEMSortOpen"
                Dim sw As New OpenFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterEffectsSort") & " (*.esr)|*.esr"
                    .Title = messages.getMessage("TitlesOpenEM")
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .ShowDialog(Me)
                    If sw.FileName <> "" Then
                        ' SortFile is replaced with a new object for the chosen path. The grid is
                        ' then bound to the list that GetSorts returns for EFFECTSORT.
                        SortFile = New FSManager.Sorts(sw.FileName, FS_TYPES.SCRIPTSORT, False)
                        UltraGrid2.DataSource = SortFile.GetSorts(FS_TYPES.EFFECTSORT)
                        UltraGrid2.Text = SortFile.filename
                        ' Show makes the pane visible again if it was closed, and Activate then
                        ' gives it focus. The key EffectsSortGrid must match a pane in the dock
                        ' manager, and both sort cases rely on it.
                        UltraDockManager1.ControlPanes.Item("EffectsSortGrid").Show()
                        Me.UltraDockManager1.ControlPanes.Item("EffectsSortGrid").Activate()
                        ' Row selection on click and ellipsis trimming are set each time the grid
                        ' is rebound, the same way the effects-manager cases set up UltraGrid1.
                        UltraGrid2.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect
                        UltraGrid2.DisplayLayout.Override.CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
                        Try
                            ' Looking up a toolbar that does not exist yet throws. The first sort
                            ' file opened therefore creates the FS toolbar, and later ones make it
                            ' visible again and list their own sorts in it.
                            UltraToolbarsManager1.Toolbars.Item("FSToolbar").Visible = True
                            Call fillSortCombo()
                        Catch
                            Call createFSToolbar()
                        End Try
                    End If
                End With
            ' Creates a new sort file by copying the es.dt template from resources\templates to
            ' the chosen path, then opens it the same way the Open case does.
            Case "MnuFXGEMSortNew"
                Dim sw As New SaveFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterEffectsSort") & " (*.esr)|*.esr"
                    .Title = messages.getMessage("TitlesNewSortFile")
                    .OverwritePrompt = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .ShowDialog(Me)
                    If sw.FileName <> "" Then
                        ' An existing file is deleted first because File.Copy without the
                        ' overwrite flag throws when the target exists. The dialog's
                        ' OverwritePrompt has already had the user confirm the replacement.
                        If File.Exists(sw.FileName) Then
                            File.Delete(sw.FileName)
                        End If
                        Try
                            File.Copy(Path.AppPath() & "\resources\templates\es.dt", sw.FileName)
                        Catch
                            ' A failed copy only shows the error text. The steps below still run
                            ' on the chosen path.
                            MsgBox(Err.Description)
                        End Try
                        SortFile = New FSManager.Sorts(sw.FileName, FS_TYPES.SCRIPTSORT, False)
                        UltraGrid2.DataSource = SortFile.GetSorts(FS_TYPES.EFFECTSORT)
                        UltraGrid2.Text = SortFile.filename
                        UltraDockManager1.ControlPanes.Item("EffectsSortGrid").Show()
                        Me.UltraDockManager1.ControlPanes.Item("EffectsSortGrid").Activate()
                        UltraGrid2.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect
                        UltraGrid2.DisplayLayout.Override.CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
                        Try
                            UltraToolbarsManager1.Toolbars.Item("FSToolbar").Visible = True
                            Call fillSortCombo()
                        Catch
                            Call createFSToolbar()
                        End Try
                    End If
                End With
            ' Creates a fresh effects-manager database through DbManagement.newEM and loads its
            ' EFFECTS records into a new DataTable bound to UltraGrid1.
            Case "MnuFXGEMNew"
                Dim NewEMfilename As String = DbManagement.newEM()
                ' The order keeps the shared state matched: filename is set before Init,
                ' GetRecords comes before the adapter fills gridDataTable, and the same adapter
                ' later writes that table back in Save As and Open.
                EffectManagerfile = New DataBasesManagement(DataBasesManagement.SD_DatabaseTypes.EFFECTMANAGER)
                EffectManagerfile.filename = NewEMfilename
                EffectManagerfile.Init()
                EffectManagerfile.GetRecords("EFFECTS")
                ' gridDataTable is replaced rather than cleared, so the grid and the adapter's
                ' later Update calls both work on the table filled from this database.
                gridDataTable = New DataTable
                EffectManagerfile.dataAdapter.Fill(gridDataTable)
                UltraGrid1.DataSource = gridDataTable
                ' The grid caption is left empty for a new database, while Open sets it to the
                ' file path.
                UltraGrid1.Text = ""
                UltraDockManager1.ControlPanes.Item("EffectsManager").Show()
                Me.UltraDockManager1.ControlPanes.Item("EffectsManager").Activate()
                UltraGrid1.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect
                UltraGrid1.DisplayLayout.Override.CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
                ' createIdentityCommand is called with cmdGetIdentity after every New and Open, as
                ' the last step once the grid is bound to the new table.
                DbManagement.createIdentityCommand(cmdGetIdentity)
            Case "MnuFXGEMSaveAs"
                Dim sw As New SaveFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterEMFiles") & " (*.efx)|*.efx"
                    .Title = messages.getMessage("TitlesSaveEM")
                    .OverwritePrompt = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .ShowDialog(Me)
                    If sw.FileName <> "" Then
                        Try
                            ' Edits still pending in the grid are written first, as Open does,
                            ' so the copy holds what the grid shows.
                            UltraGrid1.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode)
                            UltraGrid1.UpdateData()
                            ' Update sends the added, changed and deleted rows of gridDataTable
                            ' through the adapter's commands to the database file before the copy
                            ' is made.
                            EffectManagerfile.dataAdapter.Update(gridDataTable)
                            ' An overwrite the prompt confirmed replaces another file; the open file
                            ' itself is not copied over itself, which would empty it.
                            File.Copy(EffectManagerfile.filename, sw.FileName, sw.FileName <> EffectManagerfile.filename)
                        Catch
                            ' Any failure, including no effects manager being open, ends in this
                            ' message with the error's text. Because the copy is the last step, an
                            ' earlier failure means no file is written.
                            MsgBox(Err.Description)
                        End Try
                    End If
                End With
            ' Exports the open effects manager to a new .efx file in another database layout.
            ' createEffectsDatabase510 builds the target, exportEffectsDataBase is given the
            ' current file and the target, and dbfix.exe from the program folder is then started
            ' with the new file's path as its argument.
            Case "MnuFXGEMExport505"
                Dim sw As New SaveFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterEMFiles") & " (*.efx)|*.efx"
                    .Title = messages.getMessage("TitlesSaveEM")
                    .OverwritePrompt = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .ShowDialog(Me)
                    If sw.FileName <> "" Then
                        Try
                            DbManagement.createEffectsDatabase510(sw.FileName)
                            DbManagement.exportEffectsDataBase(EffectManagerfile.filename, sw.FileName)
                            Dim dbFixProcess As New Process
                            dbFixProcess.StartInfo.FileName = Path.AppPath() & "\dbfix.exe "
                            dbFixProcess.StartInfo.Arguments = sw.FileName
                            Try
                                ' Start does not wait for dbfix.exe to finish, so the handler
                                ' returns while the tool may still be working on the file. A
                                ' failure to start it is reported separately from failures of the
                                ' export steps.
                                dbFixProcess.Start()
                            Catch ex As Exception
                                MsgBox(Err.Description, MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                            End Try
                        Catch
                            MsgBox(Err.Description)
                        End Try
                    End If
                End With
            Case "MnuFXGEMFilldown"
                Call FillDown()
            ' Opens an .efx effects manager. Before anything is replaced, pending grid edits are
            ' written back to the database already open, so switching files keeps them.
            Case "MnuFXGEMOpen"
                Dim sw As New OpenFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterEMFiles") & " (*.efx)|*.efx"
                    .Title = messages.getMessage("TitlesOpenEM")
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .ShowDialog(Me)
                    If sw.FileName <> "" Then
                        If Not IsNothing(EffectManagerfile) Then
                            UltraGrid1.PerformAction(UltraWinGrid.UltraGridAction.ExitEditMode)
                            UltraGrid1.UpdateData()
                            EffectManagerfile.dataAdapter.Update(gridDataTable)
                        End If
                        Dim dbHandler As New MDBDatabase()
                        Dim dbFileName As String
                        ' checkVersion compares the file against currentEMFileVersion. On a
                        ' mismatch the user may convert the file; declining, or an empty name
                        ' returned by convertEM, ends the handler with the old database still
                        ' loaded.
                        If Not dbHandler.checkVersion(sw.FileName, currentEMFileVersion) Then
                            If MsgBox("The Selected Effects Manager is from show Director 5." & vbCr & _
                                      "Do you want to convert it now ?" & vbCr & vbCr & _
                                      "If you choose yes, you will be prompted for a new filename", _
                                      MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Obsolete file warning") <> MsgBoxResult.Yes Then
                                Exit Sub
                            End If
                            ' The converted file, whose path convertEM returns, is what gets
                            ' opened, not the file picked in the dialog.
                            dbFileName = dbHandler.convertEM(sw.FileName)
                            If dbFileName = "" Then
                                Exit Sub
                            End If
                        Else
                            dbFileName = sw.FileName
                        End If
                        ' From here the steps match New, except that the grid caption shows the
                        ' file path and is set before the data source.
                        EffectManagerfile = New DataBasesManagement(DataBasesManagement.SD_DatabaseTypes.EFFECTMANAGER)
                        EffectManagerfile.filename = dbFileName
                        EffectManagerfile.Init()
                        EffectManagerfile.GetRecords("EFFECTS")
                        gridDataTable = New DataTable
                        EffectManagerfile.dataAdapter.Fill(gridDataTable)
                        UltraGrid1.Text = EffectManagerfile.filename
                        UltraGrid1.DataSource = gridDataTable
                        UltraDockManager1.ControlPanes.Item("EffectsManager").Show()
                        Me.UltraDockManager1.ControlPanes.Item("EffectsManager").Activate()
                        UltraGrid1.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect
                        UltraGrid1.DisplayLayout.Override.CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
                        DbManagement.createIdentityCommand(cmdGetIdentity)
                    End If
                End With
            ' Assigns the current pattern or effect to the active row of the effects-manager grid.
            ' Nothing happens without an active row, or when that row is the grid's add-row, which
            ' holds no record yet.
            Case "MnuFXGEMAssign"
                If Not IsNothing(frmMain.UltraGrid1.ActiveRow) Then
                    If Not frmMain.UltraGrid1.ActiveRow.IsAddRow Then
                        ' elementToTest decides what is assigned: the value PATTERN picks
                        ' currentPattern, and anything else picks currentEffect. Copy to clipboard
                        ' makes the same choice.
                        If elementToTest = "PATTERN" Then
                            Call EffectsManagement.AssignVisualReferenceAndData(currentPattern, frmMain.UltraGrid1.ActiveRow)
                        Else
                            Call EffectsManagement.AssignVisualReferenceAndData(currentEffect, frmMain.UltraGrid1.ActiveRow)
                        End If
                    End If
                End If
            Case "MnuFXGEMNewFromLibrary"
                ' With currentLibrary Nothing, a message is shown and the handler ends. Otherwise
                ' frm_EmFromLibrary runs modally, so the click returns only after that form
                ' closes.
                If IsNothing(currentLibrary) Then
                    MsgBox("You need to have an effect library in order to use this command")
                    Exit Sub
                End If
                Dim myForm As New frm_EmFromLibrary()
                myForm.ShowDialog()
            ' Puts the visual reference text of the current pattern or effect on the clipboard. A
            ' Nothing reference leaves the clipboard unchanged.
            Case "MnuFXGEMCopyToClipboard"
                Dim str As String
                If elementToTest = "PATTERN" Then
                    str = EffectsManagement.getVisualReference(currentPattern)
                Else
                    str = EffectsManagement.getVisualReference(currentEffect)
                End If
                If Not IsNothing(str) Then
                    System.Windows.Forms.Clipboard.SetDataObject(str)
                End If
            Case "MnuFXGStudio"

            Case "MnuFXGProducer"
                ' initProducer receives producerFrom and the camera read from TestViewerControl1
                ' at the moment of the click.
                Call initProducer(producerFrom, TestViewerControl1.GetCamera)
            Case "MnuFXGTest"
                Dim tvParams As PlayerParams
                ' Plays the current effect in the test viewer. Parameters are filled for
                ' CURRENTEFFECT, and Timer1 is stopped while the player is initialised and
                ' started, then enabled again.
                tvParams = fillTestViewerParams(TestViewerParams.testing.CURRENTEFFECT)
                Me.Timer1.Enabled = False
                Me.TestViewerControl1.InitializePlayer(tvParams)
                Me.TestViewerControl1.ExecutePlay()
                Me.Timer1.Enabled = True
            Case "MnuFXGExit"
                Me.Close()


                '*********************************************** LIBRARY MANAGEMENT ****************************************************
            Case "MnuFXGNewLibrary"
                ' Starts a new, unnamed library. AskSaveIfNeeded must return Yes for the command
                ' to go on; any other result keeps the current library and its trees as they are.
                If AskSaveIfNeeded(messages.getMessage("FXGMSGDoYouWantToSave")) = MsgBoxResult.Yes Then
                    ' Create a new library
                    currentLibrary = New VSDSupport.EffectLibrary
                    currentLibrary.Name = messages.getMessage("FXGLTUnnamedLibrary")
                    ' An empty currentLibraryPath is what makes the next Save ask for a file name,
                    ' because the save case tests for it.
                    currentLibraryPath = ""
                    ' currentEffect is replaced with an empty Shell, and both trees lose their
                    ' nodes and keys, before FillLibraryTree builds the tree for the new library.
                    currentEffect = New VSDSupport.Shell
                    Layers_Tree.Nodes.Clear()
                    Layers_Tree.ClearNodeKeys()
                    Library_tree.Nodes.Clear()
                    Library_tree.ClearNodeKeys()
                    FillLibraryTree(currentLibrary)
                    ' Update Property grid
                    frmMain.PropertyGrid.propertyGrid.Categories.Clear()
                    Dim dspCtg As PropertyGridItem
                    Dim dspItm As PropertyGridItem
                    dspCtg = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PILibraryInformation"))
                    ' Modify Display 
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryName"), currentLibrary.Name)
                    dspItm.Description = messages.getMessage("PIHLibraryName")
                    ' For a new library Path has not been set here, so this item shows whatever
                    ' the new EffectLibrary holds for it.
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryFileName"), currentLibrary.Path)
                    dspItm.Description = ""
                    dspItm.ReadOnly = True
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryAuthor"), currentLibrary.Author)
                    dspItm.Description = messages.getMessage("PIHLibraryAuthor")
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryDescription"), currentLibrary.Description)
                    dspItm.Description = messages.getMessage("PIHLibraryDescription")
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryPassword"), currentLibrary.Password)
                    dspItm.Description = messages.getMessage("PIHLibraryPassword")
                    dspItm.PasswordMask = True
                    ' Property grid has to be expanded
                    dspCtg.Expanded = True
                    ' Menu file TOOL STATE MANIPULATION
                    frmMain.UltraToolbarsManager1.Tools.Item("MnuFXGSaveLibrary").SharedProps.Enabled = True
                    frmMain.UltraToolbarsManager1.Tools.Item("MnuFXGSaveLibraryAs").SharedProps.Enabled = True
                    'Menu Contextual
                    frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGNewEffect").SharedProps.Enabled = True
                    frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGNewPattern").SharedProps.Enabled = True

                    ToolState("MnuFXGOpenEffectFromFx", True)
                    ToolState("MnuFXGExportFx", True)
                    ToolState("MnuFXGExportAll", True)
                    ToolState("MnuFXGImportFolder", True)
                    ToolState("MnuFXGAdvanceExport", True)
                    ToolState("MnuFXGImportLibrary", True)

                    ' Enable or disable layout components 
                    ResetLayoutComponentProperties()
                    ' Clean LibraryIsModified flag
                    libraryIsModified = False
                End If

            Case "MnuFXGOpenLibrary"
                ' Opens a .lib library after the same AskSaveIfNeeded check. loadLibrary must
                ' return True; on False nothing below runs, so the trees, path, tools and
                ' recent-file list stay as they were.
                If AskSaveIfNeeded(messages.getMessage("FXGMSGDoYouWantToSave")) = MsgBoxResult.Yes Then
                    Dim Openfile As New OpenFileDialog()
                    With Openfile
                        .Filter = messages.getMessage("FXGMSGFilterLibrary") & " (*.lib)|*.lib"
                        .Title = messages.getMessage("TitlesOpenLibrary")
                        .CheckFileExists = True
                        .CheckPathExists = True
                        .ValidateNames = True
                        .DereferenceLinks = True
                        .ShowDialog(Me)
                        If .FileName <> "" Then
                            If loadLibrary(.FileName) = True Then
                                ' The library tree is cleared before ListLibrary fills it, so
                                ' nodes of the previous library do not remain.
                                Library_tree.Nodes.Clear()
                                LibraryManagement.ListLibrary()
                                ' The chosen path is stored both in currentLibraryPath, which the
                                ' save case tests, and on the library object, which the property
                                ' grid and recent-file list read.
                                currentLibraryPath = .FileName
                                currentLibrary.Path = .FileName
                                ' Enable Toolbar Tools
                                Toolbars.ToolState("MnuFXGSaveLibrary", True)
                                Toolbars.ToolState("MnuFXGSaveLibraryAs", True)
                                Toolbars.ToolState("MnuCTFXGRenameEffect", True)
                                Toolbars.ToolState("MnuCTFXGDuplicate", True)
                                Toolbars.ToolState("MnuCTFXGOpenEffect", True)
                                Toolbars.ToolState("MnuCTFXGNewEffect", True)
                                Toolbars.ToolState("MnuCTFXGNewPattern", True)
                                Toolbars.ToolState("MnuCTFXGRemoveEffect", True)
                                Toolbars.ToolState("MnuFXGProducer", True)
                                Toolbars.ToolState("MnuFXGImportLibrary", True)
                                Toolbars.ToolState("MnuRefresh", True)
                                Toolbars.ToolState("MnuFXGOpenEffectFromFx", True)
                                Toolbars.ToolState("MnuFXGExportFx", True)
                                Toolbars.ToolState("MnuFXGExportAll", True)
                                Toolbars.ToolState("MnuFXGImportFolder", True)
                                Toolbars.ToolState("MnuFXGAdvanceExport", True)
                                ' Put new library into MRU
                                mostRecentFiles.addItem(currentLibrary.Path)
                                mostRecentFiles.save(Path.AppPath() & "\fxgen_recentfiles.cfg")
                                Toolbars.reCreateMRU(UltraToolbarsManager1)
                                ' Enable or disable layout components 
                                ResetLayoutComponentProperties()
                                ' Clean LibraryIsModified flag
                                libraryIsModified = False
                            End If
                        End If
                    End With
                End If
            ' Each of the nine recent-file tools carries its library path as its caption, so the
            ' caption is read as the file to load. The steps then match Open Library, except that
            ' the recent-file list is not updated.
            Case "MnuFXGMRU_0", "MnuFXGMRU_1", "MnuFXGMRU_2", "MnuFXGMRU_3", "MnuFXGMRU_4", "MnuFXGMRU_5", "MnuFXGMRU_6", "MnuFXGMRU_7", "MnuFXGMRU_8"
                Dim myFName As String = e.Tool.SharedProps.Caption
                If AskSaveIfNeeded(messages.getMessage("FXGMSGDoYouWantToSave")) = MsgBoxResult.Yes Then
                    If loadLibrary(myFName) = True Then
                        Library_tree.Nodes.Clear()
                        LibraryManagement.ListLibrary()
                        currentLibraryPath = myFName
                        currentLibrary.Path = myFName
                        ' Enable Toolbar Tools
                        Toolbars.ToolState("MnuFXGSaveLibrary", True)
                        Toolbars.ToolState("MnuFXGSaveLibraryAs", True)
                        Toolbars.ToolState("MnuCTFXGRenameEffect", True)
                        Toolbars.ToolState("MnuCTFXGDuplicate", True)
                        Toolbars.ToolState("MnuCTFXGOpenEffect", True)
                        Toolbars.ToolState("MnuCTFXGNewEffect", True)
                        Toolbars.ToolState("MnuCTFXGNewPattern", True)
                        Toolbars.ToolState("MnuCTFXGRemoveEffect", True)
                        Toolbars.ToolState("MnuFXGProducer", True)
                        Toolbars.ToolState("MnuFXGImportLibrary", True)
                        Toolbars.ToolState("MnuRefresh", True)
                        Toolbars.ToolState("MnuFXGOpenEffectFromFx", True)
                        Toolbars.ToolState("MnuFXGExportFx", True)
                        Toolbars.ToolState("MnuFXGExportAll", True)
                        Toolbars.ToolState("MnuFXGImportFolder", True)
                        Toolbars.ToolState("MnuFXGAdvanceExport", True)
                        ' Enable or disable layout components 
                        ResetLayoutComponentProperties()
                        ' Clean LibraryIsModified flag
                        libraryIsModified = False
                    End If
                End If
            ' Save and Save All run the same code. With no current path, the user is first asked
            ' for a file, and the library, property grid and recent-file list are updated for it;
            ' after that the library is saved to currentLibraryPath.
            Case "MnuFXGSaveLibrary", "MnuFXGSaveAll"
                ' Save library
                If currentLibraryPath = "" Then
                    Dim sw As New SaveFileDialog()
                    With sw
                        .Filter = messages.getMessage("FXGMSGFilterLibrary") & " (*.lib)|*.lib"
                        .Title = messages.getMessage("TitlesSaveLibrary")
                        .OverwritePrompt = True
                        .ValidateNames = True
                        .DereferenceLinks = True
                        .ShowDialog(Me)
                        If sw.FileName <> "" Then
                            currentLibrary.Save(sw.FileName)
                            currentLibraryPath = sw.FileName
                            currentLibrary.Path = sw.FileName
                            ' Update Property grid
                            frmMain.PropertyGrid.propertyGrid.Categories.Clear()
                            Dim dspCtg As PropertyGridItem
                            Dim dspItm As PropertyGridItem
                            dspCtg = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PILibraryInformation"))
                            ' Modify Display 
                            dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryName"), currentLibrary.Name)
                            dspItm.Description = messages.getMessage("PIHLibraryName")
                            dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryFileName"), currentLibrary.Path)
                            dspItm.Description = ""
                            dspItm.ReadOnly = True
                            dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryAuthor"), currentLibrary.Author)
                            dspItm.Description = messages.getMessage("PIHLibraryAuthor")
                            dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryDescription"), currentLibrary.Description)
                            dspItm.Description = messages.getMessage("PIHLibraryDescription")
                            dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryPassword"), currentLibrary.Password)
                            dspItm.Description = messages.getMessage("PIHLibraryPassword")
                            dspItm.PasswordMask = True
                            ' Property grid has to be expanded
                            dspCtg.Expanded = True
                            ' Put library in MRU
                            mostRecentFiles.addItem(currentLibrary.Path)
                            mostRecentFiles.save(Path.AppPath() & "\fxgen_recentfiles.cfg")
                            Toolbars.reCreateMRU(UltraToolbarsManager1)
                        End If
                    End With
                End If
                ' Save reports success as a Boolean. False shows the error box and leaves
                ' libraryIsModified set, while True clears it.
                If currentLibrary.Save(currentLibraryPath) = False Then
                    MsgBox(messages.getMessage("FXGUnableToSaveFile"), MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                Else
                    ' Clean LibraryIsModified flag
                    libraryIsModified = False
                End If
            ' Saves the library under a new name chosen by the user, makes that name the current
            ' path, rebuilds the property grid and adds the path to the recent-file list. All of
            ' this runs only when a file name was given.
            Case "MnuFXGSaveLibraryAs"
                Dim sw As New SaveFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterLibrary") & " (*.lib)|*.lib"
                    .Title = messages.getMessage("TitlesSaveLibrary")
                    .OverwritePrompt = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .ShowDialog(Me)
                    If sw.FileName <> "" Then
                        currentLibrary.Save(sw.FileName)
                        currentLibraryPath = sw.FileName
                        currentLibrary.Path = sw.FileName
                        PropertyGrid.Refresh()
                    ' Update Property grid
                    frmMain.PropertyGrid.propertyGrid.Categories.Clear()
                    Dim dspCtg As PropertyGridItem
                    Dim dspItm As PropertyGridItem
                    dspCtg = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PILibraryInformation"))
                    ' Modify Display 
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryName"), currentLibrary.Name)
                    dspItm.Description = messages.getMessage("PIHLibraryName")
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryFileName"), currentLibrary.Path)
                    dspItm.Description = ""
                    dspItm.ReadOnly = True
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryAuthor"), currentLibrary.Author)
                    dspItm.Description = messages.getMessage("PIHLibraryAuthor")
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryDescription"), currentLibrary.Description)
                    dspItm.Description = messages.getMessage("PIHLibraryDescription")
                    dspItm = dspCtg.AddChildItem(PropertyItemType.PropertyItemString, messages.getMessage("PILibraryPassword"), currentLibrary.Password)
                    dspItm.Description = messages.getMessage("PIHLibraryPassword")
                    dspItm.PasswordMask = True
                    ' Property grid has to be expanded
                    dspCtg.Expanded = True
                    ' Put library in MRU
                    mostRecentFiles.addItem(currentLibrary.Path)
                    mostRecentFiles.save(Path.AppPath() & "\fxgen_recentfiles.cfg")
                    Toolbars.reCreateMRU(UltraToolbarsManager1)
                    ' Clean LibraryIsModified flag
                    libraryIsModified = False
                    End If
                End With
            ' Imports another .lib file through import_Library, then lists the library again and
            ' enables the library tools. libraryIsModified is set so the import counts as an
            ' unsaved change.
            Case "MnuFXGImportLibrary"
                Dim sw As New OpenFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterLibrary") & " (*.lib)|*.lib"
                    .Title = messages.getMessage("TitlesOpenLibrary")
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    ' Only one library can be imported per click.
                    .Multiselect = False
                    .ShowDialog(Me)
                    If sw.FileName <> "" Then
                        Library_tree.Nodes.Clear()
                        LibraryManagement.import_Library(sw.FileName)
                        LibraryManagement.ListLibrary()

                        ToolState("MnuFXGSaveLibrary", True)
                        ToolState("MnuFXGSaveLibraryAs", True)
                        ToolState("MnuCTFXGRenameEffect", True)
                        ToolState("MnuCTFXGDuplicate", True)
                        ToolState("MnuCTFXGOpenEffect", True)
                        ToolState("MnuCTFXGNewEffect", True)
                        ToolState("MnuCTFXGNewPattern", True)
                        ToolState("MnuCTFXGRemoveEffect", True)
                        ToolState("MnuFXGProducer", True)
                        ToolState("MnuFXGImportLibrary", True)
                        ToolState("MnuRefresh", True)
                        Toolbars.ToolState("MnuFXGOpenEffectFromFx", True)
                        Toolbars.ToolState("MnuFXGExportFx", True)
                        Toolbars.ToolState("MnuFXGExportAll", True)
                        Toolbars.ToolState("MnuFXGImportFolder", True)
                        Toolbars.ToolState("MnuFXGAdvanceExport", True)

                        libraryIsModified = True
                    End If
                End With
            Case "MnuRefresh"
                ' Rebuilds the library tree from the current library by clearing it and listing it
                ' again.
                Library_tree.Nodes.Clear()
                LibraryManagement.ListLibrary()
            Case "MnuCTFXGRenameEffect"
                ' Starts an in-place rename of the selected library node. The EFFECTS and PATTERNS
                ' group nodes are refused, no selection just beeps, and the text from before the
                ' edit is kept in TempLabel.
                If Library_tree.SelectedNode Is Nothing Then
                    Beep()
                Else
                    If (Not (Library_tree.SelectedNode.Key = "EFFECTS")) And _
                        (Not (Library_tree.SelectedNode.Key = "PATTERNS")) Then
                        TempLabel = Library_tree.SelectedNode.Text
                        Library_tree.SelectedNode.BeginEdit()
                    End If
                End If
            Case "MnuCTFXGRemoveEffect"
                ' Deletes the selected effect or pattern after the user confirms. The ROOT,
                ' EFFECTS and PATTERNS nodes are never deleted, and the node's key is passed as
                ' the name of the item to delete.
                If Library_tree.SelectedNode Is Nothing Then
                    MsgBox(messages.getMessage("FXGNoEffectToDelete"), MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                Else
                    Dim key As String = Library_tree.SelectedNode.Key
                    If (Not (key = "EFFECTS")) And _
                        (Not (key = "PATTERNS")) And (Not (key = "ROOT")) Then
                        If MsgBox(messages.getMessage("FXGMSG_SelectToDelete") & vbCr & key & "?", _
                                MsgBoxStyle.Information + MsgBoxStyle.YesNo, _
                                messages.getMessage("TitlesDeleteEffect")) = MsgBoxResult.Yes Then
                            ' The parent node decides which library holds the item: under EFFECTS
                            ' it is a shell, and under any other parent it is a pattern.
                            If Library_tree.SelectedNode.Parent.Key = "EFFECTS" Then
                                currentLibrary.ShellLibrary.DeleteShell(key)
                            Else
                                currentLibrary.PatternLibrary.DeletePattern(key)
                            End If
                            Library_tree.SelectedNode.Remove()
                            libraryIsModified = True
                        End If
                    End If
                End If
            Case "MnuCTFXGDuplicate"
                Dim key As String
                Dim myNewShell As VSDSupport.Shell
                Dim myNewPattern As Pattern
                ' Copies the selected effect or pattern into the same library through
                ' duplicateEffect or duplicatePattern, then lists the tree again. No selection
                ' beeps and ends the handler, and the group and root nodes are ignored.
                If Library_tree.SelectedNode Is Nothing Then
                    Beep()
                    Exit Sub
                End If
                key = Library_tree.SelectedNode.Key
                If (Not (key = "EFFECTS")) And (Not (key = "PATTERNS")) And (Not (key = "ROOT")) Then
                    ' Any parent other than PATTERNS is treated as the effects branch.
                    If Library_tree.SelectedNode.Parent.Key <> "PATTERNS" Then
                        myNewShell = EffectsManagement.duplicateEffect(currentLibrary.ShellLibrary.GetShell(key))
                        currentLibrary.ShellLibrary.AddShell(myNewShell)
                        ' Update tree view
                        ListLibrary()
                    Else
                        myNewPattern = EffectsManagement.duplicatePattern(currentLibrary.PatternLibrary.GetPattern(key))
                        currentLibrary.PatternLibrary.AddPattern(myNewPattern)
                        ' Update tree view
                        ListLibrary()
                    End If
                    libraryIsModified = True
                End If
            Case "MnuCTFXGOpenEffect", "MnuFXGOpenEffectFromLibrary"
                Call OpenEffectFromLibraryMngmnt()

            Case "MnuCTFXGAddShellLayer"
                ' Each add-layer tool passes its layer kind to addLayer as a fixed word (SHELL,
                ' PATTERN, DELAY, REPEAT, BEHAVIOR, STAR or SOUND) and marks the library as
                ' changed.
                Call addLayer("SHELL")
                libraryIsModified = True
            Case "MnuCTFXGAddPatternLayer"
                Call addLayer("PATTERN")
                libraryIsModified = True
            Case "MnuCTFXGAddDelayLayer"
                Call addLayer("DELAY")
                libraryIsModified = True
            Case "MnuCTFXGAddRepeatLayer"
                Call addLayer("REPEAT")
                libraryIsModified = True
            Case "MnuCTFXGAddBehaviorLayer"
                Call addLayer("BEHAVIOR")
                libraryIsModified = True
            Case "MnuCTFXGAddStarLayer"
                Call addLayer("STAR")
                libraryIsModified = True
            Case "MnuCTFXGAddSoundLayer"
                Call addLayer("SOUND")
                libraryIsModified = True
            Case "MnuCTFXGRenameLayer"
                If Layers_Tree.SelectedNode Is Nothing Then
                    Beep()
                Else
                    ' Renames a layer in place, keeping the old text in TempLabel as the library
                    ' rename does.
                    TempLabel = Layers_Tree.SelectedNode.Text
                    Layers_Tree.SelectedNode.BeginEdit()
                End If
            Case "MnuCTFXGRemoveLayer"
                ' The node key is the layer's id and is converted to a number for DeleteLayer. The
                ' node whose key is 0 cannot be removed, and neither can anything when no node is
                ' selected. OrElse keeps CDbl from running when no node is selected.
                If (Layers_Tree.SelectedNode Is Nothing) OrElse (CDbl(Layers_Tree.SelectedNode.Key) = 0) Then
                    Beep()
                Else
                    currentEffect.DeleteLayer(CInt(Layers_Tree.SelectedNode.Key))
                    Layers_Tree.SelectedNode.Remove()
                    libraryIsModified = True
                End If
            Case "MnuCTFXGDuplicateLayer"
                ' Duplicates the selected layer under the same parent. The guard is the same as
                ' for Remove Layer, and the parent node's key gives the id of the layer that
                ' receives the copy.
                If (Layers_Tree.SelectedNode Is Nothing) OrElse (CDbl(Layers_Tree.SelectedNode.Key) = 0) Then
                    Beep()
                Else
                    Dim parentId As Integer
                    parentId = CInt(Layers_Tree.SelectedNode.Parent.Key)
                    Dim newLayer As Layer
                    ' A new layer of the same class as the source is created, filled by CopyLayer
                    ' and added under the parent. A type outside the seven listed ends the handler
                    ' before anything is added.
                    Select Case currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key)).type
                        Case ShellLayer.LayerType.STAR
                            newLayer = New StarLayer()
                            newLayer.CopyLayer(currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key)))
                            currentEffect.AddLayer(parentId, newLayer)
                        Case ShellLayer.LayerType.SHELL
                            newLayer = New ShellLayer
                            newLayer.CopyLayer(currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key)))
                            currentEffect.AddLayer(parentId, newLayer)
                        Case ShellLayer.LayerType.PATTERN
                            newLayer = New PatternLayer
                            newLayer.CopyLayer(currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key)))
                            currentEffect.AddLayer(parentId, newLayer)
                        Case ShellLayer.LayerType.DELAY
                            newLayer = New DelayLayer
                            newLayer.CopyLayer(currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key)))
                            currentEffect.AddLayer(parentId, newLayer)
                        Case ShellLayer.LayerType.REPEAT
                            newLayer = New RepeatLayer
                            newLayer.CopyLayer(currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key)))
                            currentEffect.AddLayer(parentId, newLayer)
                        Case ShellLayer.LayerType.BEHAVIOR
                            newLayer = New BehaviorLayer
                            newLayer.CopyLayer(currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key)))
                            currentEffect.AddLayer(parentId, newLayer)
                        Case ShellLayer.LayerType.SOUND
                            newLayer = New SoundLayer
                            newLayer.CopyLayer(currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key)))
                            currentEffect.AddLayer(parentId, newLayer)
                        Case Else
                            Exit Sub
                    End Select
                    ' A unique name is found among the parent's children by appending a counter.
                    ' Example: when the copy's name is Star and the parent already holds Star 1,
                    ' the code tries Star 1 (taken, so i becomes 2) and then Star 2, which is free
                    ' and is used. The counter starts again at 1 for each duplicate.
                    Dim parentLayer As Layer = currentEffect.GetLayer(parentId)
                    Dim i As Integer = 1
                    Dim newName As String = ""
                    Dim Found As Boolean = True
                    Dim iterator As Integer
                    Dim tempLayer As Layer
                    ' The loop repeats until a full pass over the children finds no match. Each
                    ' match raises i and restarts the scan from the first child.
                    While Found
                        Found = False
                        newName = newLayer.name + " " + i.ToString
                        For iterator = 0 To parentLayer.childrenList.Count - 1
                            tempLayer = parentLayer.childrenList.Item(iterator)
                            If newName.Equals(tempLayer.name) Then
                                i = i + 1
                                Found = True
                                Exit For
                            End If
                        Next
                    End While

                    newLayer.name = newName
                    ' The layers tree is cleared and rebuilt from currentEffect, so the new node
                    ' appears under its parent with its own key.
                    Layers_Tree.ClearNodeKeys()
                    Layers_Tree.Nodes.Clear()
                    FillLayersTree()
                    libraryIsModified = True
                End If

            Case "MnuFXGOpenEffectFromFx"
                ' Imports one or more .fx files. One fxFile object is reused: its filename is set
                ' and load is called for each selected file in turn, and the library tree is
                ' listed again afterwards.
                Dim fx As New fxFile
                Dim sw As New OpenFileDialog()
                With sw
                    .Filter = messages.getMessage("FXGMSGFilterFXFiles") & " (*.fx)|*.fx"
                    .Title = messages.getMessage("TitlesImportFX")
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .Multiselect = True

                    .ShowDialog(Me)

                    ' With Multiselect on, FileName holds the first selected file and FileNames
                    ' holds all of them. An empty FileName still means the dialog was cancelled.
                    If sw.FileName <> "" Then
                        Dim myFile As String
                        For Each myFile In .FileNames
                            fx.filename = myFile
                            fx.load()
                        Next
                        LibraryManagement.ListLibrary()
                        libraryIsModified = True
                    End If
                End With
            Case "MnuFXGExportFx"
                ' Exports the selected effect or pattern to a single .fx file. The suggested file
                ' name is the node text passed through cleanName.
                Dim fx As New fxFile
                Dim sw As New SaveFileDialog()
                Dim ed As New EffectDescription
                ' Only an effect or a pattern is exported; the root and group nodes hold none.
                If Library_tree.SelectedNode Is Nothing OrElse Library_tree.SelectedNode.Parent Is Nothing OrElse Library_tree.SelectedNode.Parent.Key = "ROOT" Then
                    Beep()
                    Exit Sub
                End If
                With sw
                    If Library_tree.SelectedNode.Parent.Text = "EFFECTS" Then
                        .FileName = cleanName(Library_tree.SelectedNode.Text)
                    Else
                        .FileName = cleanName(Library_tree.SelectedNode.Text)
                    End If

                    .Filter = messages.getMessage("FXGMSGFilterFXFiles") & " (*.fx)|*.fx"
                    .Title = messages.getMessage("TitlesExportFX")
                    .OverwritePrompt = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    ' Unlike most dialogs here, the result is checked for OK, so cancelling writes
                    ' nothing.
                    If .ShowDialog(Me) = DialogResult.OK Then
                        fx.filename = sw.FileName
                        ' The parent key, compared in upper case, chooses the description type.
                        ' Only the name and type are filled in before fx.save.
                        If UCase(Library_tree.SelectedNode.Parent.Key) = "EFFECTS" Then
                            ed.type = EFFECT_TYPE.EFFECTTYPE_EFFECT
                            ed.name = Library_tree.SelectedNode.Text
                        Else
                            ed.type = EFFECT_TYPE.EFFECTTYPE_PATTERN
                            ed.name = Library_tree.SelectedNode.Text
                        End If
                        fx.save(ed)
                        ed = Nothing

                    End If

                End With
            Case "MnuFXGExportAll"
                ' Exports every effect and then every pattern of the current library as separate
                ' .fx files in a chosen folder, each named from its item name through cleanName.
                ' Two items whose cleaned names match produce the same path.
                Dim fx As New fxFile
                Dim fld As New FolderBrowserDialog
                Dim folder As String
                Dim ed As EffectDescription

                Dim itemIndex As Integer
                Dim filename As String

                fld.ShowNewFolderButton = True
                If fld.ShowDialog() = DialogResult.OK Then
                    folder = fld.SelectedPath
                    ' We export both effects and patterns
                    ' Start with effects, then patterns
                    For itemIndex = 0 To currentLibrary.ShellLibrary.GetShellCount - 1
                        ' Items are read by index from 0 to count minus 1, so an empty library
                        ' writes no files.
                        filename = currentLibrary.ShellLibrary.GetShell(itemIndex).Name
                        fx.filename = folder & "\" & cleanName(filename) & ".fx"
                        ed = New EffectDescription
                        ed.name = filename
                        ed.type = EFFECT_TYPE.EFFECTTYPE_EFFECT
                        fx.save(ed)
                    Next
                    For itemIndex = 0 To currentLibrary.PatternLibrary.GetPatternCount - 1
                        filename = currentLibrary.PatternLibrary.GetPattern(itemIndex).Name
                        fx.filename = folder & "\" & cleanName(filename) & ".fx"
                        ed = New EffectDescription
                        ed.name = filename
                        ed.type = EFFECT_TYPE.EFFECTTYPE_PATTERN
                        fx.save(ed)
                    Next
                End If
            Case "MnuFXGImportFolder"
                ' Loads every .fx file in the chosen folder, then rebuilds the library tree here
                ' instead of calling ListLibrary. GetFiles with a pattern searches only that
                ' folder, not its subfolders.
                Dim fx As New fxFile
                Dim fld As New FolderBrowserDialog
                Dim folder As String

                Dim itemIndex As Integer
                Dim filename As String
                Dim files() As String

                fld.ShowNewFolderButton = True
                If fld.ShowDialog() = DialogResult.OK Then
                    folder = fld.SelectedPath
                    files = Directory.GetFiles(folder, "*.fx")
                    For Each filename In files
                        fx.filename = filename
                        fx.load()
                    Next

                    ' Update treeview

                    globals.frmMain.Library_tree.ClearNodeKeys()
                    globals.frmMain.Library_tree.Nodes.Clear()

                    ' Nodes.Add takes the text first and the key second. The root shows the
                    ' library name under the key ROOT, and the two group nodes use EFFECTS and
                    ' PATTERNS as both text and key.
                    Call globals.frmMain.Library_tree.Nodes.Add(globals.currentLibrary.Name, "ROOT")
                    Call globals.frmMain.Library_tree.GetNodeByKey("ROOT").Nodes.Add("EFFECTS", "EFFECTS")
                    Call globals.frmMain.Library_tree.GetNodeByKey("ROOT").Nodes.Add("PATTERNS", "PATTERNS")

                    For itemIndex = 0 To globals.currentLibrary.ShellLibrary.GetShellCount - 1
                        ' Each effect node uses its name as both text and key, which is why
                        ' GetNodeByKey with that name finds the node to set its icon. It is also
                        ' why the remove and duplicate cases can pass a node's key as an item
                        ' name.
                        Call globals.frmMain.Library_tree.GetNodeByKey("EFFECTS").Nodes.Add(globals.currentLibrary.ShellLibrary.GetShell(itemIndex).Name, globals.currentLibrary.ShellLibrary.GetShell(itemIndex).Name)
                        globals.frmMain.Library_tree.GetNodeByKey(globals.currentLibrary.ShellLibrary.GetShell(itemIndex).Name).Image = globals.Icons.getBitmap("ICO_SHELL")

                    Next
                    For itemIndex = 0 To globals.currentLibrary.PatternLibrary.GetPatternCount - 1
                        Call globals.frmMain.Library_tree.GetNodeByKey("PATTERNS").Nodes.Add(globals.currentLibrary.PatternLibrary.GetPattern(itemIndex).Name, globals.currentLibrary.PatternLibrary.GetPattern(itemIndex).Name)
                        globals.frmMain.Library_tree.GetNodeByKey(globals.currentLibrary.PatternLibrary.GetPattern(itemIndex).Name).Image = globals.Icons.getBitmap("ICO_PATTERN")
                    Next
                    ' The whole tree is expanded and the library is marked changed, because the
                    ' loaded items are not yet saved to the library file.
                    globals.frmMain.Library_tree.ExpandAll()
                    libraryIsModified = True

                End If

            Case "MnuFXGAdvanceExport"

                ' The export selection form is shown modelessly, so the handler returns at once
                ' while the form stays open.
                Dim afrm As New frmExportSelection
                afrm.Show()


            Case "MnuCTFXGNewEffect"
                ' Creates a new effect through newEffect, then enables the layer tools and the
                ' effect context tools.
                Call newEffect()
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGAddStarLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGAddShellLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGAddPatternLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGAddBehaviorLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGAddSoundLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGAddDelayLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGAddRepeatLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGRenameLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGRemoveLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGDuplicateLayer").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGRenameEffect").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGRemoveEffect").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGDuplicate").SharedProps.Enabled = True
                frmMain.UltraToolbarsManager1.Tools.Item("MnuCTFXGOpenEffect").SharedProps.Enabled = True

                libraryIsModified = True
            Case "MnuCTFXGNewPattern"
                ' A new pattern only marks the library as changed; no tools are enabled here.
                Call newPattern()
                libraryIsModified = True

            Case "MnuFXGDormeZaWebSite"
                ' Opens a web page by starting a process with an address as its file name, which
                ' hands it to the system's default handler. A failure shows the error text.
                Dim IVInternetSite As New Process
                IVInternetSite.StartInfo.FileName = "http://www.vendor.example"
                Try
                    IVInternetSite.Start()
                Catch ex As Exception
                    MsgBox(Err.Description, MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                End Try
            Case "MnuFXGShowDirectorWebSite"
                ' Same steps as the previous case, for another page.
                Dim SDInternetSite As New Process
                SDInternetSite.StartInfo.FileName = "http://www.vendor.example/showdirector"
                Try
                    SDInternetSite.Start()
                Catch ex As Exception
                    MsgBox(Err.Description, MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                End Try
            Case "MnuFXGAbout"
                ' The about box runs modally, so the click returns only after it closes.
                Dim AboutInfo As New frm_about()
                AboutInfo.ShowDialog()
            Case "MnuFXGUserGuide"
                ' Set up the process I want to activate
                Dim helpProcess As New Process
                ' The help file is looked for in the program's folder. Failure to open it shows the
                ' error.
                helpProcess.StartInfo.FileName = Path.AppPath() & "\fxgen.chm"
                Try
                    helpProcess.Start()
                Catch ex As Exception
                    MsgBox(Err.Description, MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                End Try
        End Select
    End Sub

#End Region

End Class
