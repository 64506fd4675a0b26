' Declares the Rights enumeration, a set of fixed integer permission codes grouped by area; Option
' Strict means converting between a Rights value and a plain Integer needs an explicit conversion.
Option Explicit On
Option Strict On

Public Module Enums
    Public Enum Rights As Integer
        ''' <summary>
        ''' NotSet is the value any Rights variable holds before assignment, because an enum
        ''' defaults to zero.
        ''' </summary>
        NotSet = 0

        ''' <summary>
        ''' Most areas pair a Show code with the next integer for Edit or Delete, for example
        ''' AgentsShow 11 and AgentsEdit 12.
        ''' </summary>
        AgentsShow = 11
        AgentsEdit = 12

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

        ''' <summary>
        ''' PollStatsShow has no Edit partner, and ImportExportEdit has no Show partner.
        ''' </summary>
        PollStatsShow = 67

        ImportExportEdit = 72

        SoftwareShow = 81
        SoftwareEdit = 82

        ConfigurationShow = 91
        ConfigurationEdit = 92

        LicenseShow = 95
        LicenseEdit = 96

        ''' <summary>
        ''' License codes jump from 96 to 121, so the numbers between them are unused.
        ''' </summary>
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
