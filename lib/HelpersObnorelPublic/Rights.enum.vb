' The maker's general helper library (HelpersObnorelPublic): the rights an agent can hold. The numbers are the
' application's (AutoprovLibs.v2.Enums.Rights: a view right is odd and its edit right the next number), under the
' names the pages use where they name them; NA (0) marks "no such right".
Namespace HelpersObnorelPublic

    Partial Public Module Enums

        Public Enum Rights As Integer
            NA = 0
            SystemAgentsList = 11
            SystemAgentsEdit = 12
            SchemesShow = 21
            SchemesEdit = 22
            ContactsShow = 25
            ContactsEdit = 26
            AccountsShow = 31
            AccountsEdit = 32
            GroupsShow = 33
            GroupsEdit = 34
            GroupParamsShow = 35
            GroupParamsEdit = 36
            ParamsShow = 41
            ParamsEdit = 42
            ParamsEditorShow = 43
            ParamsEditorEdit = 44
            ParamsErrorsShow = 45
            ParamsErrorsEdit = 46
            MessagesShow = 51
            MessagesEdit = 52
            FormsShow = 55
            FormsEdit = 56
            LogsShow = 61
            LogsDelete = 62
            AllLogsShow = 65
            AllLogsDelete = 66
            PollStatsShow = 67
            EditImportExport = 72
            SoftwareShow = 81
            SoftwareEdit = 82
            ConfigurationShow = 91
            ConfigurationEdit = 92
            LicenseShow = 95
            LicenseEdit = 96
            LicenseKeysShow = 121
            LicenseKeysEdit = 122
            LicenseCalculationShow = 131
            LicenseCalculationEdit = 132
            LicensePricingShow = 135
            LicensePricingEdit = 136
            LicenseAPIIPRestrictionsShow = 137
            LicenseAPIIPRestrictionsEdit = 138
        End Enum

    End Module

End Namespace
