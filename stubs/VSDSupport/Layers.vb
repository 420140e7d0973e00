' Stand-in for the maker's VSDSupport effect model, which can't be had here: the enums, the
' layer classes a shell's layer tree is made of, and EffectDescription (what .fx export names).
' Layer fields are plain public fields; ModelXml saves and copies them by reflection.

Namespace VSDSupport

    Public Enum SHELL_TYPE
        SHELL_AERIAL = 0
        SHELL_GROUND = 1
    End Enum

    ' 1-based, as the presets store them (PresetsManagement).
    Public Enum SURFACE_TYPE
        SURFACE_SPHERE = 1
        SURFACE_CONE = 2
        SURFACE_CIRCLE = 3
    End Enum

    Public Enum CREATION_TYPE
        CREATION_AROUND_CENTER = 1
        CREATION_HORIZONTAL = 2
        CREATION_VERTICAL = 3
        CREATION_DEPTH = 4
    End Enum

    ' Layer.type values: root 0, star 1, shell 2, delay 3, behavior 4, sound 5, repeat 6, pattern 7.
    Public Enum TPELayers
        PARTICLE = 1
        SHELL = 2
        DELAY = 3
        BEHAVIOR = 4
        SOUND = 5
        REPEAT = 6
        PATTERN = 7
    End Enum

    ''' <summary>One node of a shell's layer tree. A plain Layer is the root (ID 0, type 0).</summary>
    Public Class Layer
        Public Enum LAYER_TYPE
            STAR_LAYER = 1
            SHELL_LAYER = 2
        End Enum

        Public Enum LayerType
            STAR = 1
            SHELL = 2
            DELAY = 3
            BEHAVIOR = 4
            SOUND = 5
            REPEAT = 6
            PATTERN = 7
        End Enum

        Public ID As Integer
        Public name As String = ""
        Public type As Integer
        Public childrenList As New List(Of Layer)

        ''' <summary>Copies src's name and fields (children included, as copies) onto this layer;
        ''' Shell.AddLayer then gives the copy and its children fresh IDs.</summary>
        Public Sub CopyLayer(src As Layer)
            ModelXml.ReadInto(ModelXml.ToXml(src), Me)
        End Sub
    End Class

    ''' <summary>Where the stars of a star or shell layer are placed.</summary>
    Public Class Distribution
        Public alpha As Single
        Public beta As Single
        Public width As Single = 360
        Public height As Single = 180
        Public surfaceType As Integer = SURFACE_TYPE.SURFACE_SPHERE
        Public creationType As Integer = CREATION_TYPE.CREATION_AROUND_CENTER
        Public opening As Single
        Public openingVariation As Single
        Public distributionAccuracy As Single
    End Class

    ''' <summary>Data of particles that have custom data (the tail of spray particles).</summary>
    Public Class SprayCustomData
        Public sprayAmplitude As Single
    End Class

    Public Class StarLayer
        Inherits Layer
        Public particleName As String = ""
        Public particleCount As Integer
        Public caliberRelated As Boolean
        Public particleSize As Single
        Public particleDuration As Single
        Public SDDuration As Boolean
        Public colorIndex As Integer
        Public layerColor As Integer
        Public layerStep As Integer
        Public distribution As New Distribution
        Public sprayCustomData As New SprayCustomData

        Public Sub New()
            type = TPELayers.PARTICLE
        End Sub
    End Class

    Public Class ShellLayer
        Inherits Layer
        Public effectName As String = ""
        Public effectCount As Integer
        Public caliberRelated As Boolean
        Public pft As Single
        Public effectDuration As Single
        Public caliber As Single
        Public height As Single
        Public colorIndex As Integer
        Public layerColor As Integer
        Public layerStep As Integer
        Public distribution As New Distribution

        Public Sub New()
            type = TPELayers.SHELL
        End Sub
    End Class

    Public Class PatternLayer
        Inherits Layer
        Public patternName As String = ""
        Public caliber As Single
        Public particleDuration As Single
        Public alpha As Single
        Public beta As Single
        Public height As Single
        Public layerColor As Integer
        Public layerStep As Integer

        Public Sub New()
            type = TPELayers.PATTERN
        End Sub
    End Class

    Public Class DelayLayer
        Inherits Layer
        Public duration As Single
        Public SDDuration As Boolean

        Public Sub New()
            type = TPELayers.DELAY
        End Sub
    End Class

    Public Class RepeatLayer
        Inherits Layer
        Public count As Integer
        Public SDCount As Boolean

        Public Sub New()
            type = TPELayers.REPEAT
        End Sub
    End Class

    Public Class BehaviorLayer
        Inherits Layer
        Public behaviorName As String = ""
        Public activationTime As Single
        ' Values of the behaviour's parameters Param1..ParamN (N is at most 10).
        Public customValues(9) As Single

        Public Sub New()
            type = TPELayers.BEHAVIOR
        End Sub
    End Class

    Public Class SoundLayer
        Inherits Layer
        Public filename As String = ""

        Public Sub New()
            type = TPELayers.SOUND
        End Sub
    End Class

    ''' <summary>Names the shell (type 1) or pattern (type 2) that SaveEffect writes.</summary>
    Public Class EffectDescription
        Public Enum EFFECT_TYPE
            EFFECTTYPE_EFFECT = 1
            EFFECTTYPE_PATTERN = 2
        End Enum

        Public name As String = ""
        Public type As EFFECT_TYPE = EFFECT_TYPE.EFFECTTYPE_EFFECT
    End Class

End Namespace
