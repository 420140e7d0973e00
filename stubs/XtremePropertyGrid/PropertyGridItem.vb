' Stand-in for the item model of the commercial ActiveX property grid, which can't be had here:
' categories and items (one type), their constraint lists and the item kinds and flags FXGEN uses.
' Every change that affects what is shown asks the owning grid for a (deferred) repaint.
Namespace XtremePropertyGrid

    Public Enum PropertyItemType
        xtpItemTypeText = 0
        xtpItemTypeNumber = 1
        xtpItemTypeBoolean = 2
        xtpItemTypeColor = 3
        xtpItemTypeEnum = 4
        xtpItemTypeCategory = 5
        PropertyItemString = xtpItemTypeText
        PropertyItemNumber = xtpItemTypeNumber
        PropertyItemColor = xtpItemTypeColor
    End Enum

    <Flags>
    Public Enum PropertyItemFlags
        xtpFlagHasComboButton = 1
        xtpFlagEditable = 2
    End Enum

    Public Class PropertyGridItemConstraint
        Public Caption As String
        Public Data As Object
    End Class

    Public Class PropertyGridItemConstraints
        Friend ReadOnly List As New List(Of PropertyGridItemConstraint)
        Friend Owner As PropertyGridItem

        Public Sub Add(caption As Object, data As Object)
            List.Add(New PropertyGridItemConstraint With {.Caption = CStr(caption), .Data = data})
            Owner.Changed()
        End Sub
    End Class

    ' The top-level categories of a grid, 1-based in the order they were added.
    Public Class PropertyGridItems
        Friend ReadOnly List As New List(Of PropertyGridItem)
        Friend Grid As AxXtremePropertyGrid.AxPropertyGrid

        Default Public ReadOnly Property Item(index As Integer) As PropertyGridItem
            Get
                Return List(index - 1)
            End Get
        End Property

        Public Sub Clear()
            List.Clear()
            Grid.Changed()
        End Sub
    End Class

    Public Class PropertyGridItem
        Friend Grid As AxXtremePropertyGrid.AxPropertyGrid
        Friend ReadOnly Children As New List(Of PropertyGridItem)
        Friend ReadOnly Kind As PropertyItemType
        Private ReadOnly mCaption As String
        Private mValue As Object
        Private mReadOnly As Boolean
        Private mExpanded As Boolean
        Private mFlags As PropertyItemFlags

        Public Property Tag As Object
        Public Property Description As String
        Public Property Id As Integer
        Public Property PasswordMask As Boolean
        Public ReadOnly Property Constraints As New PropertyGridItemConstraints

        Friend Sub New(grid As AxXtremePropertyGrid.AxPropertyGrid, kind As PropertyItemType, caption As String, value As Object)
            Me.Grid = grid
            Me.Kind = kind
            mCaption = caption
            mValue = value
            Constraints.Owner = Me
        End Sub

        Public Function AddChildItem(type As PropertyItemType, caption As String, value As Object) As PropertyGridItem
            Dim child As New PropertyGridItem(Grid, type, caption, value)
            Children.Add(child)
            Changed()
            Return child
        End Function

        Public ReadOnly Property Caption As String
            Get
                Return mCaption
            End Get
        End Property

        ' Setting it in code only repaints; the grid raises ValueChanged for user edits alone.
        Public Property Value As Object
            Get
                Return mValue
            End Get
            Set(value As Object)
                mValue = value
                Changed()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return mReadOnly
            End Get
            Set(value As Boolean)
                mReadOnly = value
                Changed()
            End Set
        End Property

        Public Property Expanded As Boolean
            Get
                Return mExpanded
            End Get
            Set(value As Boolean)
                mExpanded = value
                Changed()
            End Set
        End Property

        Public Property Flags As PropertyItemFlags
            Get
                Return mFlags
            End Get
            Set(value As PropertyItemFlags)
                mFlags = value
                Changed()
            End Set
        End Property

        ' Used by the grid when the user commits an edit: the row already shows the new value.
        Friend Sub SetEditedValue(value As Object)
            mValue = value
        End Sub

        Friend Sub Changed()
            If Grid IsNot Nothing Then Grid.Changed()
        End Sub
    End Class

End Namespace
