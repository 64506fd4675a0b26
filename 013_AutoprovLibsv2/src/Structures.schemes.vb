' Structures the schemes pages and handlers name that Structures.vb and Structures.DB.vb do not hold.
Partial Public Class Structures

  ''' <summary>The rights the scheme handlers check (AutoprovLibs.v2.Enums.Rights numbers).</summary>
  Public Enum PageRight
    viewer_schemeSelector = Enums.Rights.SchemesShow
    poll_reload = Enums.Rights.SchemesEdit
  End Enum

  Partial Public Class DB

    Partial Public Class Scheme
      ''' <summary>The scheme's "\CompilerValue\AlternativeSetup" param (Queries.Scheme.GetScheme), "" when none.</summary>
      Public AlternativeSetupTemplate As String = ""
    End Class

    Public Class Agent
      ''' <summary>The agent types by the numbers of HelpersObnorelPublic.Enums.AgentType.</summary>
      Public Enum enumAgentType
        SuperAdmin = HelpersObnorelPublic.Enums.AgentType.SuperAdmin
        SchemeSuperadmin = HelpersObnorelPublic.Enums.AgentType.SchemeSuperadmin
        Administrator = HelpersObnorelPublic.Enums.AgentType.Admin
        AdminAgency = HelpersObnorelPublic.Enums.AgentType.AdminAgency
        Dealer = HelpersObnorelPublic.Enums.AgentType.dealer
        Agent = HelpersObnorelPublic.Enums.AgentType.Agent
      End Enum
    End Class

  End Class

End Class
