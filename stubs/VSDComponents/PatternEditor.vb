' Stand-in for the pattern editor of the VSDComponents library, which can't be had here. A plain
' window titled "Pattern Editor" that edits the dots of one pattern of a VSDSupport pattern
' library in place: a click on the square adds a dot with the chosen particle (x and y from -1 to
' 1, y up), the list removes one. The library is used late bound, so this needs no VSDSupport
' reference.
Namespace VSDComponents

    Public Class PatternEditor
        Private particles As ArrayList
        Private library As Object
        Private patternName As String

        Public Sub SetParticles(particlesArray As ArrayList)
            particles = particlesArray
        End Sub

        Public Sub SetPatternLibrary(patternLibrary As Object)
            library = patternLibrary
        End Sub

        Public Sub SetPatternToEdit(name As String)
            patternName = name
        End Sub

        Public Sub Run(modal As Boolean)
            Dim pattern As Object = If(library Is Nothing, Nothing, library.GetPattern(patternName))
            Dim form As New PatternEditorForm(pattern, particles)
            If modal Then form.ShowDialog() Else form.Show()
        End Sub
    End Class

    Friend Class PatternEditorForm
        Inherits Form

        Private ReadOnly pattern As Object
        Private ReadOnly dots As Object
        Private ReadOnly canvas As New Panel With {.Location = New Point(8, 32), .Size = New Size(300, 300), .BackColor = Color.Black}
        Private ReadOnly particle As New ComboBox With {.Location = New Point(316, 32), .Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly dotList As New ListBox With {.Location = New Point(316, 64), .Size = New Size(200, 238)}
        Private ReadOnly info As New Label With {.Location = New Point(8, 8), .AutoSize = True}

        Public Sub New(pattern As Object, particles As ArrayList)
            Me.pattern = pattern
            If pattern IsNot Nothing Then dots = pattern.Dots
            Text = "Pattern Editor"
            ClientSize = New Size(524, 340)
            FormBorderStyle = FormBorderStyle.FixedDialog
            Dim remove As New Button With {.Location = New Point(316, 308), .Width = 200, .Text = "Remove dot"}
            If particles IsNot Nothing Then
                For Each p As Object In particles
                    particle.Items.Add(CStr(p))
                Next
            End If
            If particle.Items.Count > 0 Then particle.SelectedIndex = 0
            Controls.AddRange(New Control() {info, canvas, particle, dotList, remove})
            AddHandler canvas.Paint, AddressOf PaintDots
            AddHandler canvas.MouseClick, AddressOf AddDot
            AddHandler dotList.SelectedIndexChanged, Sub() canvas.Invalidate()
            AddHandler remove.Click, AddressOf RemoveDot
            ListDots()
        End Sub

        Private Sub ListDots()
            dotList.Items.Clear()
            If dots Is Nothing Then
                info.Text = "No pattern to edit"
            Else
                info.Text = "Pattern " & CStr(pattern.Name) & ": " & CStr(pattern.GetDotCount()) & " dots"
                For Each d As Object In dots
                    dotList.Items.Add(String.Format("{0} ({1:0.00}, {2:0.00})", d.particleName, d.x, d.y))
                Next
            End If
            canvas.Invalidate()
        End Sub

        Private Sub AddDot(sender As Object, e As MouseEventArgs)
            If dots Is Nothing Then Return
            Dim d As Object = Activator.CreateInstance(dots.GetType().GetGenericArguments()(0))
            d.x = CSng(e.X / canvas.Width * 2 - 1)
            d.y = CSng(1 - e.Y / canvas.Height * 2)
            d.particleName = CStr(particle.SelectedItem)
            dots.Add(d)
            ListDots()
        End Sub

        Private Sub RemoveDot(sender As Object, e As EventArgs)
            If dots Is Nothing OrElse dotList.SelectedIndex < 0 Then Return
            dots.RemoveAt(dotList.SelectedIndex)
            ListDots()
        End Sub

        Private Sub PaintDots(sender As Object, e As PaintEventArgs)
            If dots Is Nothing Then Return
            Dim i As Integer = 0
            For Each d As Object In dots
                Dim x As Single = (CSng(d.x) + 1) / 2 * canvas.Width
                Dim y As Single = (1 - CSng(d.y)) / 2 * canvas.Height
                e.Graphics.FillEllipse(If(i = dotList.SelectedIndex, Brushes.Red, Brushes.White), x - 3, y - 3, 6, 6)
                i += 1
            Next
        End Sub
    End Class

End Namespace
