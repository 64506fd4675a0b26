' The application's shared library (AutoprovSharedLibs): the services of the autoprovisioning system
' and the commands the editor sends to the autoprovisioning service.
Namespace AutoprovSharedLibs.Enums.Services

    Public Enum ServiceType
        Library = 0
        WebGUI = 1
        Autoprov = 2
        PollKeeper = 3
        ProfileKeeper = 4
        AutoprovInstallerCron = 5
        AutoprovWebPortal = 6
        License = 7
        Params = 8
        PhoneSchemeList = 9
        GetVoIPPhonePollJson = 10
        BuildProfiles = 11
        LoadProfiles = 12
        ExportDatabase_NoPollData = 13
        ImportDatabase = 14
        wsPrd_SCH = 15
    End Enum

    Public Enum Channel
        MessageNotification = 1
    End Enum

    Public Enum ServerType
        Hosted = 1
    End Enum

End Namespace
