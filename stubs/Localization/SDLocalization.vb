' Stand-in for the program maker's localization library, which can't be had here: message texts
' and icon sets, read from data files in the program's folder.
'   resources/languages/<messageFileName>.<language>.txt   one "key=text" a line, UTF-8
'   resources/icons/<CurrentIconSet>/<name>.png
Imports System.Collections.Generic
Imports System.IO

Namespace Localization.SDLocalization

    Public Class MsgTexts
        Private ReadOnly texts As New Dictionary(Of String, String)

        ' Names the message file; language() reads it.
        Public Property messageFileName As String = ""

        ' Loads the texts of a language over the ones loaded so far. An empty code or a missing
        ' file keeps what was there.
        Public Sub language(ByVal code As String)
            If String.IsNullOrEmpty(code) Then Return
            Dim file As String = Path.Combine(Application.StartupPath, "resources", "languages", messageFileName & "." & code & ".txt")
            If Not IO.File.Exists(file) Then Return
            For Each line As String In IO.File.ReadAllLines(file)
                Dim i As Integer = line.IndexOf("="c)
                If i > 0 Then texts(line.Substring(0, i)) = line.Substring(i + 1)
            Next
        End Sub

        ' The text of a key; a key without text comes back as it is.
        Public Function getMessage(ByVal key As String) As String
            Dim text As String = Nothing
            If texts.TryGetValue(key, text) Then Return text
            Return key
        End Function
    End Class

    Public Class IconSet
        ' The folder under resources/icons that getBitmap reads.
        Public Property CurrentIconSet As String = ""

        ' The icon of that name in the current set, or Nothing when the set has none. The file is
        ' read into memory, so it stays unlocked.
        Public Function getBitmap(ByVal name As String) As Bitmap
            Dim file As String = Path.Combine(Application.StartupPath, "resources", "icons", CurrentIconSet, name & ".png")
            If Not IO.File.Exists(file) Then Return Nothing
            Using stream As New MemoryStream(IO.File.ReadAllBytes(file)), picture As Image = Image.FromStream(stream)
                Return New Bitmap(picture)
            End Using
        End Function
    End Class

End Namespace
