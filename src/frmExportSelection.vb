' Lets the user export chosen effects or patterns of currentLibrary to a folder. The radio buttons
' choose which kind exportList shows, and a folder dialog fills destFolder. btnExport then writes
' each checked item as its own .fx file through fxFile.
Imports System.IO
Imports VSDSupport

Public Class frmExportSelection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmExportSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.GroupBox1.Text = messages.getMessage("ExportGb1")
        Me.GroupBox2.Text = messages.getMessage("ExportGb2")
        Me.GroupBox3.Text = messages.getMessage("ExportGb3")
        Me.InstructionsText.Text = messages.getMessage("ExportInstructions")
        ' Checking Rb1 may itself fire Rb1_CheckedChanged; the explicit populate after it fills
        ' the list either way.
        Me.Rb1.Checked = True
        populate("EFFECTS")
    End Sub
    Private Sub populate(ByVal what As String)
        Dim i As Integer
        ' CheckedChanged fires on both check and uncheck, so populate can run several times in a
        ' row; clearing first stops items piling up.
        exportList.Clear()
        If what = "EFFECTS" Then
            For i = 0 To currentLibrary.ShellLibrary.GetShellCount - 1
                exportList.Items.Add(currentLibrary.ShellLibrary.GetShell(i).Name)
            Next
        Else
            For i = 0 To currentLibrary.PatternLibrary.GetPatternCount - 1
                exportList.Items.Add(currentLibrary.PatternLibrary.GetPattern(i).Name)
            Next
        End If
    End Sub
    Private Sub Rb2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb2.CheckedChanged
        populate("PATTERNS")
    End Sub

    Private Sub Rb1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb1.CheckedChanged
        populate("EFFECTS")
    End Sub

    Private Sub UltraButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraButton1.Click
        ' Using disposes the dialog even on the Cancel path; cancelling leaves destFolder
        ' unchanged.
        Using fbd As New FolderBrowserDialog()
            fbd.ShowNewFolderButton = True
            If fbd.ShowDialog() = DialogResult.OK Then
                destFolder.Text = fbd.SelectedPath
            Else
                Exit Sub
            End If
        End Using
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim i As Integer
        Dim file As New fxFile
        Dim eD As New EffectDescription
        Dim r As MsgBoxResult
        If destFolder.Text = "" Then
            MsgBox(messages.getMessage("ExportMsgNoFolder"))
            Exit Sub
        End If
        If Not Directory.Exists(destFolder.Text) Then
            r = MsgBox(messages.getMessage("ExportMsgCreateFolder"), vbQuestion + vbYesNo, messages.getMessage("ExportMsgCreateFolderTitle"))
            If r = MsgBoxResult.Yes Then Directory.CreateDirectory(destFolder.Text) Else Exit Sub
        End If
        ' One EffectDescription and one fxFile are reused, and each checked item overwrites name,
        ' type and filename before saving.
        For i = 0 To exportList.Items.Count - 1
            If exportList.Items(i).Checked = True Then
                eD.name = exportList.Items(i).Text

                ' The type follows the radio button, which also chose which items are listed.
                If Rb1.Checked Then eD.type = EffectDescription.EFFECT_TYPE.EFFECTTYPE_EFFECT Else eD.type = EffectDescription.EFFECT_TYPE.EFFECTTYPE_PATTERN
                ' Names pass through cleanName, e.g. folder C:\out and item "Fire/Big" give
                ' C:\out\Fire_Big.fx.
                file.filename = destFolder.Text & "\" & Path.cleanName(exportList.Items(i).Text) & ".fx"
                file.save(eD)
            End If
        Next
        ' Shown after the loop whether or not any item was checked.
        MsgBox(messages.getMessage("ExportMsgSuccess"))
    End Sub
End Class
