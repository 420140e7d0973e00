' Drives the main form's trees and grids: the library tree listing the current library's effects
' and patterns, the layers tree of the open effect, the read-only components tree and three data
' grids. Label edits in both editable trees save the old text in TempLabel before the edit, and
' the after-edit handlers restore it when a rename is refused or throws. Clicking a library node
' fills the property grid and starts the test viewer, with Timer1 switched off while the player is
' started. Dropping a layer node rebuilds the shell's layer hierarchy to match the tree. The grid
' key handlers share one navigation routine, and activating a row of UltraGrid2 reorders its
' columns to preview that row's sort settings.
Imports Producer
Imports TestViewer
Imports VSDSupport
Imports DistributionViewer
Imports Infragistics.Win.UltraWinGrid
Imports PureComponents.TreeView
Imports VSDComponents
Imports Localization
Imports System.io
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win

Partial Public Class frm_Main
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Friend WithEvents UltraGrid1 As Infragistics.Win.UltraWinGrid.UltraGrid
#End Region

    ''' <summary>
    ''' Holds the label text taken at the start of an edit in either tree. It is shared by both
    ''' trees, so it holds whichever edit began last, and the after-edit handlers compare against it
    ''' and write it back.
    ''' </summary>
    Private TempLabel As String

    ''' <summary>
    ''' Builds only an empty skeleton: a ROOT node with EFFECTS and PATTERNS children, using those
    ''' keys and localized labels. It does this when the library is Nothing or has zero shells. Only
    ''' shells are counted, so a library with patterns but no effects still gets the skeleton, and a
    ''' library with effects adds nothing here.
    ''' </summary>
    Private Sub FillLibraryTree(ByVal library As EffectLibrary)
        If IsNothing(library) OrElse library.ShellLibrary.GetShellCount = 0 Then
            Library_tree.Nodes.Add(messages.getMessage("FXGLTUnnamedLibrary"), "ROOT")
            Library_tree.Nodes(0).Nodes.Add(messages.getMessage("FXGLTEffects"), "EFFECTS")
            Library_tree.Nodes(0).Nodes.Add(messages.getMessage("FXGLTPatterns"), "PATTERNS")
            Library_tree.ExpandAll()

        End If


    End Sub
#Region "Tree label edit functions"

    ''' <summary>
    ''' Category nodes are refused by key. Any exception, such as there being no selected node, also
    ''' cancels the edit with a beep. TempLabel is read from SelectedNode, not from oNode.
    ''' </summary>
    Private Sub Library_tree_BeforeLabelEdit(ByVal oNode As PureComponents.TreeView.Node, ByVal e As System.ComponentModel.CancelEventArgs) Handles Library_tree.BeforeLabelEdit
        'Before editing a tree label, we save text of the selected node
        Try
            TempLabel = Library_tree.SelectedNode.Text
            ' Or evaluates both comparisons; this has no effect here because both operands are
            ' plain string tests.
            If oNode.Key = "EFFECTS" Or oNode.Key = "PATTERNS" Then
                MsgBox(messages.getMessage("FXGMSG_CannotEditNode"), MsgBoxStyle.Information, messages.getMessage("TitlesError"))
                e.Cancel = True
            End If
        Catch
            Beep()
            e.Cancel = True
        End Try


    End Sub

    ''' <summary>
    ''' Checks the new text of the selected node against existing names. On success it updates the
    ''' node key and the model object, then relists the library. A refused name is written back from
    ''' TempLabel.
    ''' </summary>
    Private Sub Library_tree_AfterLabelEdit(ByVal oNode As PureComponents.TreeView.Node) Handles Library_tree.AfterLabelEdit
        Dim shell As Shell
        Dim pattern As Pattern
        Try

            ' This branch is taken when the new text is one of the literal key words or equals the
            ' root's current text. Renaming the root itself always lands here, because its Text
            ' already holds the new label.
            If Library_tree.SelectedNode.Text = "EFFECTS" Or Library_tree.SelectedNode.Text = "PATTERNS" Or Library_tree.SelectedNode.Text = Library_tree.GetNodeByKey("ROOT").Text Then

                If Library_tree.SelectedNode.Text = Library_tree.GetNodeByKey("ROOT").Text Then

                    shell = currentLibrary.ShellLibrary.GetShell(Library_tree.SelectedNode.Text)
                    pattern = currentLibrary.PatternLibrary.GetPattern(Library_tree.SelectedNode.Text)


                    ' The library name is accepted only if no shell or pattern already uses it and
                    ' it is neither reserved word. If any of these checks fails, nothing is
                    ' reverted in this branch.
                    If IsNothing(shell) And IsNothing(pattern) And Not Library_tree.SelectedNode.Text = "EFFECTS" And Not Library_tree.SelectedNode.Text = "PATTERNS" Then
                        currentLibrary.Name = Library_tree.SelectedNode.Text
                        Library_tree.SelectedNode.Key = Library_tree.SelectedNode.Text
                        ListLibrary()
                        libraryIsModified = True
                    End If
                Else
                    ' New text equal to a literal reserved word is rolled back to the saved label.
                    Library_tree.SelectedNode.Text = TempLabel
                    Beep()
                End If


            Else

                ' If the text did not change, nothing happens, so no lookups or relisting take
                ' place.
                If Library_tree.SelectedNode.Text <> TempLabel Then

                    shell = currentLibrary.ShellLibrary.GetShell(Library_tree.SelectedNode.Text)
                    pattern = currentLibrary.PatternLibrary.GetPattern(Library_tree.SelectedNode.Text)


                    ' Names must be unique across shells and patterns together, so an effect
                    ' cannot take a pattern's name. The same holds the other way round.
                    If IsNothing(shell) And IsNothing(pattern) Then
                        ' The node key is set to the new name. This keeps node keys equal to
                        ' object names, which the click handler relies on when it calls
                        ' GetShell(oNode.Key).
                        Library_tree.SelectedNode.Key = Library_tree.SelectedNode.Text
                        If Library_tree.SelectedNode.Parent.Key = "EFFECTS" Then
                            ' The object being renamed is found by its old name in TempLabel.
                            ' Example: renaming "Blast" to "Burst" under EFFECTS:
                            ' GetShell("Burst") and GetPattern("Burst") both return Nothing, the
                            ' key becomes "Burst", and GetShell("Blast").Name is set to "Burst".
                            currentLibrary.ShellLibrary.GetShell(TempLabel).Name = Library_tree.SelectedNode.Key
                        Else
                            currentLibrary.PatternLibrary.GetPattern(TempLabel).Name = Library_tree.SelectedNode.Key
                        End If
                        ListLibrary()
                        libraryIsModified = True
                    Else
                        Library_tree.SelectedNode.Text = TempLabel
                        MsgBox(messages.getMessage("FXGMSG_NameInUse"), MsgBoxStyle.Exclamation, messages.getMessage("TitlesError"))
                    End If


                End If
            End If


        Catch
            ' Any exception, for example the selection changing mid-edit so that SelectedNode or
            ' its Parent is Nothing, shows a message and puts TempLabel back on the edited node.
            MsgBox("Rename Operation Failed" & Chr(13) & "Please do not change node while renaming.")
            oNode.Text = TempLabel
        End Try


    End Sub

    ''' <summary>
    ''' Component labels are never editable; every edit attempt is cancelled.
    ''' </summary>
    Private Sub Components_Tree_BeforeLabelEdit(ByVal oNode As PureComponents.TreeView.Node, ByVal e As System.ComponentModel.CancelEventArgs) Handles Components_Tree.BeforeLabelEdit

        Beep()
        e.Cancel = True
    End Sub
#End Region

    '-------------------------------------------------------------------------------------  EFFECTSMANAGEMENT FUNCTIONS ---------------------------------------------

#Region "Effects functions"
  
    ''' <summary>
    ''' Runs after a layer node is dropped. A node with no parent was dropped at top level. That
    ''' move is not accepted: the effect is reopened from the library, which rebuilds the tree from
    ''' the model.
    ''' </summary>
    Private Sub Layers_Tree_AfterNodePositionChange(ByVal oNode As PureComponents.TreeView.Node) Handles Layers_Tree.AfterNodePositionChange
        If IsNothing(oNode.Parent) Then
            Beep()
            OpenEffectFromLibrary(currentEffect.Name)
        Else
            ' RestoreNodesKeys runs before the keys are read as layer IDs below.
            RestoreNodesKeys(frmMain.Layers_Tree.Nodes(0))
            ' The father is looked up in the shell model, which still holds the structure from
            ' before the drag. Comparing it with the node's new parent tells a reorder among
            ' siblings apart from a move to another parent.
            Dim fatherLayer As Layer = currentLibrary.ShellLibrary.GetShell(currentEffect.Name).GetFatherLayer(CInt(oNode.Key))
            If fatherLayer.ID = oNode.Parent.Key Then
                Dim i As Integer
                Dim tempNode As PureComponents.TreeView.Node = oNode.Parent
                ' The array's upper bound is Count, so it has Count+1 slots and the last one stays
                ' empty. The inner loop at Length-2 stops at Count-1 for that reason.
                Dim oldChildren(fatherLayer.childrenList.Count) As Layer
                For i = 0 To fatherLayer.childrenList.Count - 1
                    oldChildren(i) = fatherLayer.childrenList.Item(i)
                Next

                ' The children list is rebuilt in the tree's new order by matching each child
                ' node's key to an old layer ID. Example: old children 3,5,7 shown as 5,3,7 give
                ' the list 5,3,7. A tree child with no matching old layer is left out.
                fatherLayer.childrenList.Clear()
                Dim j As Integer
                For i = 0 To tempNode.Nodes.Count - 1
                    For j = 0 To oldChildren.Length - 2
                        If tempNode.Nodes.Item(i).Key = oldChildren(j).ID Then
                            fatherLayer.childrenList.Add(oldChildren(j))
                            Exit For
                        End If
                    Next j
                Next i
            Else
                ' A drop under a different parent becomes a MoveLayer call from the layer's ID to
                ' the new parent's ID.
                currentLibrary.ShellLibrary.GetShell(currentEffect.Name).MoveLayer(CInt(oNode.Key), CInt(oNode.Parent.Key))
            End If

            PrintTree(Layers_Tree.Nodes(0), 0)
            libraryIsModified = True
        End If

    End Sub


    ''' <summary>
    ''' Set before a drag starts: the dragged node's parent key as an integer, and the selected
    ''' layer. Layer node keys are therefore numeric layer IDs.
    ''' </summary>
    Private DragFatherId As Integer
    Private tempLayer As Layer
    Private Sub Layers_Tree_BeforeNodePositionChange(ByVal oNode As PureComponents.TreeView.Node) Handles Layers_Tree.BeforeNodePositionChange
        DragFatherId = CInt(oNode.Parent.Key)
        tempLayer = currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key))


    End Sub


    ''' <summary>
    ''' Each known component key adds a layer of that type and marks the library modified. Any other
    ''' key, such as a grouping node, only beeps.
    ''' </summary>
    Private Sub Components_Tree_NodeMouseDblClick(ByVal e As EventArgs, ByVal oNode As PureComponents.TreeView.Node) Handles Components_Tree.NodeMouseDblClick

        Select Case oNode.Key
            Case "STAR"
                addLayer("STAR")
                libraryIsModified = True
            Case "BEHAVIOR"
                addLayer("BEHAVIOR")
                libraryIsModified = True
            Case "SOUND"
                addLayer("SOUND")
                libraryIsModified = True
            Case "DELAY"
                addLayer("DELAY")
                libraryIsModified = True
            Case "REPEAT"
                addLayer("REPEAT")
                libraryIsModified = True
            Case "SHELL"
                addLayer("SHELL")
                libraryIsModified = True
            Case "PATTERN"
                addLayer("PATTERN")
                libraryIsModified = True
            Case Else
                Beep()
        End Select


    End Sub
    ''' <summary>
    ''' Key 0 is the root layer. It is renamed through the property inspector, not here, so the old
    ''' label is restored.
    ''' </summary>
    Private Sub Layers_Tree_AfterLabelEdit(ByVal oNode As PureComponents.TreeView.Node) Handles Layers_Tree.AfterLabelEdit

        Try
            If CDbl(Layers_Tree.SelectedNode.Key) = 0 Then
                MsgBox("Please use the property inspector to change this value")
                Layers_Tree.SelectedNode.Text = TempLabel
                Exit Sub
            End If
            ' The model is updated first. The new name is then copied into the property grid's
            ' layer-name item so both stay in step. If that item is missing, an error message is
            ' shown, but the rename still stands.
            currentEffect.GetLayer(CInt(Layers_Tree.SelectedNode.Key)).name = Layers_Tree.SelectedNode.Text
            libraryIsModified = True
            If PropertyGrid.propertyGrid.FindItem(messages.getMessage("PILayerName")) Is Nothing Then
                MsgBox(messages.getMessage("FXGMSGInvalidProperty"), CType(MsgBoxStyle.CRITICAL + MsgBoxStyle.OKOnly, MsgBoxStyle), messages.getMessage("TitlesError"))
            Else
                PropertyGrid.propertyGrid.FindItem(messages.getMessage("PILayerName")).value = Layers_Tree.SelectedNode.Text
            End If

        Catch
            MsgBox("Rename Operation Failed" & Chr(13) & "Please do not change node while renaming")
            Layers_Tree.SelectedNode.Text = TempLabel
        End Try

    End Sub

       Private Sub Layers_Tree_BeforeLabelEdit(ByVal oNode As PureComponents.TreeView.Node, ByVal e As System.ComponentModel.CancelEventArgs) Handles Layers_Tree.BeforeLabelEdit
        'Before editing a tree label, we save text of the selected node
        Try

            ' TempLabel keeps the label from before the edit, which AfterLabelEdit puts back when
            ' the rename is refused or fails.
            TempLabel = Layers_Tree.SelectedNode.Text
            ' Key 0 only beeps here and the edit is not cancelled. The refusal happens in
            ' AfterLabelEdit.
            If CDbl(Layers_Tree.SelectedNode.Key) = 0 Then
                Beep()
            End If
        Catch
            MsgBox("Rename Operation Failed" & Chr(13) & "Please do not change node while renaming.")
            Layers_Tree.SelectedNode.Text = TempLabel
        End Try

    End Sub

    ''' <summary>
    ''' Layers with a type above 0 get properties by type. Otherwise the grid is cleared and filled
    ''' by scanning from layer 0.
    ''' </summary>
    Private Sub Layers_Tree_AfterNodeSelect(ByVal oNode As PureComponents.TreeView.Node) Handles Layers_Tree.AfterNodeSelect

        If currentEffect.GetLayer(CInt(oNode.Key)).type > 0 Then

            FillProperties(currentEffect.GetLayer(CInt(oNode.Key)).type, True)

        Else
            PropertyGrid.propertyGrid.Categories.Clear()
            scanLayerForProperties(currentEffect.GetLayer(0))
        End If

        ' The distribution viewer is always rebuilt from layer 0, whichever layer is selected.
        frmMain.DistributionViewerControl1.ClearDistributions()
        scanLayerForDistributionData(currentEffect.GetLayer(0))
        DistributionViewerControl1.Refresh()
    End Sub
