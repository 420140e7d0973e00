' Stand-in for the Windows Forms wrapper of the commercial ActiveX property grid, which can't be
' had here. A scrolling list of rows (caption + editor, indented by nesting) with a help pane.
' Every row editor is a child control named "editor" whose Tag is its PropertyGridItem; each
' editor's own user events (Enter key, focus leave, list pick, check box click, colour pick) call
' CommitEdit, which stores the new value in the item and then raises ValueChanged. Rows are built
' again after model changes on the next message loop turn (or at once by Refresh), never inside
' an editor event, so a ValueChanged handler may clear and refill the grid.
Imports XtremePropertyGrid

Namespace AxXtremePropertyGrid

    Public Class _DPropertyGridEvents_ValueChangedEvent
        Inherits EventArgs
        Public item As PropertyGridItem

        Public Sub New(item As PropertyGridItem)
            Me.item = item
        End Sub
    End Class

    Public Delegate Sub _DPropertyGridEvents_ValueChangedEventHandler(sender As Object, e As _DPropertyGridEvents_ValueChangedEvent)

    Public Class AxPropertyGrid
        Inherits UserControl

        Private Const RowHeight As Integer = 21
        Private ReadOnly list As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Private ReadOnly help As New Label With {.Dock = DockStyle.Bottom, .Height = 48}
        Private dirty, pending, rebuilding As Boolean
        Private lastWidth As Integer

        Public Event ValueChanged As _DPropertyGridEvents_ValueChangedEventHandler
        Public ReadOnly Property Categories As New PropertyGridItems

        Public Property ViewForeColor As Color = SystemColors.WindowText
        Public Property ViewBackColor As Color = SystemColors.Window
        Public Property ViewCategoryForeColor As Color = SystemColors.GrayText
        Public Property LineColor As Color = SystemColors.Control
        Public Property HelpBackColor As Color = SystemColors.Control
        Public Property VisualTheme As Integer

        Public Sub New()
            Categories.Grid = Me
            Controls.Add(list)
            Controls.Add(help)
            AddHandler list.Resize, Sub()
                                        If list.ClientSize.Width <> lastWidth Then Changed()
                                    End Sub
        End Sub

        Public Property HelpVisible As Boolean
            Get
                Return help.Visible
            End Get
            Set(value As Boolean)
                help.Visible = value
            End Set
        End Property

        Public Function AddCategory(caption As String) As PropertyGridItem
            Dim cat As New PropertyGridItem(Me, PropertyItemType.xtpItemTypeCategory, caption, "")
            Categories.List.Add(cat)
            Changed()
            Return cat
        End Function

        ' A String looks for a caption, anything else for an Id; depth first, first match.
        Public Function FindItem(key As Object) As PropertyGridItem
            Return Find(Categories.List, key)
        End Function

        Private Function Find(items As List(Of PropertyGridItem), key As Object) As PropertyGridItem
            For Each it As PropertyGridItem In items
                If If(TypeOf key Is String, it.Caption = CStr(key), it.Id = CInt(key)) Then Return it
                Dim hit As PropertyGridItem = Find(it.Children, key)
                If hit IsNot Nothing Then Return hit
            Next
            Return Nothing
        End Function

        Public Overrides Sub Refresh()
            If dirty Then Rebuild()
            MyBase.Refresh()
        End Sub

        Friend Sub Changed()
            dirty = True
            If Not pending AndAlso IsHandleCreated Then
                pending = True
                BeginInvoke(New MethodInvoker(Sub()
                                                  pending = False
                                                  If dirty Then Rebuild()
                                              End Sub))
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If dirty Then
                dirty = False
                Changed()
            End If
        End Sub

        ' Reads the editor's value as the item kind wants it and, if it differs, stores it in the
        ' item and raises ValueChanged. Exceptions of handlers are logged, as a COM event sink did.
        Public Sub CommitEdit(editor As Control)
            Dim item As PropertyGridItem = TryCast(editor.Tag, PropertyGridItem)
            If rebuilding OrElse item Is Nothing OrElse item.ReadOnly Then Return
            Dim v As Object = EditorValue(editor, item)
            If v Is Nothing Then
                If TypeOf editor Is TextBox Then editor.Text = DisplayText(item)
                Return
            End If
            If Same(v, item.Value) Then Return
            item.SetEditedValue(v)
            Try
                RaiseEvent ValueChanged(Me, New _DPropertyGridEvents_ValueChangedEvent(item))
            Catch ex As Exception
                Console.Error.WriteLine("ValueChanged handler failed: " & ex.ToString())
            End Try
        End Sub

        Private Function EditorValue(editor As Control, item As PropertyGridItem) As Object
            If TypeOf editor Is CheckBox Then Return DirectCast(editor, CheckBox).Checked
            If TypeOf editor Is Button Then Return ColorTranslator.ToOle(editor.BackColor)
            Dim combo As ComboBox = TryCast(editor, ComboBox)
            If item.Kind = PropertyItemType.xtpItemTypeEnum Then
                If combo.SelectedIndex < 0 Then Return Nothing
                Return item.Constraints.List(combo.SelectedIndex).Data
            End If
            Dim text As String = editor.Text
            If combo IsNot Nothing AndAlso combo.DropDownStyle = ComboBoxStyle.DropDownList Then
                If combo.SelectedIndex < 0 Then Return Nothing
                text = CStr(combo.SelectedItem)
            End If
            If item.Kind <> PropertyItemType.xtpItemTypeNumber Then Return text
            Dim d As Double
            If Not Double.TryParse(text, d) AndAlso Not Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return Nothing
            If d = Math.Floor(d) AndAlso Math.Abs(d) < Integer.MaxValue Then Return CInt(d)
            Return d
        End Function

        Private Shared Function Same(a As Object, b As Object) As Boolean
            If a Is Nothing OrElse b Is Nothing OrElse TypeOf a Is String OrElse TypeOf b Is String Then Return CStr(a) = CStr(b)
            Try
                Return Convert.ToDouble(a) = Convert.ToDouble(b)
            Catch
                Return a.Equals(b)
            End Try
        End Function

        Private Shared Function ToColor(v As Object) As Color
            Try
                If TypeOf v Is String Then Return ColorTranslator.FromOle(Convert.ToInt32(CStr(v), 16))
                Return ColorTranslator.FromOle(CInt(v))
            Catch
                Return Color.Black
            End Try
        End Function

        Private Shared Function ConstraintIndex(item As PropertyGridItem) As Integer
            Dim cs As List(Of PropertyGridItemConstraint) = item.Constraints.List
            For i As Integer = 0 To cs.Count - 1
                If If(item.Kind = PropertyItemType.xtpItemTypeEnum, Same(cs(i).Data, item.Value), cs(i).Caption = CStr(item.Value)) Then Return i
            Next
            Return -1
        End Function

        Private Shared Function DisplayText(item As PropertyGridItem) As String
            Select Case item.Kind
                Case PropertyItemType.xtpItemTypeColor
                    Dim c As Color = ToColor(item.Value)
                    Return c.R.ToString("X2") & c.G.ToString("X2") & c.B.ToString("X2")
                Case PropertyItemType.xtpItemTypeEnum
                    Dim i As Integer = ConstraintIndex(item)
                    If i >= 0 Then Return item.Constraints.List(i).Caption
            End Select
            Return CStr(item.Value)
        End Function

        Private Sub Rebuild()
            dirty = False
            rebuilding = True
            Dim scroll As Point = list.AutoScrollPosition
            list.SuspendLayout()
            list.AutoScrollPosition = Point.Empty
            Do While list.Controls.Count > 0
                list.Controls(0).Dispose()
            Loop
            list.BackColor = ViewBackColor
            help.BackColor = HelpBackColor
            help.ForeColor = ViewForeColor
            lastWidth = list.ClientSize.Width
            Dim y As Integer = 0
            For Each cat As PropertyGridItem In Categories.List
                AddRows(cat, 0, y)
            Next
            list.ResumeLayout()
            list.AutoScrollPosition = New Point(-scroll.X, -scroll.Y)
            rebuilding = False
        End Sub

        Private Sub AddRows(item As PropertyGridItem, depth As Integer, ByRef y As Integer)
            Dim w As Integer = Math.Max(lastWidth, 160)
            Dim isCategory As Boolean = item.Kind = PropertyItemType.xtpItemTypeCategory
            Dim indent As Integer = depth * 12
            Dim cap As New Label With {.Name = "caption", .Tag = item, .AutoSize = False, .AutoEllipsis = True,
                .TextAlign = ContentAlignment.MiddleLeft, .ForeColor = ViewForeColor,
                .Text = If(item.Children.Count = 0, "   ", If(item.Expanded, "- ", "+ ")) & item.Caption}
            cap.SetBounds(indent, y, If(isCategory, w, w \ 2) - indent, RowHeight - 1)
            If isCategory Then
                cap.Font = New Font(Font, FontStyle.Bold)
                cap.ForeColor = ViewCategoryForeColor
            End If
            AddHandler cap.Click, AddressOf CaptionClick
            list.Controls.Add(cap)
            If Not isCategory Then
                Dim editor As Control = MakeEditor(item)
                editor.Name = "editor"
                editor.Tag = item
                editor.SetBounds(w \ 2, y, w - w \ 2, RowHeight - 1)
                AddHandler editor.Enter, Sub() ShowHelp(item)
                list.Controls.Add(editor)
            End If
            y += RowHeight
            If item.Expanded Then
                For Each child As PropertyGridItem In item.Children
                    AddRows(child, depth + 1, y)
                Next
            End If
        End Sub

        Private Function MakeEditor(item As PropertyGridItem) As Control
            Dim mask As Char = If(item.PasswordMask, "*"c, Nothing)
            If item.ReadOnly Then Return New TextBox With {.ReadOnly = True, .Text = DisplayText(item), .PasswordChar = mask}
            Select Case item.Kind
                Case PropertyItemType.xtpItemTypeBoolean
                    Dim check As New CheckBox With {.Checked = CBool(If(item.Value, False)), .BackColor = ViewBackColor}
                    AddHandler check.Click, Sub() CommitEdit(check)
                    Return check
                Case PropertyItemType.xtpItemTypeColor
                    Dim button As New Button With {.BackColor = ToColor(item.Value), .Text = DisplayText(item)}
                    button.ForeColor = If(button.BackColor.GetBrightness() < 0.5, Color.White, Color.Black)
                    AddHandler button.Click, Sub() PickColor(button)
                    Return button
            End Select
            If item.Kind = PropertyItemType.xtpItemTypeEnum OrElse item.Constraints.List.Count > 0 Then
                Dim editable As Boolean = (item.Flags And PropertyItemFlags.xtpFlagEditable) <> 0 AndAlso item.Kind <> PropertyItemType.xtpItemTypeEnum
                Dim combo As New ComboBox With {.DropDownStyle = If(editable, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)}
                For Each c As PropertyGridItemConstraint In item.Constraints.List
                    combo.Items.Add(c.Caption)
                Next
                combo.SelectedIndex = ConstraintIndex(item)
                If editable AndAlso combo.SelectedIndex < 0 Then combo.Text = CStr(item.Value)
                AddHandler combo.SelectionChangeCommitted, Sub()
                                                               If editable Then combo.Text = CStr(combo.SelectedItem)
                                                               CommitEdit(combo)
                                                           End Sub
                If editable Then AddTextCommit(combo)
                Return combo
            End If
            Dim box As New TextBox With {.Text = DisplayText(item), .PasswordChar = mask}
            AddTextCommit(box)
            Return box
        End Function

        Private Sub AddTextCommit(editor As Control)
            AddHandler editor.Leave, Sub() CommitEdit(editor)
            AddHandler editor.KeyDown, Sub(s As Object, e As KeyEventArgs)
                                           If e.KeyCode = Keys.Enter Then CommitEdit(editor)
                                       End Sub
        End Sub

        Private Sub PickColor(button As Button)
            Using dialog As New ColorDialog With {.Color = button.BackColor, .FullOpen = True}
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
                button.BackColor = dialog.Color
            End Using
            CommitEdit(button)
        End Sub

        Private Sub CaptionClick(sender As Object, e As EventArgs)
            Dim item As PropertyGridItem = DirectCast(DirectCast(sender, Label).Tag, PropertyGridItem)
            ShowHelp(item)
            If item.Children.Count > 0 Then item.Expanded = Not item.Expanded
        End Sub

        Private Sub ShowHelp(item As PropertyGridItem)
            help.Text = item.Caption & vbCrLf & item.Description
        End Sub
    End Class

End Namespace
