Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts FXGEN once as its user does, through FXGEN.init on an STA thread, and runs each test's
''' steps on that same UI thread.
''' </summary>
Public Module Program
    Private ui As Thread
    Private invoker As Control
    Private ReadOnly started As New ManualResetEvent(False)
    Private ReadOnly gate As New Object
    ''' <summary>The message boxes shown while the program started.</summary>
    Public StartMessages As List(Of String)

    Public Sub Start()
        SyncLock gate
            If ui Is Nothing Then
                ui = New Thread(AddressOf UiMain)
                ui.SetApartmentState(ApartmentState.STA)
                ui.IsBackground = True
                ui.Start()
            End If
        End SyncLock
        started.WaitOne()
    End Sub

    Private Sub UiMain()
        ' visual.cfg is read from the current folder, the program's own when the user starts it.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        invoker = New Control
        invoker.CreateControl()
        Dialogs.Install()
        Call New Global.FXGEN.FXGEN().init()
        StartMessages = Dialogs.Seen.ToList()
        Dialogs.Reset()
        started.Set()
        Application.Run()
    End Sub

    ''' <summary>Runs the steps on the UI thread; an exception there fails the test.</summary>
    Public Sub Run(steps As Action)
        Start()
        Dim err As Exception = Nothing
        invoker.Invoke(New MethodInvoker(Sub()
                                             Try
                                                 steps()
                                             Catch ex As Exception
                                                 err = ex
                                             Finally
                                                 ' A preview arms the 15 s re-check of the key
                                                 ' (Timer1), which refuses as the check in Load
                                                 ' did and would close the window the later
                                                 ' steps work on; it is stopped between steps.
                                                 Main.Timer1.Enabled = False
                                             End Try
                                         End Sub))
        If err IsNot Nothing Then Throw New Exception(err.ToString(), err)
    End Sub

    Public ReadOnly Property Main As Global.FXGEN.frm_Main
        Get
            Return Global.FXGEN.globals.frmMain
        End Get
    End Property

    ''' <summary>
    ''' Clicks the menu, toolbar or context-menu item of a tool key, as the user does; a disabled or
    ''' hidden item does nothing, as for the user.
    ''' </summary>
    Public Sub ClickTool(key As String)
        Dim strips = Main.Controls.OfType(Of ToolStrip)().Concat({Main.Library_tree.ContextMenuStrip, Main.Layers_Tree.ContextMenuStrip})
        Dim item = strips.SelectMany(Function(s) Flatten(s.Items)).FirstOrDefault(Function(i) i.Name = key)
        If item Is Nothing Then Throw New ArgumentException("no item for tool " & key)
        item.PerformClick()
    End Sub

    Private Iterator Function Flatten(items As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
        For Each i As ToolStripItem In items
            Yield i
            Dim menu = TryCast(i, ToolStripDropDownItem)
            If menu IsNot Nothing Then
                For Each inner In Flatten(menu.DropDownItems)
                    Yield inner
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Runs the steps with the main window, which the key check closed at the start, shown at the
    ''' size it opens with in the layout it starts with (default.fxl, opened through Open Layout),
    ''' then closes it again at that size, its window handles gone as the check left them. Mono
    ''' raises Load for each new window handle of a form, so the program's Load, which ran at the
    ''' start, is taken off.
    ''' </summary>
    Public Sub Shown(steps As Action)
        Dim key = GetType(Form).GetField("LoadEvent", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim events = CType(GetType(ComponentModel.Component).GetProperty("Events", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main), ComponentModel.EventHandlerList)
        events.RemoveHandler(key, events(key))
        Dim start = Main.Size
        Try
            Main.Show()
            Main.Location = Point.Empty
            Dialogs.GiveFile(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "resources", "fxg layouts", "default.fxl"))
            ClickTool("MnuFXGOpenLayout")
            Pump()
            steps()
        Finally
            Main.Size = start
            Main.Hide()
            GetType(Control).GetMethod("DestroyHandle", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Drags the splitter of the docked area holding c until the area is 85 px high, as the
    ''' designer made the Effects Manager's: a grid there shows no whole row.
    ''' </summary>
    Public Sub ShortenArea(c As Control)
        Do Until TypeOf c Is Infragistics.Win.UltraWinDock.WindowDockingArea
            c = c.Parent
        Loop
        c.Height = 85
        Pump()
    End Sub

    ''' <summary>A new empty folder for a test's files.</summary>
    Public Function NewFolder() As String
        Return Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "fxgen-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    ''' <summary>Every control inside c, depth first.</summary>
    Public Iterator Function Descendants(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each inner In Descendants(child)
                Yield inner
            Next
        Next
    End Function

    ''' <summary>Lets queued window messages run, as the user's pause between two steps does.</summary>
    Public Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
        Next
    End Sub
End Module

''' <summary>
''' Answers the modal dialogs the program opens, as a user would: a message box's button, a file
''' or folder dialog's name, an input box's text, or any other step given for a dialog. Answers
''' are taken in the order queued; a message box with no answer queued gets OK (else its first
''' button). Every message box and input box seen is logged as "title: text".
''' </summary>
Public Module Dialogs
    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly answers As New Queue(Of Func(Of Form, Boolean))
    Private WithEvents ticker As Windows.Forms.Timer
    Private answering As Form

    Friend Sub Install()
        ticker = New Windows.Forms.Timer With {.Interval = 50}
        ticker.Start()
    End Sub

    ''' <summary>Queues the caption of the button to press on the next message box.</summary>
    Public Sub Press(button As String)
        answers.Enqueue(Function(f) Click(f, button))
    End Sub

    ''' <summary>
    ''' Queues the file name(s) to type into the next file dialog's name box (Mono's syntax for
    ''' several: each quoted); what the dialog proposed there is handed to proposed.
    ''' </summary>
    Public Sub GiveFile(name As String, Optional proposed As Action(Of String) = Nothing)
        answers.Enqueue(Function(f)
                            Dim box = f.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                            proposed?.Invoke(box.Text)
                            box.Text = name
                            Return Click(f, "Open") OrElse Click(f, "Save")
                        End Function)
    End Sub

    ''' <summary>
    ''' Queues the folder to choose in the next folder dialog. Mono's folder tree can't select a
    ''' folder outside its roots, so the folder is given to the dialog itself, then OK.
    ''' </summary>
    Public Sub GiveFolder(folder As String)
        answers.Enqueue(Function(f)
                            CType(f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FolderBrowserDialog).SelectedPath = folder
                            Return Click(f, "OK")
                        End Function)
    End Sub

    ''' <summary>Queues the text to type into the next input box.</summary>
    Public Sub Type(text As String)
        answers.Enqueue(Function(f)
                            f.Controls.OfType(Of TextBox)().First().Text = text
                            Return Click(f, "OK")
                        End Function)
    End Sub

    ''' <summary>Queues any other step to take on the next dialog (the program's own forms).</summary>
    Public Sub Handle(answer As Func(Of Form, Boolean))
        answers.Enqueue(answer)
    End Sub

    ''' <summary>Forgets what was seen and any answer left unused.</summary>
    Public Sub Reset()
        Seen.Clear()
        answers.Clear()
    End Sub

    Public Function Click(f As Control, caption As String) As Boolean
        Dim b = f.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = caption)
        If b Is Nothing Then Return False
        b.PerformClick()
        Return True
    End Function

    Private Sub Tick(sender As Object, e As EventArgs) Handles ticker.Tick
        Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not TypeOf f Is Global.FXGEN.frm_Main)
        If dialog Is Nothing OrElse dialog Is answering Then Return
        Dim text = TryCast(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(dialog), String)
        If text Is Nothing AndAlso dialog.Controls.OfType(Of TextBox)().Any() Then text = String.Join(" ", dialog.Controls.OfType(Of Label)().Select(Function(l) l.Text))
        If text IsNot Nothing Then Seen.Add(dialog.Text & ": " & text)
        Dim answer = If(answers.Count > 0, answers.Dequeue(), Function(f) Click(f, "OK") OrElse Click(f, f.Controls.OfType(Of Button)().First().Text))
        ' Answered from the message loop, not inside this tick: Mono fires no tick while one
        ' runs, and an answer may open a further dialog (an overwrite prompt) to answer.
        answering = dialog
        dialog.BeginInvoke(New MethodInvoker(Sub()
                                                 answering = Nothing
                                                 answer(dialog)
                                             End Sub))
    End Sub
End Module
