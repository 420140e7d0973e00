' Stand-in for the shared types of the commercial Infragistics.Win library (Appearance, value
' lists and the common enums), which can't be had here. Only what FXGEN calls; appearance
' members are plain properties.
Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum TextTrimming
        [Default]
        EllipsisCharacter
    End Enum

    Public Class FontData
        Public Property Name As String
        Public Property Bold As DefaultableBoolean
    End Class

    Public Class Appearance
        Public ReadOnly Property FontData As New FontData
        Public Property BorderColor As Drawing.Color
        Public Property ForeColor As Drawing.Color
        ' An Object: callers hand in a Bitmap or an icon key.
        Public Property Image As Object
        Public Property TextTrimming As TextTrimming
    End Class

    Public Class ValueListItem
        Public Property DisplayText As String
    End Class

    Public Class ValueList
        Public ReadOnly Property ValueListItems As New List(Of ValueListItem)
    End Class

End Namespace
