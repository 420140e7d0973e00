' Keeps a list of up to eight distinct strings, dropping the oldest when full. It saves the list
' to a binary file as a 16-bit count followed by length-prefixed strings. load reads that format
' back through addItem, so the duplicate check and size limit still apply.
Imports System
Imports System.IO
Imports System.Collections

Public Class MRU
    Public Property items() As System.Collections.ArrayList
        Get
            Return v_items
        End Get
        Set(ByVal Value As System.Collections.ArrayList)
            v_items = Value
        End Set
    End Property
    Dim v_items As New ArrayList
    Sub New()

    End Sub
    Public Sub addItem(ByVal item As String)
        Dim ii As Integer
        For ii = 0 To items.Count - 1
            ' A string already present is ignored and keeps its old position.
            If items(ii) = item Then Exit Sub
        Next
        ' With eight items held, index 0, the earliest added, is removed before the new one is
        ' appended.
        If items.Count > 7 Then
            items.RemoveAt(0)
        End If
        items.Add(item)
    End Sub
    Public Function save(ByVal path As String) As Boolean
        Dim fs As System.IO.FileStream = New System.IO.FileStream(path, System.IO.FileMode.Create)
        Dim wr As System.IO.BinaryWriter = New System.IO.BinaryWriter(fs)
        ' The count is written as Int16 to match ReadInt16 in load.
        Dim cnt As Short = items.Count
        wr.Write(cnt)
        Dim ii As Integer
        For ii = 0 To cnt - 1
            Dim st As String = items(ii)
            wr.Write(st)
        Next
        fs.Close()
        save = True
    End Function
    Public Function load(ByVal path As String) As Boolean
        Try
            Using fs As System.IO.FileStream = New System.IO.FileStream(path, System.IO.FileMode.Open)
                Dim reader As System.IO.BinaryReader = New System.IO.BinaryReader(fs)
                Dim cnt As Short = reader.ReadInt16()
                For i As Short = 0 To cnt - 1
                    Dim st As String
                    st = reader.ReadString()
                    ' Entries that no longer name an existing file are skipped.
                    If System.IO.File.Exists(st) Then
                        addItem(st)
                    End If
                Next
            End Using
            load = True
        Catch
            load = False
        End Try
    End Function

    Public Sub list()
        Dim ii As Integer
        For ii = 0 To items.Count - 1

        Next
    End Sub
End Class
