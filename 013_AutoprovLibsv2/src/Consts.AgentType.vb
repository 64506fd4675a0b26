Partial Public Class Consts

    ''' <summary>
    ''' Agent types as the editor frame's menu compares them with an agent's type
    ''' (HelpersObnorelPublic.Enums.AgentType, SuperAdmin 0 … Offline 8): System lies above every agent type.
    ''' </summary>
    Public Enum AgentType
        System = 9
    End Enum

End Class
