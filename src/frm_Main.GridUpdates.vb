Imports VSDSupport
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinStatusBar
Imports DistributionViewer
Imports VSDComponents
Imports PureComponents.TreeView

Partial Public Class frm_Main
    Inherits System.Windows.Forms.Form


#Region " Global elements "

#Region " Form Elements "
#End Region


#Region " Generic procedures"

    ' -------------------------------------------------------------------------
    '   Description: Handles changes on TestingParams
    '   Calls:       Changes the value in testingParams if needed.
    ' -------------------------------------------------------------------------
    Private Sub TestingParameters_ValueChanged1(ByVal sender As Object, ByVal e As AxXtremePropertyGrid._DPropertyGridEvents_ValueChangedEvent)
        Dim stringtoProcess As Object
        Dim ChangedItem As XtremePropertyGrid.PropertyGridItem
        Dim i As Integer

        ' The property key comes from the item's Tag and is matched by text, so a Tag without a
        ' matching prop value falls through to the colour slot branch.
        stringtoProcess = e.item.Tag.prop

        Select Case stringtoProcess
            'If it is calibration's value that's being modified, apply the change to all of the links...
            Case "BaseCaliber"
                testingParams.Caliber = e.item.Value

                If elementToTest = "EFFECT" Then
                    testingParams.attachToEffect()
                Else
                    testingParams.attachToPattern()
                End If

            Case "Duration"
                testingParams.Duration = e.item.Value
                If elementToTest = "EFFECT" Then
                    testingParams.attachToEffect()
                Else
                    testingParams.attachToPattern()
                End If

            Case Else 'It can be only a color slot, so need to manipulate the value and update the corresponding cells.
                ' The bound is inclusive, so availableColorIndexes + 1 slots are checked; for a
                ' value of 7, slots 0 to 7.
                For i = 0 To availableColorIndexes
                    ' Slot keys are the localised message text followed by the index, so renaming
                    ' that message changes every slot key at once.
                    If e.item.Tag.prop = messages.getMessage("PIColorNo") & CStr(i) Then

                        ' The int and hex rows are refreshed from the stored value, not from
                        ' e.item.Value, so they show whatever testingParams kept.
                        testingParams(i) = e.item.Value

                        'Retrieve the equivalent in the other format
                        ChangedItem = Me.TestingParameters.propertyGrid.FindItem(messages.getMessage("PIIntColor") & CStr(i))

                        'Change the value in the int field
                        ChangedItem.Value = TestingParams(i)

                        ChangedItem = Me.TestingParameters.propertyGrid.FindItem(messages.getMessage("PIHexColor") & CStr(i))

                        'Change its value
                        ChangedItem.Value = intToHex(testingParams(i))

                        'Propagate to the element under test
                        If elementToTest = "EFFECT" Then
                            testingParams.attachToEffect()
                        Else
                            testingParams.attachToPattern()
                        End If

                        ' Only the first matching slot is changed; if no slot matches, nothing is
                        ' updated.
                        Exit For

                    End If
                Next

        End Select

    End Sub

    ' -------------------------------------------------------------------------
    '   Description: This will try detected key press to change currentpattern
    ' -------------------------------------------------------------------------

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Key.Detect()
    End Sub

    ' -------------------------------------------------------------------------
    '   Description: Manages a complex action: asking the user if he wants to
    '                save the current modified library before doing something
    '                else.
    '   Called by: -> 'Create New Library' procedure  (ButtonClick event)
    '               -> 'Open Library' procedure  (ButtonClick event)
    '               -> 'Close Application' procedure  (Closing event)
    '   Calls: Various procedures associated with these actions
    ' -------------------------------------------------------------------------
    ' This procedure prompts for saving if the library is modified
    Private Function AskSaveIfNeeded(ByVal message As String) As MsgBoxResult
        ' MsgBox returns a MsgBoxResult, held here as an Integer and compared with the enum values
        ' below.
        Dim userAnswer As Integer
        Dim mySaveDialog As SaveFileDialog
        Dim saved As Boolean

        ' exit and return vbYes if library is already saved
        If libraryIsModified = False Then Return MsgBoxResult.Yes

        ' library has changed since last save so now prompt for save
        userAnswer = MsgBox(message, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, messages.getMessage("TitlesFXGSaveOnExit"))

        ' just return cancel to the caller
        If userAnswer = MsgBoxResult.Cancel Then Return MsgBoxResult.Cancel

        ' wants both yes and no to return vbYes
        If userAnswer = MsgBoxResult.No Then Return MsgBoxResult.Yes

        ' user wants to save and quit to desktop
        If userAnswer = MsgBoxResult.Yes Then

            ' Did user already specify a lib name for this library
            If currentLibraryPath = "" Then
                ' no? then prompt user for lib name
                mySaveDialog = New SaveFileDialog
                With mySaveDialog
                    .Filter = messages.getMessage("FXGMSGFilterLibrary") & " (*.lib)|*.lib"
                    .Title = messages.getMessage("TitlesSaveLibrary")
                    .OverwritePrompt = True
                    .ValidateNames = True
                    .DereferenceLinks = True
                    .ShowDialog(Me)
                    ' The dialog's result is not checked; an empty FileName is the only sign that
                    ' no file was chosen.
                    If .FileName <> "" Then
                        saved = currentLibrary.Save(.FileName)
                        ' Storing the path means later saves of this library write straight to it
                        ' without asking again.
                        currentLibraryPath = .FileName
                    Else
                        Return MsgBoxResult.Cancel
                    End If
                End With ' mySaveDialog
            Else
                ' just resave with existing filename
                saved = currentLibrary.Save(currentLibraryPath)
            End If

            ' A save that failed is shown and answers Cancel, so the library is not dropped.
            If Not saved Then
                MsgBox(messages.getMessage("FXGUnableToSaveFile"), MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                Return MsgBoxResult.Cancel
            End If
            Return MsgBoxResult.Yes
        End If

        ' With YesNoCancel, every answer has already returned above.
        Return MsgBoxResult.No

    End Function

#End Region


#Region " Event Handlers "

    Private Sub frm_Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Only Cancel stops the form from closing; Yes and No both let it close.
        If (AskSaveIfNeeded(globals.messages.getMessage("FXGMSGSaveOnExit")) = MsgBoxResult.Cancel) Then
            e.Cancel = True
        End If

    End Sub

#Region "Effects grid handling"
    'This occurs when the user modifies the contents of the data grid
    Private Sub UltraGrid1_AfterRowUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles UltraGrid1.AfterRowUpdate
        ' Each Update sends every pending change in the data set, not just this row, and
        ' RowUpdated fires once for each row written. The handler is attached once per adapter.
        RemoveHandler EffectManagerfile.dataAdapter.RowUpdated, AddressOf OnRowUpdated
        AddHandler EffectManagerfile.dataAdapter.RowUpdated, AddressOf OnRowUpdated

        EffectManagerfile.dataAdapter.Update(gridDataTable)
    End Sub

    Private Sub UltraGrid1_AfterRowInsert(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles UltraGrid1.AfterRowInsert
        EffectManagerfile.dataAdapter.Update(gridDataTable)
    End Sub

    Private Sub UltraGrid1_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.AfterRowsDeleted
        EffectManagerfile.dataAdapter.Update(gridDataTable)
    End Sub

    Private Sub UltraGrid1_BeforeCellDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UltraGrid1.BeforeCellDeactivate
        ' if badCell is defined, then a validation event found a error
        ' so it needs to be canceled
        If badCell IsNot Nothing Then
            e.Cancel = True
            UltraGrid1.ActiveCell = badCell
            ' Cancelling deactivation and re-entering edit mode keeps the user on the cell that
            ' failed validation.
            UltraGrid1.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            ' clear badCell to prevent infinite loop
            badCell = Nothing
            Exit Sub
        End If

        ' Leaving edit mode commits the typed value to the grid row before the data set is
        ' written.
        UltraGrid1.PerformAction(UltraGridAction.ExitEditMode)


        EffectManagerfile.dataAdapter.Update(gridDataTable)
        ' Row.Update runs after the adapter Update, so anything it commits to the data set is sent
        ' by the next adapter Update.
        UltraGrid1.ActiveCell.Row.Update()

    End Sub

    Private Sub UltraGrid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraGrid1.KeyUp
        ' if badCell is defined, then a validation event found a error
        ' so it needs to be canceled
        If badCell IsNot Nothing Then
            ' Marking the key handled stops the grid from acting on it after focus is sent back to
            ' the bad cell.
            e.Handled = True
            UltraGrid1.ActiveCell = badCell
            UltraGrid1.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            ' clear badCell to prevent infinite loop
            badCell = Nothing
        End If
    End Sub

    Private Sub UltraGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UltraGrid1.MouseUp
        ' if badCell is defined, then a validation event found a error
        ' so it needs to be canceled
        If badCell IsNot Nothing Then
            ' MouseUp has nothing to cancel, so the only step is to put the bad cell back in edit
            ' mode.
            UltraGrid1.ActiveCell = badCell
            UltraGrid1.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            ' clear badCell to prevent infinite loop
            badCell = Nothing
        End If
    End Sub

    Private Function GetNewID() As Integer
        Dim myCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT @@IDENTITY", EffectManagerfile.connection)
        Return myCommand.ExecuteScalar()
    End Function

    Private Shared Sub OnRowUpdated(ByVal sender As Object, ByVal args As OleDb.OleDbRowUpdatedEventArgs)
        Dim myCommand As OleDb.OleDbCommand
        Dim ID As Integer
        ID = 0
        'Get the @@IDENTITY value.
        myCommand = New OleDb.OleDbCommand("SELECT @@IDENTITY", EffectManagerfile.connection)
        If args.StatementType = System.Data.StatementType.Insert Then
            ID = myCommand.ExecuteScalar()
            ' Writing the new key into the DataRow means later updates and deletes of this row use
            ' the key the database gave it.
            args.Row("ID") = ID
        End If

    End Sub

    ' to be used when the library is modified
    Private Shared Sub OnSortRowUpdated(ByVal sender As Object, ByVal args As OleDb.OleDbRowUpdatedEventArgs)
        Dim myCommand As OleDb.OleDbCommand
        Dim ID As Integer
        ID = 0
        'Get the @@IDENTITY value.
        myCommand = New OleDb.OleDbCommand("SELECT @@IDENTITY", SortFile.connection)
        ' Only inserts make a new identity, so updates and deletes leave the row's ID alone.
        If args.StatementType = System.Data.StatementType.Insert Then
            ID = myCommand.ExecuteScalar()
            args.Row("ID") = ID
        End If
    End Sub
#End Region

    Private Sub UltraGrid1_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles UltraGrid1.AfterCellUpdate
        ' With UpdateMode OnCellChange, this fires for each committed cell, so every cell edit is
        ' written to the database straight away.
        EffectManagerfile.dataAdapter.Update(gridDataTable)
    End Sub

#Region "Sort handling"
    Private Sub UltraGrid2_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles UltraGrid2.AfterCellUpdate
        SortFile.dataAdapter.Update(SortFile.dataSet)

    End Sub

    Private Sub UltraGrid2_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid2.AfterRowsDeleted
        SortFile.dataAdapter.Update(SortFile.dataSet)
    End Sub

    'This occurs when the user modifies the contents of the data grid
    Private Sub UltraGrid2_AfterRowUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles UltraGrid2.AfterRowUpdate
        RemoveHandler SortFile.dataAdapter.RowUpdated, AddressOf OnSortRowUpdated
        AddHandler SortFile.dataAdapter.RowUpdated, AddressOf OnSortRowUpdated
        SortFile.dataAdapter.Update(SortFile.dataSet)
    End Sub

    Private Sub UltraGrid2_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid2.InitializeLayout

        Me.UltraGrid2.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.Color.Gray
        Me.UltraGrid2.DisplayLayout.Bands(0).Layout.Override.RowAppearance.BorderColor = System.Drawing.Color.Gray
        Me.UltraGrid2.DisplayLayout.Scrollbars = Scrollbars.Both
        Me.UltraGrid2.DisplayLayout.UseFixedHeaders = True
        ' A cleared NAME cell is stored as an empty string instead of a null.
        Me.UltraGrid2.DisplayLayout.Bands(0).Columns("NAME").Nullable = Infragistics.Win.UltraWinGrid.Nullable.EmptyString
        ' These defaults fill a new row added from the grid. Every column named here must exist in
        ' the bound table, or the lookup fails when the layout is set up.
        UltraGrid2.DisplayLayout.Bands(0).Columns("NAME").DefaultCellValue = "NEW SORT"
        UltraGrid2.DisplayLayout.Bands(0).Columns("CAL").DefaultCellValue = 0

        UltraGrid2.DisplayLayout.Bands(0).Columns("EFFECTTYPE").DefaultCellValue = 0

        UltraGrid2.DisplayLayout.Bands(0).Columns("PFT").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("DUR").DefaultCellValue = 0

        ' In this grid the text-like columns default to 0, while UltraGrid1 gives the same columns
        ' an empty string.
        UltraGrid2.DisplayLayout.Bands(0).Columns("EFFECTDESCRIPTION").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("REF").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("MFG").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("MAGAZINE").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("PRICE1").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("PRICE2").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("PRICE3").DefaultCellValue = 0

        UltraGrid2.DisplayLayout.Bands(0).Columns("CUSTOM1").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("CUSTOM2").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("VISUALREFERENCE").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("CAMERA").DefaultCellValue = 0
        ' CAMERA keeps a default value even though hidden, so new rows still get a value for it.
        UltraGrid2.DisplayLayout.Bands(0).Columns("CAMERA").Hidden = True
        UltraGrid2.DisplayLayout.Bands(0).Columns("BEAM").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("PICTURELINK").DefaultCellValue = 0
        UltraGrid2.DisplayLayout.Bands(0).Columns("VIDEOLINK").DefaultCellValue = 0

        Dim cnt As Integer
        ' Every column gets a pin button; the buttons only work because UseFixedHeaders is set
        ' above.
        For cnt = 0 To UltraGrid2.DisplayLayout.Bands(0).Columns.Count - 1
            UltraGrid2.DisplayLayout.Bands(0).Columns(cnt).Header.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button
        Next
        ' Immediate scrolling redraws rows while the thumb is dragged instead of waiting for it to
        ' be released.
        UltraGrid2.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        UltraGrid2.DisplayLayout.UseScrollWindow = Infragistics.Win.UltraWinGrid.UseScrollWindow.None
        UltraGrid2.DisplayLayout.PriorityScrolling = True
        UltraGrid2.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnCellChange
        ' A depth of 1 shows only the top band, so no child rows are shown even if the data set
        ' has relations.
        UltraGrid2.DisplayLayout.MaxBandDepth = 1

    End Sub
#End Region

    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout
        ' /*Beginning of automatic formatting of ultraGrid1

        Me.UltraGrid1.DisplayLayout.Override.CellAppearance.BorderColor = System.Drawing.Color.Gray
        Me.UltraGrid1.DisplayLayout.Bands(0).Layout.Override.RowAppearance.BorderColor = System.Drawing.Color.Gray
        Me.UltraGrid1.DisplayLayout.Scrollbars = Scrollbars.Both
        Me.UltraGrid1.DisplayLayout.UseFixedHeaders = True
        ' UltraGrid1's band must have the same named columns as UltraGrid2's, apart from NAME, MFG
        ' and PRICE1 to PRICE3, which are not set here.
        UltraGrid1.DisplayLayout.Bands(0).Columns("CAL").DefaultCellValue = 0

        UltraGrid1.DisplayLayout.Bands(0).Columns("EFFECTTYPE").DefaultCellValue = ""

        UltraGrid1.DisplayLayout.Bands(0).Columns("PFT").DefaultCellValue = 0
        UltraGrid1.DisplayLayout.Bands(0).Columns("DUR").DefaultCellValue = 0

        UltraGrid1.DisplayLayout.Bands(0).Columns("EFFECTDESCRIPTION").DefaultCellValue = ""
        UltraGrid1.DisplayLayout.Bands(0).Columns("REF").DefaultCellValue = ""
        UltraGrid1.DisplayLayout.Bands(0).Columns("MAGAZINE").DefaultCellValue = ""

        UltraGrid1.DisplayLayout.Bands(0).Columns("CUSTOM1").DefaultCellValue = ""
        UltraGrid1.DisplayLayout.Bands(0).Columns("CUSTOM2").DefaultCellValue = ""
        UltraGrid1.DisplayLayout.Bands(0).Columns("VISUALREFERENCE").DefaultCellValue = ""
        UltraGrid1.DisplayLayout.Bands(0).Columns("CAMERA").DefaultCellValue = ""
        ' CAMERA is hidden here too but still has a default for new rows.
        UltraGrid1.DisplayLayout.Bands(0).Columns("CAMERA").Hidden = True
        UltraGrid1.DisplayLayout.Bands(0).Columns("BEAM").DefaultCellValue = ""
        UltraGrid1.DisplayLayout.Bands(0).Columns("PICTURELINK").DefaultCellValue = ""
        UltraGrid1.DisplayLayout.Bands(0).Columns("VIDEOLINK").DefaultCellValue = ""

        Dim cnt As Integer
        For cnt = 0 To UltraGrid1.DisplayLayout.Bands(0).Columns.Count - 1
            UltraGrid1.DisplayLayout.Bands(0).Columns(cnt).Header.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button
        Next
        UltraGrid1.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        UltraGrid1.DisplayLayout.UseScrollWindow = Infragistics.Win.UltraWinGrid.UseScrollWindow.None
        UltraGrid1.DisplayLayout.PriorityScrolling = True
        ' Committing on each cell change is what makes AfterCellUpdate save every edit as it is
        ' made.
        UltraGrid1.UpdateMode = Infragistics.Win.UltraWinGrid.UpdateMode.OnCellChange
        UltraGrid1.DisplayLayout.MaxBandDepth = 1

        ' End Of automatic formatting of ultraGrid1*/


    End Sub
#End Region

#Region "Sort handling"
    Private Sub UltraGrid2_BeforeCellDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UltraGrid2.BeforeCellDeactivate

        ' if badCell is defined, then a validation event found a error
        ' so it needs to be canceled
        If badCell IsNot Nothing Then
            ' This is the same bad-cell handling as UltraGrid1, with the same badCell field shared
            ' by both grids, so an error flagged in one grid is dealt with by whichever grid
            ' raises the next event.
            e.Cancel = True
            UltraGrid2.ActiveCell = badCell
            UltraGrid2.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            ' clear badCell to prevent infinite loop
            badCell = Nothing
            Exit Sub
        End If

        UltraGrid2.PerformAction(UltraGridAction.ExitEditMode)

        ' The write goes through SortFile's adapter, so sort rows never go to the effect table.
        SortFile.dataAdapter.Update(SortFile.dataset)
        UltraGrid2.ActiveCell.Row.Update()

    End Sub

    Private Sub UltraGrid2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UltraGrid2.KeyUp
        ' if badCell is defined, then a validation event found a error
        ' so it needs to be canceled
        If badCell IsNot Nothing Then
            e.Handled = True
            UltraGrid2.ActiveCell = badCell
            UltraGrid2.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            ' clear badCell to prevent infinite loop
            badCell = Nothing
        End If
    End Sub

    Private Sub UltraGrid2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UltraGrid2.MouseUp
        ' if badCell is defined, then a validation event found a error
        ' so it needs to be canceled
        If badCell IsNot Nothing Then
            UltraGrid2.ActiveCell = badCell
            UltraGrid2.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            ' clear badCell to prevent infinite loop
            badCell = Nothing
        End If
    End Sub
#End Region

#Region "Layer tree"
    'Description : this procedure is called when the user double-clicks on an element in the Layer Tree
    'Calls       : Called on event
    'Created on  : 06/02/04

    Private Sub Layers_Tree_NodeMouseDblClick(ByVal e As System.EventArgs, ByVal oNode As PureComponents.TreeView.Node) Handles Layers_Tree.NodeMouseDblClick
    End Sub
#End Region

#End Region

End Class