#End Region

    '-------------------------------------------------------------------------------------  EFFECT PREVIEW FUNCTIONS ---------------------------------------------

#Region "Effect preview functions"
   
    ''' <summary>
    ''' Category nodes are ignored. ROOT shows the library's information, where the file name is
    ''' read-only and the password is masked. Other nodes are effects or patterns, told apart by
    ''' their parent's key.
    ''' </summary>
    Private Sub Library_tree_NodeMouseClick(ByVal e As System.EventArgs, ByVal oNode As PureComponents.TreeView.Node) Handles Library_tree.NodeMouseClick


        If oNode.Key = "EFFECTS" Or oNode.Key = "PATTERNS" Then
            Exit Sub
        End If

        If oNode.Key = "ROOT" Then
            frmMain.PropertyGrid.propertyGrid.Categories.Clear()
            Dim info As XtremePropertyGrid.PropertyGridItem = frmMain.PropertyGrid.propertyGrid.AddCategory(messages.getMessage("PILibraryInformation"))
            Dim subcategory As XtremePropertyGrid.PropertyGridItem

            subcategory = info.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryName"), currentLibrary.Name)
            subcategory.Description = messages.getMessage("PIHLibraryName")

            subcategory = info.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryFileName"), currentLibrary.Path)
            subcategory.Description = ""
            subcategory.ReadOnly = True

            subcategory = info.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryAuthor"), currentLibrary.Author)
            subcategory.Description = messages.getMessage("PIHLibraryAuthor")

            subcategory = info.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryDescription"), currentLibrary.Description)
            subcategory.Description = messages.getMessage("PIHLibraryDescription")

            subcategory = info.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PILibraryPassword"), currentLibrary.Password)
            subcategory.Description = messages.getMessage("PIHLibraryPassword")
            subcategory.PasswordMask = True

            ' The category is expanded so all library fields are visible at once.
            info.Expanded = True
            Exit Sub
        End If

        Try

            ' An effect plays only when EffectCanPlay allows it. Its distributions are then
            ' refreshed from its layer 0.
            If oNode.Parent.Key = "EFFECTS" Then
                fillPropertyGridWithEffectData(currentLibrary.ShellLibrary.GetShell(oNode.Key))
                If CBool(EffectCanPlay(currentLibrary.ShellLibrary.GetShell(oNode.Key))) Then
                    ' Timer1 is off while the player is initialized and started, and is turned
                    ' back on afterwards.
                    Timer1.Enabled = False
                    TestViewerControl1.InitializePlayer(fillTestViewerParams(TestViewerParams.testing.EFFECTLIBRARY))
                    producerFrom = TestViewerParams.testing.EFFECTLIBRARY
                    TestViewerControl1.ExecutePlay()
                    Timer1.Enabled = True
                End If

                frmMain.DistributionViewerControl1.ClearDistributions()
                scanLayerForDistributionData(currentLibrary.ShellLibrary.GetShell(oNode.Key).GetLayer(0))
                DistributionViewerControl1.Refresh()

            Else
                ' The pattern branch reads the key from SelectedNode rather than oNode. It always
                ' plays, and currentPattern is set before the player is initialized.
                fillPropertyGridWithPatternData(currentLibrary.PatternLibrary.GetPattern(frmMain.Library_tree.SelectedNode.Key))
                Timer1.Enabled = False
                currentPattern = currentLibrary.PatternLibrary.GetPattern(frmMain.Library_tree.SelectedNode.Key)
                producerFrom = TestViewerParams.testing.PATTERNLIBRARY
                TestViewerControl1.InitializePlayer(fillTestViewerParams(TestViewerParams.testing.PATTERNLIBRARY))
                TestViewerControl1.ExecutePlay()
                Timer1.Enabled = True

            End If


        Catch
        End Try
    End Sub


#End Region
    '-------------------------------------------------------------------------------------  LAYERPROPERTIES FUNCTIONS ---------------------------------------------

#Region "Grid functions"


    '-------------------------------------------------------------------------------------  CONTROLS KEY FUNCTIONS ---------------------------------------------

#Region "Grid's KeyPressed functions"
    ''' <summary>
    ''' Handles navigation for all three grids.
    ''' </summary>
    Private Sub UltraGridKeyDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim grid As UltraGrid
        grid = CType(sender, UltraGrid)

        ' Left and Right move by tab order, so they wrap to the adjacent row at the row ends. After
        ' every move the grid re-enters edit mode, keeping editing continuous.
        Select Case e.KeyValue
            Case Keys.Up
                grid.PerformAction(UltraGridAction.AboveCell)
                e.Handled = True
                grid.PerformAction(UltraGridAction.EnterEditMode)
            Case Keys.Down
                grid.PerformAction(UltraGridAction.BelowCell)
                e.Handled = True
                grid.PerformAction(UltraGridAction.EnterEditMode)
            Case Keys.Right
                grid.PerformAction(UltraGridAction.NextCellByTab)
                e.Handled = True
                grid.PerformAction(UltraGridAction.EnterEditMode)
            Case Keys.Left
                grid.PerformAction(UltraGridAction.PrevCellByTab)
                e.Handled = True
                grid.PerformAction(UltraGridAction.EnterEditMode)
            ' Enter commits the row and leaves edit mode, staying on the same cell.
            Case Keys.Enter
                grid.PerformAction(UltraGridAction.CommitRow)
                grid.PerformAction(UltraGridAction.ExitEditMode)
                e.Handled = True
        End Select
    End Sub

    Private Sub UltraGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraGrid1.KeyDown
        If needsUpdate(e) Then
            UltraGridKeyDownHandler(sender, e)
        End If
    End Sub

    Private Sub UltraGrid2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraGrid2.KeyDown
        If needsUpdate(e) Then
            ' UltraGrid2 does not let navigation leave a row whose NAME cell is empty. Instead it
            ' returns focus to that cell in edit mode.
            If UltraGrid2.DisplayLayout.ActiveRow IsNot Nothing AndAlso UltraGrid2.DisplayLayout.ActiveRow.Index >= 0 AndAlso UltraGrid2.Rows(UltraGrid2.DisplayLayout.ActiveRow.Index).Cells.Item("NAME").Text = "" Then
                MsgBox(messages.getMessage("ERRSpecifyValidColumnName"))
                UltraGrid2.ActiveCell = UltraGrid2.ActiveRow.Cells("Name")
                UltraGrid2.PerformAction(UltraGridAction.EnterEditMode)
            Else
                UltraGridKeyDownHandler(sender, e)
            End If
        End If
    End Sub

    Public Function needsUpdate(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        If e.Control Then Return True
        If e.Alt Then Return True
        ' Ctrl, Alt and F9 pass this filter as well. The shared handler acts only on the
        ' arrow keys and Enter.
        If e.KeyValue = Keys.Up Or e.KeyValue = Keys.Down Or e.KeyValue = Keys.Left Or e.KeyValue = Keys.Right Or e.KeyValue = Keys.Enter Or e.KeyValue = Keys.F9 Then Return True

        Return False

    End Function

    ''' <summary>
    ''' UltraGrid3 passes every key to the shared handler without filtering, and that handler
    ''' ignores keys it does not list.
    ''' </summary>
    Private Sub UltraGrid3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraGrid3.KeyDown
        UltraGridKeyDownHandler(sender, e)
    End Sub

#End Region

#Region "Grid's DoubleClick functions"

    ''' <summary>
    ''' Double-click only acts when a cell is active. VISUALREFERENCE previews the effect in the
    ''' test viewer. Link columns open the stored path with the system's default program when the
    ''' file exists. A DBNull cell does nothing.
    ''' </summary>
    Private Sub UltraGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.DoubleClick
        If Not IsNothing(UltraGrid1.ActiveCell) Then

            Select Case UltraGrid1.ActiveCell.Column.Key
                Case "VISUALREFERENCE"
                    Timer1.Enabled = False
                    Dim myPlayerParams As New TestViewer.PlayerParams
                    myPlayerParams = fillTestViewerParams(TestViewerParams.testing.EFFECTSMANAGER)
                    ' producerFrom is set only when player parameters were built.
                    If Not IsNothing(myPlayerParams) Then
                        TestViewerControl1.InitializePlayer(myPlayerParams)
                        TestViewerControl1.ExecutePlay()
                        producerFrom = TestViewerParams.testing.EFFECTSMANAGER

                    End If
                    Timer1.Enabled = True
                Case "PICTURELINK", "VIDEOLINK"

                    If Not IsDBNull(UltraGrid1.ActiveCell.Value) Then
                        If File.Exists(CType(UltraGrid1.ActiveCell.Value, String)) Then
                            Dim Proc As New Process()
                            Proc.StartInfo.FileName = CType(UltraGrid1.ActiveCell.Value, String)
                            Try
                                Proc.Start()
                            Catch ex As Exception
                                MsgBox(Err.Description, MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                            End Try

                        Else
                            MsgBox("Unable to find the specified file", MsgBoxStyle.Critical, "ERROR")
                        End If
                    End If
            End Select
            ' Every double-clicked cell enters edit mode after any preview or file launch.
            UltraGrid1.PerformAction(UltraGridAction.EnterEditMode)
        End If
    End Sub

    Private Sub UltraGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid2.DoubleClick
        UltraGrid2.PerformAction(UltraGridAction.EnterEditMode)
    End Sub

    Private Sub UltraGrid3_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid3.DoubleClick
        UltraGrid3.PerformAction(UltraGridAction.EnterEditMode)
    End Sub

#End Region

#Region "Grid's other events"

    ''' <summary>
    ''' A new row gets 0 in every cell after the first two. It is then committed and written back
    ''' through SortFile's data adapter at once.
    ''' </summary>
    Private Sub UltraGrid2_AfterRowInsert(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles UltraGrid2.AfterRowInsert
        Dim i As Integer
        For i = 2 To e.Row.Cells.Count - 1
            e.Row.Cells.Item(i).Value = 0
        Next
        e.Row.Update()
        SortFile.dataAdapter.Update(SortFile.dataset)
    End Sub

    Private Sub UltraGrid2_BeforeRowInsert(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowInsertEventArgs) Handles UltraGrid2.BeforeRowInsert

    End Sub

    ''' <summary>
    ''' The grid's row values are pushed into SortFile before the row loses activation, so edits are
    ''' not lost when moving between rows.
    ''' </summary>
    Private Sub UltraGrid2_BeforeRowDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UltraGrid2.BeforeRowDeactivate
        SortFile.UpdateRowsValues(UltraGrid2)
    End Sub

    Private Sub UltraGrid1_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles UltraGrid1.BeforeCellUpdate
        ' Pushes UltraGrid1's values into EffectManagerfile before a cell change is committed.
        EffectManagerfile.UpdateRowsValues(UltraGrid1)
    End Sub

    Private Sub UltraGrid2_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles UltraGrid2.BeforeCellUpdate
        SortFile.UpdateRowsValues(UltraGrid2)
    End Sub

    Private Sub UltraGrid2_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid2.AfterRowActivate

        ' Negative indexes are skipped, so previewSort only runs for rows that are actually in the
        ' data.
        If UltraGrid2.ActiveRow.Index >= 0 Then

            previewSort(UltraGrid2.ActiveRow.Index)

        End If

    End Sub

    ''' <summary>
    ''' Reorders UltraGrid2's columns so that the active row's sort columns come first. They are
    ''' arranged by sort position, starting at visible position 2.
    ''' </summary>
    Private Sub previewSort(ByVal rowIndex As Integer)

        Dim sorts(-1) As SortPreview
        Dim sortslength As Integer
        sortslength = 0
        Dim i As Integer
        Dim j As Integer

        With UltraGrid2.ActiveRow
            For i = 0 To .Cells.Count - 1
                ' Collects the columns, other than NAME and ID, whose value is not 0. The array is
                ' 1-based: sortslength is increased before ReDim Preserve, so index 0 stays
                ' unused.
                If Not .Cells.Item(i).Column.Key = "NAME" And Not .Cells.Item(i).Column.Key = "ID" AndAlso Not CInt(.Cells.Item(i).Value) = 0 Then
                    sortslength = sortslength + 1
                    ReDim Preserve sorts(sortslength)
                    sorts(sortslength).Column = .Cells.Item(i).Column.Index
                    sorts(sortslength).Position = CInt(.Cells.Item(i).Text)
                End If
            Next i
        End With


        ' An exchange sort on absolute position, so the sign does not affect the order. Example:
        ' A=-2, B=0, C=1 gives C then A, and B is skipped.
        For i = 1 To sortslength - 1
            For j = i + 1 To sortslength
                If Math.Abs(sorts(i).Position) > Math.Abs(sorts(j).Position) Then
                    Dim tempsorts As SortPreview = sorts(i)
                    sorts(i) = sorts(j)
                    sorts(j) = tempsorts
                End If
            Next j
        Next i

        ' Column moving is allowed only for the time the visible positions are being changed, then
        ' turned off again.
        UltraGrid2.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.WithinGroup
        Dim l As Integer
        l = 2
        For i = 1 To sortslength
            ' Example continued: C gets visible position 2 and A gets 3. Columns not in the list
            ' keep their order after them.
            UltraGrid2.DisplayLayout.Bands(0).Columns.Item(sorts(i).Column).Header.VisiblePosition = l
            l = l + 1
        Next i
        UltraGrid2.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed


    End Sub

#End Region

#End Region

End Class
