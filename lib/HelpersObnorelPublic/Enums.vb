' The maker's general helper library (HelpersObnorelPublic): shared enums.
Namespace HelpersObnorelPublic

    Public Module Enums

        ''' <summary>Lower values are the higher agent types (a SuperAdmin is below an Admin).</summary>
        Public Enum AgentType
            SuperAdmin = 0
            SchemeSuperadmin = 1
            Admin = 2
            AdminAgency = 3
            dealer = 4
            Agent = 5
            PollUser = 6
            Guest = 7
            Offline = 8
        End Enum

        ''' <summary>Languages by their LCID.</summary>
        Public Enum Language
            LANGUAGE_LCID_ENGLISH = 1033
            LANGUAGE_LCID_GERMAN = 1031
            English = LANGUAGE_LCID_ENGLISH
        End Enum

        Public Enum RamdomType
            All = 0
            Numbers = 1
            Letters = 2
        End Enum

    End Module

End Namespace
