' Declares four members with explicit values 0 to 3, fixed regardless of declaration order.
Namespace FSManager
    Public Enum FS_TYPES
        EFFECTSORT = 0
        EFFECTFILTER = 1
        SCRIPTSORT = 2
        SCRIPTFILTER = 3
    End Enum
End Namespace
