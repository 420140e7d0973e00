''' <summary>
''' Holds the testing settings that the preview and the producer read (a caliber, a duration and a
''' list of colour values) and shows them in a property grid. PropertyTag is the object hung on each
''' grid item's Tag to say which setting that item edits. initColors must run first, because the
''' colour indexer and the load methods only overwrite existing slots. attachToEffect and
''' attachToPattern write the settings into the current element's information values under
''' TestingCaliber, TestingDuration and the ColorN keys. getFromEffect and getFromPattern read those
''' values back and supply defaults for empty ones.
''' </summary>
Public Class PropertyTag
    Public Enum propertyType
        LibraryValue
        LayerValue
        DetailsValue
        TestingValue
        EffectValue
    End Enum
    ''' <summary>
    ''' List never sets v_type, so tags made there keep the enum's first member, LibraryValue.
    ''' </summary>
    Private v_type As propertyType
    Private v_layerID As Integer
    Private v_Prop As String
    Private v_expanded As Boolean
    Private v_additionalInfo As String

    Public Property additionalInfo() As String
        Get
            Return v_additionalInfo
        End Get
        Set(ByVal Value As String)
            v_additionalInfo = Value
        End Set
    End Property

    Public Property type() As propertyType
        Get
            Return v_type
        End Get
        Set(ByVal Value As propertyType)
            v_type = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes and returns Object but stores an Integer: the setter's CInt throws on a value that
    ''' cannot convert, and the getter returns a boxed Integer.
    ''' </summary>
    Public Property LayerID() As Object
        Get
            Return v_layerID
        End Get
        Set(ByVal Value As Object)
            v_layerID = CInt(Value)
        End Set
    End Property

    Public Property prop() As String
        Get
            Return v_Prop
        End Get
        Set(ByVal Value As String)
            v_Prop = Value
        End Set
    End Property

    Public Property expanded() As Boolean
        Get
            Return v_expanded
        End Get
        Set(ByVal Value As Boolean)
            v_expanded = Value
        End Set
    End Property
End Class
Public Class TestingParameters
    Private v_colors As New ArrayList

    ''' <summary>
    ''' This is the default property, so an instance can be indexed directly; ArrayList.Item throws
    ''' for any index at or past the current count.
    ''' </summary>
    Default Public Property color(ByVal index As Integer) As Object
        Get
            Return v_colors.Item(index)
        End Get
        Set(ByVal Value As Object)
            v_colors.Item(index) = Value
        End Set
    End Property

    Private v_caliber As Integer
    Public Property Caliber() As Integer
        Get
            Return v_caliber
        End Get
        Set(ByVal Value As Integer)
            v_caliber = Value
        End Set
    End Property

    Private v_duration As Integer
    Public Property duration() As Integer
        Get
            Return v_duration
        End Get
        Set(ByVal Value As Integer)
            v_duration = Value
        End Set
    End Property

    Public Sub List()
        Dim category As XtremePropertyGrid.PropertyGridItem
        Dim item As XtremePropertyGrid.PropertyGridItem
        Dim subitem As XtremePropertyGrid.PropertyGridItem
        Dim tag As New PropertyTag

        ' The grid is cleared and rebuilt on each call, so it shows the values as they are at that
        ' moment.
        frmMain.TestingParameters.propertyGrid.Categories.Clear()

        category = frmMain.TestingParameters.propertyGrid.AddCategory(messages.getMessage("PITestingParameters"))
        category.Expanded = True
        item = category.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemNumber, messages.getMessage("PIBaseCaliber"), TestingParams.Caliber)
        item.Description = messages.getMessage("PIHBaseCaliber")
        tag.prop = "BaseCaliber"
        item.Tag = tag

        ' Each item gets a new tag; reusing one object would leave every item pointing at the same
        ' tag, holding whichever prop was written last.
        tag = New PropertyTag
        item = category.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemNumber, messages.getMessage("PIDuration"), TestingParams.duration)
        item.Description = messages.getMessage("PIHDuration")
        tag.prop = "Duration"
        item.Tag = tag

        Dim i As Integer
        For i = 0 To availableColorIndexes - 1
            tag = New PropertyTag
            item = category.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemColor, messages.getMessage("PIColorNo") + " " + CStr(i), TestingParams.color(i))
            item.Description = messages.getMessage("PIHColorNo")
            ' Colour tags carry the PIColorNo message text plus the index, unlike the fixed keys
            ' BaseCaliber and Duration.
            tag.prop = messages.getMessage("PIColorNo") & CStr(i)
            item.Tag = tag
            ' Two read-only children mirror the slot's value, one as a number and one as hex text.
            subitem = item.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemNumber, messages.getMessage("PIIntColor") & CStr(i), TestingParams.color(i))
            subitem.ReadOnly = True

            subitem = item.AddChildItem(XtremePropertyGrid.PropertyItemType.PropertyItemString, messages.getMessage("PIHexColor") & CStr(i), intToHex(TestingParams.color(i)))
            subitem.ReadOnly = True
        Next

    End Sub

    Public Sub initColors()
        Dim i As Integer
        For i = 0 To availableColorIndexes - 1
            ' This appends rather than overwrites: each call adds availableColorIndexes more
            ' slots, each set to 16777215 (&HFFFFFF).
            v_colors.Add(16777215)
        Next
    End Sub

    Public Sub attachToEffect()
        Dim i As Integer

        For i = 0 To availableColorIndexes - 1
            ' Values are stored as strings under Color0 upward, and fillTestViewerParams and
            ' fillProducerParams read these keys back.
            currentEffect.SetInformationValue("Color" & CStr(i), CStr(v_colors(i)))
        Next
        currentEffect.SetInformationValue("TestingCaliber", CStr(v_caliber))
        currentEffect.SetInformationValue("TestingDuration", CStr(v_duration))
    End Sub

    ''' <summary>
    ''' Patterns store only caliber and duration, with no colour keys.
    ''' </summary>
    Public Sub attachToPattern()
        currentPattern.SetInformationValue("TestingCaliber", CStr(v_caliber))
        currentPattern.SetInformationValue("TestingDuration", CStr(v_duration))
    End Sub

    Public Sub getFromEffect()
        Dim tmp As String
        Dim i As Integer

        ' Assigning through v_colors(i) does not grow the list, so initColors must have run first.
        For i = 0 To availableColorIndexes - 1
            tmp = currentEffect.GetInformationValue("Color" & CStr(i))
            If tmp = "" Then
                v_colors(i) = 0
            Else
                ' CInt throws on stored text that is not numeric.
                v_colors(i) = CInt(tmp)
            End If
        Next
        tmp = currentEffect.GetInformationValue("TestingCaliber")
        If tmp = "" Then
            v_caliber = CInt(currentEffect.BaseCaliber)
        Else
            v_caliber = CInt(tmp)
        End If
        tmp = currentEffect.GetInformationValue("TestingDuration")
        If tmp = "" Then
            v_duration = 3000
        Else
            v_duration = CInt(tmp)
        End If

    End Sub

    Public Sub getFromPattern()
        Dim tmp As String
        Dim i As Integer
        tmp = currentPattern.GetInformationValue("TestingCaliber")
        If tmp = "" Then
            ' An empty caliber falls back to BuiltCaliber here, whereas the preview and the
            ' producer fall back to 100 for patterns.
            v_caliber = currentPattern.BuiltCaliber
        Else
            v_caliber = CInt(tmp)
        End If
        tmp = currentPattern.GetInformationValue("TestingDuration")
        If tmp = "" Then
            v_duration = 3000
        Else
            v_duration = CInt(tmp)
        End If

        For i = 0 To availableColorIndexes - 1
            ' Patterns carry no stored colours, so every slot is reset to 0.
            v_colors(i) = 0
        Next

    End Sub


End Class
