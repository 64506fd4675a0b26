' The application's constants library (AutoprovConsts): the tables of the database, by every name the
' code gives them. Names of one table share its value (HelpersAutoprov.DB.GetTableName gives the physical
' name). primates, box2i, codec, templates, socials and pictures are named only in the export lists of
' importExport.aspx and have no table.
Namespace AutoprovConsts

    ''' <summary>
    ''' Names that share a number compare equal and match the same Select Case branch, while
    ''' ToString on such a value may return any of its names.
    ''' </summary>
    Public Enum dbTables
        Schemes = 1
        ''' <summary>
        ''' SCHEME, db_Schemes, db_configurations_all and profiles are all 1, so for example
        ''' dbTables.profiles = dbTables.Schemes is True.
        ''' </summary>
        SCHEME = Schemes
        db_Schemes = Schemes
        db_configurations_all = Schemes
        profiles = Schemes

        Params = 2
        db_Params = Params
        presetsParams = Params
        db_configurations = Params

        Groups = 3
        AccountsGroups = Groups
        dbTable_accountsGroups_params = Groups
        db_groups = Groups
        db_apn = Groups

        Accounts = 4
        phoneParamsAccounts = Accounts
        db_accounts = Accounts
        db_settings = Accounts

        Credentials = 5
        AccountCredentials = Credentials
        db_tariffs = Credentials

        Agents = 6
        db_users = Agents

        Configuration = 7

        intern_settings = 8
        Settings = intern_settings

        Messages = 9
        db_messages = Messages

        Forms = 10

        Logs = 11

        Files = 12
        SchemeFiles = Files
        AB_BrandFiles = Files

        Contacts = 13
        db_Contacts = Contacts

        Contact_groups = 14
        db_ContactGroups = Contact_groups

        db_PollMessages = 15

        db_MessageEditor = 16

        pollingRequests = 17

        ninja_polls = 18

        ninja_poll_counter = 19
        db_PollCounter = ninja_poll_counter

        db_backups = 20

        db_logs = 21

        ''' <summary>
        ''' Four names resolve to 22, so a Case listing LicenseKeys after licenseCodes can never be
        ''' the branch that matches.
        ''' </summary>
        keysLicenseCodes = 22
        LicenseKeys = keysLicenseCodes
        licenseCodes = keysLicenseCodes
        JugglerLicensingRecords = keysLicenseCodes

        keysLicenseCodesPhoneIDs = 23
        LicensePhoneIDs = keysLicenseCodesPhoneIDs

        keysLicenseCodesLogs = 24
        JugglerLicensingLogs = keysLicenseCodesLogs

        keysLicenseCodesParams = 25

        keysLicenseErrorLogs = 26

        keysLicensePricing = 27
        LicensePrice = keysLicensePricing
        Pricing = keysLicensePricing

        keysRequestCustomers = 28
        RequestCustomers = keysRequestCustomers
        MyProvisioningMerchants = keysRequestCustomers

        keysRequestHistory = 29
        RequestHistory = keysRequestHistory
        Licensing = keysRequestHistory

        keysRequestLicenseCalculation = 30
        RequestCalculation = keysRequestLicenseCalculation

        ''' <summary>
        ''' Four names resolve to 31, the table whose rows
        ''' Structures.DB.ninja_keys_request_license_calculation_hardcopy reads.
        ''' </summary>
        ninja_keys_request_license_calculation_hardcopy = 31
        RequestCalculationHardcopy = ninja_keys_request_license_calculation_hardcopy
        SYS_Calculations = ninja_keys_request_license_calculation_hardcopy
        lptSessionFiles = ninja_keys_request_license_calculation_hardcopy

        RequestCalculationUpdates = 32

        RequestCalculationCancellations = 33

        RequestLicense = 34

        ''' <summary>
        ''' 35 shares its name with the row class
        ''' Structures.DB.ninja_keys_license_API_IP_restrictions.
        ''' </summary>
        ninja_keys_license_API_IP_restrictions = 35

        syncPhoneIdsDeletes = 36

        logs_poll_force_demo = 37

        ''' <summary>
        ''' The table numbers run from 1 to 37 without gaps; these names start at 100, which leaves
        ''' 38 to 99 free for new tables.
        ''' </summary>
        primates = 100
        box2i = 101
        codec = 102
        templates = 103
        socials = 104
        pictures = 105
    End Enum

End Namespace
