Partial Public Module Enums
    ''' <summary>The editor's languages by LCID.</summary>
    Public Enum Language
        English_UnitedStates = 1033
        German_Germany = 1031
    End Enum
End Module
