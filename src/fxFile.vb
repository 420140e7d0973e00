' Wraps a .fx file path and saves or loads effects through currentLibrary, using either a given
' description or the main form's library tree selection.
Imports VSDSupport

Public Class fxFile
    Dim v_fxFileName As String

    Property filename() As String
        Get
            Return v_fxFileName
        End Get
        Set(ByVal Value As String)
            v_fxFileName = Value
        End Set
    End Property

    Function save() As Object
        Dim e As New EffectDescription
        e.name = frmMain.Library_tree.SelectedNode.Text
        ' Requires a selected node that has a parent; type is 1 under the EFFECTS node and 2
        ' otherwise.
        If frmMain.Library_tree.SelectedNode.Parent.Key = "EFFECTS" Then
            e.type = 1
        Else
            e.type = 2
        End If
        currentLibrary.SaveEffect(e, v_fxFileName)
    End Function
    Function save(ByVal eD As EffectDescription) As Object
        currentLibrary.SaveEffect(eD, v_fxFileName)

    End Function
    Function load() As Object
        currentLibrary.LoadEffect(v_fxFileName)
    End Function
End Class
