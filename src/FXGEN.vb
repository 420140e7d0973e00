' Starts the application by showing a splash form while the shared globals are created, then runs
' the main form modally until it closes.
Imports VSDSupport

Public Class FXGEN
    ''' <summary>
    ''' Windows Forms dialogs and controls need a single-threaded apartment on the entry thread.
    ''' </summary>
    <STAThread()>
    Shared Sub Main()
        Call New FXGEN().init()
    End Sub

    Sub init()

        Dim frm As New frm_about
        frm.Label1.Text = "Loading Resources...."

        frm.Show()
        ' No message loop runs yet, so Refresh repaints the splash label right after each change.
        frm.Refresh()
        messages = New Localization.SDLocalization.MsgTexts
        frm.Label1.Text = "Loading Messages...."
        frm.Refresh()
        messages.messageFileName = "Messages"
        Icons = New Localization.SDLocalization.IconSet
        frm.Label1.Text = "Loading Icons...."
        frm.Refresh()
        currentLibrary = New EffectLibrary
        currentEffect = New Shell
        currentPattern = New Pattern
        behaviorsArray = New ArrayList
        particlesArray = New ArrayList
        pm = New ParticleManager
        TestingParams = New TestingParameters
        presetArray = New ArrayList
        frm.Label1.Text = "Loading Presets...."
        frm.Refresh()
        gridDataTable = New DataTable
        SortGridDataTable = New DataTable

        frmMain = New frm_Main
        frm.fadeOut()
        frm = Nothing
        ' An error escaping the main dialog is shown in a message box, and init then returns.
        Try
            frmMain.ShowDialog()
        Catch
            MsgBox(Err.Description)
        End Try

    End Sub
End Class
