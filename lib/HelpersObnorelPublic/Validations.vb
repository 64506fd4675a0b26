' The maker's general helper library (HelpersObnorelPublic): the agent-type bound the pages check against.
Namespace HelpersObnorelPublic

    Public Class Validations
        ''' <summary>Agent types by rank, lower is higher (as Enums.AgentType): agents below Reseller run the whole system.</summary>
        Public Enum AgentType
            Reseller = Enums.AgentType.AdminAgency
        End Enum
    End Class

End Namespace
