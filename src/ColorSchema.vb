' Keeps a named set of colors and integer style values, saves them to and loads them from a binary
' file, and pushes them onto the main form's trees, property grids and toolbar manager.
' ColorSchema holds two lists, one of ColorSetting and one of StyleSetting, both filled through
' addColor and addStyle and searched by name. saveSchema and loadSchema must agree byte for byte
' on the layout, since the file carries no markers. applyschema in the module reads entries by
' fixed names, so a schema has to hold every one of those names before it is applied.
Imports System.IO
Public Class ColorSchema
    Private v_name As String
    ''' <summary>
    ''' ColorSetting entries kept in insertion order; the indexer and the integer getcolor use these
    ''' positions, while the name lookup returns the first matching entry.
    ''' </summary>
    Private v_colors As New ArrayList
    Private v_flags As New ArrayList

    Public Property name() As String
        Get
            Return v_name
        End Get
        Set(ByVal Value As String)
            v_name = Value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer, so schema(0) reads the first added color. An index outside 0 to Count-1
    ''' makes ArrayList throw ArgumentOutOfRangeException.
    ''' </summary>
    Default Public Property color(ByVal index As Integer) As ColorSetting
        Get
            Return v_colors.Item(index)
        End Get
        Set(ByVal Value As ColorSetting)
            v_colors.Item(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Linear scan from the start of the list, so if a name was added twice the earlier entry
    ''' always wins. Returns Nothing when no entry matches.
    ''' </summary>
    Public Function getcolor(ByVal name As String) As ColorSetting
        For i As Integer = 0 To v_colors.Count - 1
            If v_colors.Item(i).name = name Then
                Return v_colors.Item(i)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Positional lookup; the result is the same as the default indexer.
    ''' </summary>
    Public Function getcolor(ByVal index As Integer) As ColorSetting
        Return v_colors.Item(index)
    End Function

    Property style(ByVal index As Integer) As StyleSetting
        Get
            Return v_flags.Item(index)
        End Get
        Set(ByVal Value As StyleSetting)
            v_flags.Item(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Same first-match scan over the style list. When no name matches, the loop ends and the
    ''' function falls off its end, which returns Nothing.
    ''' </summary>
    Public Function getStyle(ByVal name As String) As StyleSetting
        For i As Integer = 0 To v_flags.Count - 1
            If v_flags.Item(i).name = name Then
                Return v_flags.Item(i)
            End If
        Next
    End Function

    ''' <summary>
    ''' Appends without checking the name, so a later style with an existing name is hidden from
    ''' getStyle.
    ''' </summary>
    Public Sub addStyle(ByVal style As StyleSetting)
        v_flags.Add(style)
    End Sub

    ''' <summary>
    ''' Appends without checking the name; a duplicate name is hidden from getcolor by the earlier
    ''' entry.
    ''' </summary>
    Public Sub addColor(ByVal color As ColorSetting)
        v_colors.Add(color)
    End Sub

    ''' <summary>
    ''' Layout: Int16 color count, then per color a length-prefixed string and three bytes R, G, B;
    ''' then Int16 style count, then per style a length-prefixed string and an Int32. Example: one
    ''' color named "A" plus one style named "B" gives 2 + (2+3) + 2 + (2+4) = 15 bytes.
    ''' </summary>
    Public Sub saveSchema(ByVal path As String)
        Dim _file As New FileStream(path, FileMode.Create)
        Dim binWriter As New BinaryWriter(_file)

        ' Count goes to the file as a 16-bit signed value, because loadSchema reads it back with
        ' ReadInt16.
        Dim count As Short = v_colors.Count
        binWriter.Write(count)
        For i As Integer = 0 To count - 1
            Dim c As New ColorSetting
            c = v_colors.Item(i)
            ' BinaryWriter writes the string with a length prefix, which ReadString on load relies
            ' on.
            binWriter.Write(c.name)
            ' Only red, green and blue are stored, so the alpha channel is not kept.
            binWriter.Write(c.color.R)
            binWriter.Write(c.color.G)
            binWriter.Write(c.color.B)
        Next
        count = v_flags.Count
        binWriter.Write(count)
        For i As Integer = 0 To count - 1
            Dim c As New StyleSetting
            c = v_flags.Item(i)
            binWriter.Write(c.name)
            ' flag is an Integer, so this writes four bytes, matching ReadInt32 on load.
            binWriter.Write(c.flag)
        Next
        _file.Close()
    End Sub
    ''' <summary>
    ''' Reads fields in the exact order saveSchema wrote them. Entries are appended to the current
    ''' lists rather than replacing them, so loading into a filled schema leaves the older entries
    ''' first, and they win name lookups.
    ''' </summary>
    Public Sub loadSchema(ByVal path As String)
        Using _file As New FileStream(path, FileMode.Open)
            Dim binReader As New BinaryReader(_file)
            Dim count As Int16 = binReader.ReadInt16
            ' With a count of zero the range 0 To -1 is empty and no color is read.
            For i As Int16 = 0 To count - 1
                Dim c As New ColorSetting
                c.name = binReader.ReadString()
                Dim R As Byte = binReader.ReadByte
                Dim G As Byte = binReader.ReadByte
                Dim B As Byte = binReader.ReadByte
                ' The three-argument FromArgb gives alpha 255, so every loaded color is fully
                ' opaque.
                c.color = System.Drawing.Color.FromArgb(R, G, B)
                addColor(c)
            Next
            count = binReader.ReadInt16
            For i As Int16 = 0 To count - 1
                Dim c As New StyleSetting
                c.name = binReader.ReadString
                c.flag = binReader.ReadInt32
                addStyle(c)
            Next

        End Using
    End Sub


End Class
''' <summary>
''' Copies schema values onto the controls of globals.frmMain. Each value is looked up by name and
''' set on each of the matching controls.
''' </summary>
Module colorSchemaManager
    ''' <summary>
    ''' Each getcolor or getStyle call rescans the lists. If any name used here is missing, the
    ''' lookup gives Nothing and reading .color or .flag on it throws NullReferenceException, so the
    ''' control settings made before that line stay applied and the rest are skipped.
    ''' </summary>
    Public Sub applyschema(ByVal cs As ColorSchema)
        globals.frmMain.Components_Tree.BackColor = cs.getcolor("TreeViewBackColor").color
        globals.frmMain.Layers_Tree.BackColor = cs.getcolor("TreeViewBackColor").color
        globals.frmMain.Library_tree.BackColor = cs.getcolor("TreeViewBackColor").color
        globals.frmMain.Components_Tree.Style.BackColor = cs.getcolor("TreeViewBackColor").color
        globals.frmMain.Layers_Tree.Style.BackColor = cs.getcolor("TreeViewBackColor").color
        globals.frmMain.Library_tree.Style.BackColor = cs.getcolor("TreeViewBackColor").color
        globals.frmMain.Components_Tree.Style.FadeColor = cs.getcolor("TreeViewBackColor2").color
        globals.frmMain.Layers_Tree.Style.FadeColor = cs.getcolor("TreeViewBackColor2").color
        globals.frmMain.Library_tree.Style.FadeColor = cs.getcolor("TreeViewBackColor2").color
        globals.frmMain.Components_Tree.Style.BorderColor = cs.getcolor("TreeViewBordercolor").color
        globals.frmMain.Layers_Tree.Style.BorderColor = cs.getcolor("TreeViewBordercolor").color
        globals.frmMain.Library_tree.Style.BorderColor = cs.getcolor("TreeViewBordercolor").color
        globals.frmMain.Components_Tree.Style.LineColor = cs.getcolor("TreeViewLineColor").color
        globals.frmMain.Layers_Tree.Style.LineColor = cs.getcolor("TreeViewLineColor").color
        globals.frmMain.Library_tree.Style.LineColor = cs.getcolor("TreeViewLineColor").color
        globals.frmMain.Components_Tree.Style.NodeStyle.ForeColor = cs.getcolor("TreeViewNodeForeColor").color
        globals.frmMain.Layers_Tree.Style.NodeStyle.ForeColor = cs.getcolor("TreeViewNodeForeColor").color
        globals.frmMain.Library_tree.Style.NodeStyle.ForeColor = cs.getcolor("TreeViewNodeForeColor").color
        globals.frmMain.Components_Tree.Style.NodeStyle.ExpandBoxStyle.BackColor = cs.getcolor("TreeViewNodeExBackColor").color
        globals.frmMain.Layers_Tree.Style.NodeStyle.ExpandBoxStyle.BackColor = cs.getcolor("TreeViewNodeExBackColor").color
        globals.frmMain.Library_tree.Style.NodeStyle.ExpandBoxStyle.BackColor = cs.getcolor("TreeViewNodeExBackColor").color
        globals.frmMain.Components_Tree.Style.NodeStyle.ExpandBoxStyle.ForeColor = cs.getcolor("TreeViewNodeExpForeColor").color
        globals.frmMain.Layers_Tree.Style.NodeStyle.ExpandBoxStyle.ForeColor = cs.getcolor("TreeViewNodeExpForeColor").color
        globals.frmMain.Library_tree.Style.NodeStyle.ExpandBoxStyle.ForeColor = cs.getcolor("TreeViewNodeExpForeColor").color
        globals.frmMain.Components_Tree.Style.NodeStyle.ExpandBoxStyle.BorderColor = cs.getcolor("TreeViewNodeExpBorderColor").color
        globals.frmMain.Layers_Tree.Style.NodeStyle.ExpandBoxStyle.BorderColor = cs.getcolor("TreeViewNodeExpBorderColor").color
        globals.frmMain.Library_tree.Style.NodeStyle.ExpandBoxStyle.BorderColor = cs.getcolor("TreeViewNodeExpBorderColor").color
        globals.frmMain.PropertyGrid.propertyGrid.ViewForeColor = cs.getcolor("PIForeColor").color
        globals.frmMain.TestingParameters.propertyGrid.ViewForeColor = cs.getcolor("PIForeColor").color
        globals.frmMain.PropertyGrid.propertyGrid.ViewBackColor = cs.getcolor("PIBackColor").color
        globals.frmMain.TestingParameters.propertyGrid.ViewBackColor = cs.getcolor("PIBackColor").color
        globals.frmMain.PropertyGrid.propertyGrid.BackColor = cs.getcolor("PIBackColor").color
        globals.frmMain.TestingParameters.propertyGrid.BackColor = cs.getcolor("PIBackColor").color
        globals.frmMain.PropertyGrid.propertyGrid.ViewCategoryForeColor = cs.getcolor("PICategoryLineColor").color
        globals.frmMain.TestingParameters.propertyGrid.ViewCategoryForeColor = cs.getcolor("PICategoryLineColor").color
        globals.frmMain.PropertyGrid.propertyGrid.LineColor = cs.getcolor("PILineColor").color
        globals.frmMain.TestingParameters.propertyGrid.LineColor = cs.getcolor("PILineColor").color
        globals.frmMain.PropertyGrid.propertyGrid.HelpBackColor = cs.getcolor("PIHelpBackColor").color
        globals.frmMain.TestingParameters.propertyGrid.HelpBackColor = cs.getcolor("PIHelpBackColor").color
        ' Style values are stored as plain integers and are converted implicitly to each target
        ' property's own type.
        globals.frmMain.Components_Tree.Style.FillStyle = cs.getStyle("TreeViewBackStyle").flag
        globals.frmMain.Layers_Tree.Style.FillStyle = cs.getStyle("TreeViewBackStyle").flag
        globals.frmMain.Library_tree.Style.FillStyle = cs.getStyle("TreeViewBackStyle").flag
        globals.frmMain.Components_Tree.Style.BorderStyle = cs.getStyle("TreeViewBorderStyle").flag
        globals.frmMain.Layers_Tree.Style.BorderStyle = cs.getStyle("TreeViewBorderStyle").flag
        globals.frmMain.Library_tree.Style.BorderStyle = cs.getStyle("TreeViewBorderStyle").flag
        globals.frmMain.Components_Tree.Style.LineStyle = cs.getStyle("TreeViewLineStyle").flag
        globals.frmMain.Layers_Tree.Style.LineStyle = cs.getStyle("TreeViewLineStyle").flag
        globals.frmMain.Library_tree.Style.LineStyle = cs.getStyle("TreeViewLineStyle").flag
        globals.frmMain.Components_Tree.Style.NodeSpaceHorizontal = cs.getStyle("TreeViewNodeHDistance").flag
        globals.frmMain.Layers_Tree.Style.NodeSpaceHorizontal = cs.getStyle("TreeViewNodeHDistance").flag
        globals.frmMain.Library_tree.Style.NodeSpaceHorizontal = cs.getStyle("TreeViewNodeHDistance").flag
        globals.frmMain.Components_Tree.Style.NodeSpaceVertical = cs.getStyle("TreeViewNodeVDistance").flag
        globals.frmMain.Layers_Tree.Style.NodeSpaceVertical = cs.getStyle("TreeViewNodeVDistance").flag
        globals.frmMain.Library_tree.Style.NodeSpaceVertical = cs.getStyle("TreeViewNodeVDistance").flag
        globals.frmMain.Components_Tree.Style.ShowSubitemsIndicator = cs.getStyle("TreeViewSubItemIndicator").flag
        globals.frmMain.Layers_Tree.Style.ShowSubitemsIndicator = cs.getStyle("TreeViewSubItemIndicator").flag
        globals.frmMain.Library_tree.Style.ShowSubitemsIndicator = cs.getStyle("TreeViewSubItemIndicator").flag
        globals.frmMain.PropertyGrid.propertyGrid.VisualTheme = cs.getStyle("PIPreDefinedVisualThemes").flag
        globals.frmMain.TestingParameters.propertyGrid.VisualTheme = cs.getStyle("PIPreDefinedVisualThemes").flag
        globals.frmMain.PropertyGrid.propertyGrid.HelpVisible = cs.getStyle("PIHelpVisible").flag
        globals.frmMain.TestingParameters.propertyGrid.HelpVisible = cs.getStyle("PIHelpVisible").flag
        globals.frmMain.UltraToolbarsManager1.Style = cs.getStyle("PIToolBarStyle").flag
    End Sub

End Module

''' <summary>
''' A name paired with a System.Drawing Color. On save only its R, G and B bytes are written.
''' </summary>
Public Class ColorSetting
    Private v_name As String
    Private v_color As Color

    Public Property name() As String
        Get
            Return v_name
        End Get
        Set(ByVal Value As String)
            v_name = Value
        End Set
    End Property

    Public Property color() As Color
        Get
            Return v_color
        End Get
        Set(ByVal Value As Color)
            v_color = Value
        End Set
    End Property

End Class

''' <summary>
''' A name paired with an integer value that applyschema assigns to style properties on the form.
''' </summary>
Public Class StyleSetting
    Private v_name As String
    Private v_flag As Integer
    Public Property name() As String
        Get
            Return v_name
        End Get
        Set(ByVal Value As String)
            v_name = Value
        End Set
    End Property

    Public Property flag() As Integer
        Get
            Return v_flag
        End Get
        Set(ByVal Value As Integer)
            v_flag = Value
        End Set
    End Property
End Class
