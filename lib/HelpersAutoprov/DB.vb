' The application's helper library (HelpersAutoprov): the physical name of each table of the database.
Imports AutoprovConsts

Namespace HelpersAutoprov

    ''' <summary>
    ''' Maps dbTables members to physical table names. CheckDB builds every CREATE TABLE and renames
    ''' the base configuration's tables through it, so changing a returned name points all of them
    ''' at another table and leaves the old table's rows behind.
    ''' </summary>
    Public Class DB

        ''' <summary>The table's name in the database; all names of one table give the same. A name with no
        ''' table (the export-list names primates, box2i …) gives itself.</summary>
        Public Shared Function GetTableName(t As dbTables) As String
            ' Select Case compares the numeric values, so enum members that share a value land on
            ' the same Case and give the same name.
            Select Case t
                ' Each mapped table carries the prefix ninja_: dbTables.Schemes gives
                ' ninja_schemes, and dbTables.Contact_groups gives ninja_contact_groups.
                Case dbTables.Schemes : Return "ninja_schemes"
                Case dbTables.Params : Return "ninja_params"
                Case dbTables.Groups : Return "ninja_groups"
                Case dbTables.Accounts : Return "ninja_accounts"
                Case dbTables.Credentials : Return "ninja_credentials"
                Case dbTables.Agents : Return "ninja_agents"
                Case dbTables.Configuration : Return "ninja_configuration"
                Case dbTables.intern_settings : Return "ninja_intern_settings"
                Case dbTables.Messages : Return "ninja_messages"
                Case dbTables.Forms : Return "ninja_forms"
                Case dbTables.Logs : Return "ninja_logs"
                Case dbTables.Files : Return "ninja_files"
                Case dbTables.Contacts : Return "ninja_contacts"
                Case dbTables.Contact_groups : Return "ninja_contact_groups"
                Case dbTables.db_PollMessages : Return "ninja_poll_messages"
                Case dbTables.db_MessageEditor : Return "ninja_message_editor"
                Case dbTables.pollingRequests : Return "ninja_poll_requests"
                ' Members whose names already are physical names map to themselves.
                Case dbTables.ninja_polls : Return "ninja_polls"
                Case dbTables.ninja_poll_counter : Return "ninja_poll_counter"
                Case dbTables.db_backups : Return "ninja_backups"
                Case dbTables.db_logs : Return "ninja_db_logs"
                Case dbTables.keysLicenseCodes : Return "ninja_keys_license_codes"
                Case dbTables.keysLicenseCodesPhoneIDs : Return "ninja_keys_license_codes_phone_ids"
                Case dbTables.keysLicenseCodesLogs : Return "ninja_keys_license_codes_logs"
                Case dbTables.keysLicenseCodesParams : Return "ninja_keys_license_codes_params"
                Case dbTables.keysLicenseErrorLogs : Return "ninja_keys_license_error_logs"
                Case dbTables.keysLicensePricing : Return "ninja_keys_license_pricing"
                Case dbTables.keysRequestCustomers : Return "ninja_keys_request_customers"
                Case dbTables.keysRequestHistory : Return "ninja_keys_request_license_history"
                Case dbTables.keysRequestLicenseCalculation : Return "ninja_keys_request_license_calculation"
                Case dbTables.ninja_keys_request_license_calculation_hardcopy : Return "ninja_keys_request_license_calculation_hardcopy"
                ' Some names are not built from the member's name: RequestCalculationUpdates gives
                ' ninja_keys_request_license_calculation_updates, and keysRequestHistory gives
                ' ninja_keys_request_license_history.
                Case dbTables.RequestCalculationUpdates : Return "ninja_keys_request_license_calculation_updates"
                Case dbTables.RequestCalculationCancellations : Return "ninja_keys_request_license_calculation_cancellations"
                Case dbTables.RequestLicense : Return "ninja_keys_request_license"
                Case dbTables.ninja_keys_license_API_IP_restrictions : Return "ninja_keys_license_API_IP_restrictions"
                Case dbTables.syncPhoneIdsDeletes : Return "ninja_sync_phone_ids_deletes"
                Case dbTables.logs_poll_force_demo : Return "ninja_logs_poll_force_demo"
                ' Any other member gives its own enum name unchanged; a number that is no member
                ' makes Enum.GetName return Nothing, which is then returned.
                Case Else : Return [Enum].GetName(GetType(dbTables), t)
            End Select
        End Function

    End Class

End Namespace
