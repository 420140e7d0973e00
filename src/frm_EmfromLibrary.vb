' Builds a new effects library file from comma-separated caliber and duration lists for aerial,
' ground and pattern effects. The user picks a destination through the save dialog, and the create
' button then calls checkfields, which both validates the six text boxes and splits them into the
' shared arrays that fillEffectsDatabase reads. RadioButton1 selects the "510" path, which creates
' the database and then launches dbfix.exe on it. Otherwise a template file is copied to the
' destination and filled as "600". Labels and the icon are set from messages and frmMain when the
' form loads.
Imports Infragistics.Win.UltraWinProgressBar
Imports Infragistics.Win.Misc

Public Class frm_EmFromLibrary
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Dim destfileName As String = ""
    ''' <summary>
    ''' These arrays are filled only by checkfields, so it must run before fillEffectsDatabase. Each
    ''' caliber is paired with the duration at the same index.
    ''' </summary>
    Dim a_cals(), g_cals(), p_cals(), a_durs(), g_durs(), p_durs() As String
    Public Sub initLabels()
        Me.lbl_filename.Text = messages.getMessage("emFromLibFilename")
        Me.lbl_description.Text = messages.getMessage("emFromLibDescription")
        Me.Label1.Text = messages.getMessage("emFromLibCalibers")
        Me.Label4.Text = messages.getMessage("emFromLibCalibers")
        Me.Label6.Text = messages.getMessage("emFromLibCalibers")
        Me.Label2.Text = messages.getMessage("emFromLibDurations")
        Me.Label3.Text = messages.getMessage("emFromLibDurations")
        Me.Label5.Text = messages.getMessage("emFromLibDurations")

        Me.btn_create.Text = messages.getMessage("emFromLibCreate")
        Me.Icon = frmMain.Icon
    End Sub
    ''' <summary>
    ''' Returns "none" when the input is usable, otherwise the message to show. The duration check
    ''' runs after the caliber check, so when both groups have a blank box the duration message is
    ''' the one returned.
    ''' </summary>
    Public Function checkfields() As String
        Dim result As String = "none"

        If txt_Acal.Text = "" Or txt_Gcal.Text = "" Or txt_Pcal.Text = "" Then
            result = "Invalid Caliber Values"
        End If
        If txt_Adur.Text = "" Or txt_Gdur.Text = "" Or txt_Pdur.Text = "" Then
            result = "Invalid Duration Values"
        End If

        If result <> "none" Then Return result

        a_cals = Split(txt_Acal.Text, ",")
        g_cals = Split(txt_Gcal.Text, ",")
        p_cals = Split(txt_Pcal.Text, ",")

        a_durs = Split(txt_Adur.Text, ",")
        g_durs = Split(txt_Gdur.Text, ",")
        p_durs = Split(txt_Pdur.Text, ",")

        ' Only the counts are compared, not the values. For example, "3,4" against "2,5,7" gives
        ' UBound 1 versus 2 and is rejected.
        If UBound(a_cals) <> UBound(a_durs) Then
            result = "Calibers and Durations number for Aerial effects doesn't match"
            Return result
        End If
        If UBound(g_cals) <> UBound(g_durs) Then
            result = "Calibers and Durations number for Ground effects doesn't match"
            Return result
        End If
        If UBound(p_cals) <> UBound(p_durs) Then
            result = "Calibers and Durations number for Patterns effects doesn't match"
            Return result
        End If

        Return result
    End Function
    Private Sub frm_EmFromLibrary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initLabels()
    End Sub

    Private Sub UltraButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraButton1.Click
        Dim dialog As New SaveFileDialog
        With dialog
            .Filter = messages.getMessage("FXGMSGFilterEMFiles") + " (*.efx)|*.efx"
            .Title = messages.getMessage("TitlesSaveLibrary")
            .OverwritePrompt = True
            .ValidateNames = True
            .DereferenceLinks = True


            ' The dialog result is not checked. On cancel FileName stays empty, so any earlier
            ' destination is kept.
            .ShowDialog(Me)
            If .FileName <> "" Then
                destfileName = .FileName
                ' The create button reads the path from this text box, not from destfileName, so a
                ' path typed by hand is used as well.
                txt_filename.Text = destfileName
            End If
        End With
    End Sub

    Private Sub btn_create_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_create.Click
        Dim checkResult As String
        checkResult = checkfields()
        If checkResult = "none" Then
            ' Disabled while writing to block a second click. Every path below re-enables it,
            ' including a file that can't be made in either format.
            btn_create.Enabled = False


            If Me.RadioButton1.Checked Then
                Try
                    createEffectsDatabase510(txt_filename.Text)
                Catch
                    MsgBox(Err.Description, MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                    btn_create.Enabled = True
                    Exit Sub
                End Try
                fillEffectsDatabase("510", txt_filename.Text, a_cals, a_durs, g_cals, g_durs, p_cals, p_durs, ProgressBar1)
                Dim objProc As System.Diagnostics.Process
                objProc = New System.Diagnostics.Process
                ' The process gets the new file's path as its argument and is not waited for, so
                ' it can still be running after this handler returns.
                objProc.StartInfo.FileName = Path.AppPath() & "\dbfix.exe "
                objProc.StartInfo.Arguments = txt_filename.Text
                Try
                    objProc.Start()
                Catch ex As System.Exception
                    MsgBox(Err.Description, MsgBoxStyle.Critical, messages.getMessage("TitlesError"))
                End Try

            Else
                Try
                    ' The old file is deleted first because File.Copy without the overwrite flag
                    ' throws when the destination already exists.
                    If System.IO.File.Exists(txt_filename.Text) Then
                        System.IO.File.Delete(txt_filename.Text)
                    End If

                    Dim sourcedb As String = Mid(txt_filename.Text, 1, txt_filename.Text.Length - 3) + ".ldb"
                    System.IO.File.Copy(Path.AppPath() & "\resources\templates\efx.dt", txt_filename.Text)
                Catch
                    MsgBox("The file is currently in use by another process or you don't have the rights to perform this operation." & vbCrLf & _
                            "Please try again in a few seconds")
                    btn_create.Enabled = True
                    Exit Sub
                End Try
                ' Fills the freshly copied template using the arrays that checkfields prepared.
                fillEffectsDatabase("600", txt_filename.Text, a_cals, a_durs, g_cals, g_durs, p_cals, p_durs, ProgressBar1)

            End If
            btn_create.Enabled = True
        Else
            ' Nothing is written; the user sees the first problem that checkfields found.
            MsgBox(checkResult)
        End If
    End Sub
End Class
