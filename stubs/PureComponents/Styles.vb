' Stand-in for the appearance types of the commercial PureComponents TreeView control, which
' can't be had here: the style objects and enums the designer code and the colour schema set.
' They only store what is written; the tree does not draw with them.
Namespace PureComponents.TreeView

    Public Enum SelectionMode
        [Single]
        Multiple
    End Enum

    Public Enum BorderStyle
        None
        FixedSingle
    End Enum

    Public Enum FillStyle
        Flat
        LeftToRight
        TopToBottom
    End Enum

    Public Enum LineStyle
        None
        Solid
    End Enum

    Public Enum CheckBoxBorderStyle
        Flat
        RaisedThin
    End Enum

    Public Enum ExpandBoxShape
        Square
    End Enum

    Public Enum UnderlineStyle
        None
        RowMouseOver
    End Enum

    Public Class ContextMenuStrings
        Public Property AddNode As String
        Public Property Collapse As String
        Public Property Copy As String
        Public Property DeleteNode As String
        Public Property EditNode As String
        Public Property Expand As String
        Public Property LoadXml As String
        Public Property MoveBottom As String
        Public Property MoveDown As String
        Public Property MoveLeft As String
        Public Property MoveRight As String
        Public Property MoveTop As String
        Public Property MoveUp As String
        Public Property Paste As String
        Public Property SaveXml As String
    End Class

    Public Class TreeViewStyle
        Public Property AutoCollapse As Boolean
        Public Property FullRowSelect As Boolean
        Public Property HighlightSelectedPath As Boolean
        Public Property ShowLines As Boolean
        Public Property ShowPlusMinus As Boolean
        Public Property ShowSubitemsIndicator As Boolean
        Public Property TrackNodeHover As Boolean
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property FadeColor As Color
        Public Property FlashColor As Color
        Public Property LineColor As Color
        Public Property BorderStyle As BorderStyle
        Public Property FillStyle As FillStyle
        Public Property LineStyle As LineStyle
        Public Property NodeSpaceHorizontal As Integer
        Public Property NodeSpaceVertical As Integer
        Public Property NodeStyle As New NodeStyle
    End Class

    Public Class NodeStyle
        Public Property CheckBoxStyle As New CheckBoxStyle
        Public Property ExpandBoxStyle As New ExpandBoxStyle
        Public Property TooltipStyle As New NodeTooltipStyle
        Public Property Font As Font
        Public Property ForeColor As Color
        Public Property HoverBackColor As Color
        Public Property HoverForeColor As Color
        Public Property SelectedBackColor As Color
        Public Property SelectedBorderColor As Color
        Public Property SelectedForeColor As Color
        Public Property UnderlineColor As Color
        Public Property Parent As NodeStyle
        Public Property SelectedFillStyle As FillStyle
        Public Property UnderlineStyle As UnderlineStyle
    End Class

    Public Class CheckBoxStyle
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property CheckColor As Color
        Public Property HoverBackColor As Color
        Public Property HoverBorderColor As Color
        Public Property HoverCheckColor As Color
        Public Property BorderStyle As CheckBoxBorderStyle
    End Class

    Public Class ExpandBoxStyle
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public Property Shape As ExpandBoxShape
    End Class

    Public Class NodeTooltipStyle
        Public Property BackColor As Color
        Public Property BorderColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
    End Class

End Namespace
