''' <summary>
''' Holds a named set of distribution settings as plain read/write properties. These are the same
''' alpha, beta, width, height, surface and creation values that scanLayerForDistributionData copies
''' from a particle layer, here spelled alfa.
''' </summary>
Public Class Preset
    Private v_name As String
    ''' <summary>
    ''' Spelled alfa here but alpha on the layer distribution, so code copying between the two must
    ''' map the names by hand.
    ''' </summary>
    Private v_alfa As Integer
    Private v_beta As Integer
    Private v_width As Integer
    Private v_height As Integer
    Private v_surfaceType As Integer
    Private v_creationType As Integer

    ''' <summary>
    ''' None of the setters validate or convert, so ranges are whatever callers store.
    ''' </summary>
    Public Property name() As String
        Get
            Return v_name
        End Get
        Set(ByVal Value As String)
            v_name = Value
        End Set
    End Property
    Public Property alfa() As Integer
        Get
            Return v_alfa
        End Get
        Set(ByVal Value As Integer)
            v_alfa = Value
        End Set
    End Property
    Public Property beta() As Integer
        Get
            Return v_beta
        End Get
        Set(ByVal Value As Integer)
            v_beta = Value
        End Set
    End Property
    Public Property width() As Integer
        Get
            Return v_width
        End Get
        Set(ByVal Value As Integer)
            v_width = Value
        End Set
    End Property
    Public Property height() As Integer
        Get
            Return v_height
        End Get
        Set(ByVal Value As Integer)
            v_height = Value
        End Set
    End Property
    Public Property surfaceType() As Integer
        Get
            Return v_surfaceType
        End Get
        Set(ByVal Value As Integer)
            v_surfaceType = Value
        End Set
    End Property
    Public Property creationType() As Integer
        Get
            Return v_creationType
        End Get
        Set(ByVal Value As Integer)
            v_creationType = Value
        End Set
    End Property
End Class
