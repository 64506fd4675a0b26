' The application's helper library (HelpersAutoprov): the database check run by Global.asax (Web2 licences)
' and by the login (Client licences). It creates the tables of the editor that are missing (MySQL/MariaDB),
' tells whether the base configuration (App_Data/base_configuration.xml of the site) is still to be
' imported, and adds the configuration row and the first agent when there are none.
Imports AutoprovConsts
Imports HelpersObnorelPublic

Namespace HelpersAutoprov.Queries

    ''' <summary>
    ''' The schema is kept as code. Each table is a list of column definitions built from the type
    ''' constants below, and CreateTable turns each list into one CREATE TABLE IF NOT EXISTS
    ''' statement, named through DB.GetTableName.
    ''' </summary>
    Public Class CheckDB

        ''' <summary>
        ''' Key and reference columns are VARCHAR(38), wide enough for a braced GUID text. Keys have
        ''' no default, so every insert must give one, while references default to an empty string
        ''' meaning none.
        ''' </summary>
        Private Const T_KEY As String = " VARCHAR(38) NOT NULL"
        Private Const T_REF As String = " VARCHAR(38) NOT NULL DEFAULT ''"
        Private Const T_STR As String = " VARCHAR(255) NOT NULL DEFAULT ''"
        ''' <summary>
        ''' The MEDIUMTEXT default is written as a parenthesised expression, the form MySQL accepts
        ''' for text columns.
        ''' </summary>
        Private Const T_TEXT As String = " MEDIUMTEXT NOT NULL DEFAULT ('')"
        Private Const T_INT As String = " INT NOT NULL DEFAULT 0"
        ''' <summary>
        ''' T_ON serves flags such as active and IsActive that start switched on; T_INT starts flags
        ''' and counters at 0.
        ''' </summary>
        Private Const T_ON As String = " INT NOT NULL DEFAULT 1"
        Private Const T_DBL As String = " DOUBLE NOT NULL DEFAULT 0"
        ''' <summary>
        ''' 1899-12-31 stands for no date, the same value BrandSetupInfo uses for BuildDate when no
        ''' setup was built.
        ''' </summary>
        Private Const T_NODATE As String = " DATETIME NOT NULL DEFAULT '1899-12-31 00:00:00'"
        ''' <summary>
        ''' CreatedDate columns take the insert time from the database when an insert leaves them
        ''' out.
        ''' </summary>
        Private Const T_NOW As String = " DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP"
        Private Const T_MONTH As String = " DATE NOT NULL DEFAULT '1899-12-31'"
        ''' <summary>
        ''' Blob columns are the only nullable ones.
        ''' </summary>
        Private Const T_BLOB As String = " LONGBLOB NULL"

        ''' <summary>Creates the tables that do not exist yet. The licence-key tables only when licensing is
        ''' enabled; the licence request, calculation and pricing tables when licensing is enabled or the
        ''' requests are taken here. Every table is tried; a failure throws at the end.</summary>
        Public Shared Sub CheckDbTables(serverType As XLicense.Enums.ServerType, licensingEnabled As Boolean, useInternRequest As Boolean)
            ' Failures are collected rather than thrown at once, so one failing statement does not
            ' stop the other tables from being created.
            Dim failed As New List(Of String)
            Dim create = Sub(t As dbTables, columns As String())
                             If Not CreateTable(t, columns) Then failed.Add(DB.GetTableName(t))
                         End Sub

            ' Every list starts with the column that becomes the table's primary key; for every
            ' table but intern_settings that column is GUID.
            create(dbTables.Schemes, {"GUID" & T_KEY, "Description" & T_STR, "active" & T_ON, "isBrand" & T_INT, "phoneId" & T_REF,
                   "disablePoll" & T_INT, "pollTimer" & T_INT, "priorPoll" & T_INT, "pollIndex" & T_INT, "setupTemplate" & T_STR,
                   "brandId" & T_INT, "ACSActive" & T_INT, "ACSServer" & T_STR, "maxLicences" & T_INT, "validUntil" & T_NODATE,
                   "trialDays" & T_INT, "forceDisplayName" & T_INT, "forceUsername" & T_INT, "forceAuthUsername" & T_INT,
                   "forcePassword" & T_INT, "fetchUrlSequence" & T_INT, "Deleted" & T_INT})
            ' Unlike the other integer columns, messageType defaults to -1 rather than 0.
            create(dbTables.Params, {"GUID" & T_KEY, "SchemeGUID" & T_REF, "active" & T_ON, "paramsType" & T_INT, "lcid" & T_STR,
                   "params" & T_TEXT, "messageType" & " INT NOT NULL DEFAULT -1", "Deleted" & T_INT})
            create(dbTables.Groups, {"GUID" & T_KEY, "SchemeGUID" & T_REF, "active" & T_ON, "description" & T_STR, "priorPoll" & T_INT,
                   "pollIndex" & T_INT, "params" & T_TEXT, "Deleted" & T_INT})
            create(dbTables.Accounts, {"GUID" & T_KEY, "SchemeGUID" & T_REF, "GroupGUID" & T_REF, "active" & T_ON, "description" & T_STR,
                   "pollIndex" & T_INT, "intUsername" & T_STR, "intPassword" & T_STR, "pcInfo" & T_TEXT, "CostUnit" & T_STR, "Deleted" & T_INT})
            create(dbTables.Credentials, {"GUID" & T_KEY, "AccountGUID" & T_REF, "CredentialsIndex" & T_INT, "DisplayName" & T_STR,
                   "Username" & T_STR, "AuthUsername" & T_STR, "Password" & T_STR})
            create(dbTables.Agents, {"GUID" & T_KEY, "active" & T_ON, "IsActive" & T_ON, "AgentType" & T_INT, "isSuperAdmin" & T_INT,
                   "Rights" & T_TEXT, "Schemes" & T_TEXT, "LoginName" & T_STR, "LoginPsw" & T_STR, "Salutation" & T_INT,
                   "Firstname" & T_STR, "Lastname" & T_STR, "Email" & T_STR, "Deleted" & T_INT})
            create(dbTables.Configuration, {"GUID" & T_KEY, "active" & T_ON, "AprTemplatePath" & T_STR, "DownloadContentType" & T_STR,
                   "DownloadFileName" & T_STR, "UseCryptedParams" & T_INT, "Deleted" & T_INT})
            ' intern_settings starts with settingType, so settingType is its primary key and the
            ' table holds at most one row per setting type.
            create(dbTables.intern_settings, {"settingType INT NOT NULL", "settingName" & T_STR, "settingValue" & T_STR, "settingData" & T_BLOB})
            create(dbTables.Messages, {"GUID" & T_KEY, "active" & T_ON, "messageType" & T_INT, "LCID" & T_STR, "messageId" & T_INT,
                   "messageXML" & T_TEXT, "Deleted" & T_INT})
            create(dbTables.Forms, {"GUID" & T_KEY, "isActive" & T_ON, "formType" & T_INT, "description" & T_STR, "content" & T_TEXT,
                   "width" & T_INT, "height" & T_INT, "positioning" & T_INT, "Deleted" & T_INT})
            ' errorIndex holds the values that Helpers.Logs.GetErrorString turns into text.
            create(dbTables.Logs, {"GUID" & T_KEY, "schemeGUID" & T_REF, "accountGUID" & T_REF, "reqLIC" & T_STR, "reqLCID" & T_STR,
                   "LicenseKey" & T_STR, "VersionID" & T_STR, "WindowsUser" & T_STR, "LocalIP" & T_STR, "reqDisplayName" & T_STR,
                   "reqUsername" & T_STR, "reqAuthUsername" & T_STR, "reqPassword" & T_STR, "reqIntUsername" & T_STR,
                   "reqIntPassword" & T_STR, "errorIndex" & T_INT, "CreatedDate" & T_NOW})
            create(dbTables.Files, {"GUID" & T_KEY, "SchemeGUID" & T_REF, "FileName" & T_STR, "FileSize" & T_INT, "FileBytes" & T_BLOB,
                   "CreatedDate" & T_NOW})
            ' These are the columns Contacts.Export.XML reads. EMail and WebSite are not among
            ' them, so the export writes those attributes empty.
            create(dbTables.Contacts, {"GUID" & T_KEY, "ExternGUID" & T_REF, "SchemeGUID" & T_REF, "GroupGUID" & T_REF,
                   "Persistent" & T_INT, "ReadOnly" & T_INT, "Firstname" & T_STR, "Lastname" & T_STR, "Company" & T_STR,
                   "Position" & T_STR, "SDI" & T_INT, "Street" & T_STR, "Zip" & T_STR, "City" & T_STR, "Country" & T_STR,
                   "Phone1" & T_STR, "Phone2" & T_STR, "Phone3" & T_STR, "Phone4" & T_STR, "Entity" & T_STR, "AccountSlot" & T_INT,
                   "IsPresenceRelevant" & T_INT, "Remark" & T_TEXT})
            create(dbTables.Contact_groups, {"GUID" & T_KEY, "ExternGUID" & T_REF, "SchemeGUID" & T_REF, "Persistent" & T_INT,
                   "ReadOnly" & T_INT, "Expanded" & T_INT, "Designation" & T_STR})
            create(dbTables.db_PollMessages, {"GUID" & T_KEY, "MessageEditorGUID" & T_REF, "SchemeGUID" & T_REF, "GroupGUID" & T_REF,
                   "AccountGUID" & T_REF, "PollMessageID" & T_STR, "MessageLevel" & T_INT, "MessageDateLimit" & T_NODATE,
                   "CreatedDate" & T_NOW})
            create(dbTables.db_MessageEditor, {"GUID" & T_KEY, "Message" & T_TEXT, "Width" & T_INT, "Height" & T_INT, "Modal" & T_INT,
                   "FadeInMS" & T_INT, "FormBorder" & T_INT, "Position" & T_INT, "TopMost" & T_INT})
            create(dbTables.pollingRequests, {"GUID" & T_KEY, "PollDate" & T_NOW, "LICID" & T_STR, "SchemeGUID" & T_REF})
            create(dbTables.ninja_polls, {"GUID" & T_KEY, "LICID" & T_STR, "SchemeGUID" & T_REF})
            create(dbTables.ninja_poll_counter, {"GUID" & T_KEY, "SchemeGUID" & T_REF, "PollCount" & T_INT, "CreatedDate" & T_NOW})
            create(dbTables.db_backups, {"GUID" & T_KEY, "DataLength" & T_INT, "CntTables" & T_INT, "CntRows" & T_INT,
                   "CntErrors" & T_INT, "CreatedDate" & T_NOW})
            create(dbTables.db_logs, {"GUID" & T_KEY, "CallerFunction" & T_STR, "CommandText" & T_TEXT, "CreatedDate" & T_NOW})

            ' The licence-key tables exist only where licensing is enabled; with it switched off,
            ' they are neither created nor checked.
            If licensingEnabled Then
                create(dbTables.keysLicenseCodes, {"GUID" & T_KEY, "SchemeGUID" & T_REF, "CustomerGUID" & T_REF, "CustomerNumber" & T_STR,
                       "InvoiceNumber" & T_STR, "LicenseKey" & T_STR, "IsTestKey" & T_INT, "IsActive" & T_ON, "Billing" & T_INT,
                       "Deleted" & T_INT, "DeletedDate" & T_NODATE, "LicenseDate" & T_NODATE, "ValidUntil" & T_NODATE,
                       "LicenseCounter" & T_INT, "Factor" & T_DBL, "BrandID" & T_INT, "CreatedDate" & T_NOW})
                create(dbTables.keysLicenseCodesPhoneIDs, {"GUID" & T_KEY, "LicenseKey" & T_STR, "PhoneID" & T_STR, "MD5" & T_STR,
                       "PhoneStatus" & T_INT, "SoftwareVersion" & T_STR, "LocalIP" & T_STR, "WinUser" & T_STR, "CreatedDate" & T_NOW})
                create(dbTables.keysLicenseCodesLogs, {"GUID" & T_KEY, "LicenseKey" & T_STR, "PhoneID" & T_STR, "PhoneStatus" & T_INT,
                       "Reason" & T_INT, "CreatedDate" & T_NOW})
                create(dbTables.keysLicenseCodesParams, {"GUID" & T_KEY, "LicenseCodeGUID" & T_REF, "Params" & T_TEXT})
                create(dbTables.keysLicenseErrorLogs, {"GUID" & T_KEY, "LicenseKey" & T_STR, "SchemeGUID" & T_REF, "CustomerNumber" & T_STR,
                       "MD5" & T_STR, "BrandID" & T_INT, "ErrorType" & T_INT, "ErrorString" & T_TEXT, "CreatedDate" & T_NOW})
                create(dbTables.ninja_keys_license_API_IP_restrictions, {"GUID" & T_KEY, "Description" & T_STR, "IPAddresses" & T_TEXT,
                       "SchemeGUIDs" & T_TEXT})
                create(dbTables.syncPhoneIdsDeletes, {"GUID" & T_KEY, "LicenseKey" & T_STR, "PhoneId" & T_STR, "CreatedDate" & T_NOW})
                create(dbTables.logs_poll_force_demo, {"GUID" & T_KEY, "LicenseKey" & T_STR, "PhoneId" & T_STR, "Counter" & T_INT,
                       "Reason" & T_INT, "SchemeGUID" & T_REF, "ParentTagStr" & T_STR})
            End If

            ' The request, pricing and calculation tables are needed both for licensing and for
            ' requests taken here, hence the OrElse.
            If licensingEnabled OrElse useInternRequest Then
                create(dbTables.keysRequestCustomers, {"GUID" & T_KEY, "Company" & T_STR})
                create(dbTables.keysRequestHistory, {"GUID" & T_KEY, "CustomerGUID" & T_REF, "SchemeGUID" & T_REF, "RequestType" & T_INT,
                       "InvoiceNumber" & T_STR, "CustomerNumber" & T_STR, "LicenseKey" & T_STR, "Quantity" & T_INT, "ShowIt" & T_ON,
                       "CreatedDate" & T_NOW})
                create(dbTables.RequestLicense, {"GUID" & T_KEY, "SchemeGUID" & T_REF, "CreatedDate" & T_NOW})
                create(dbTables.keysLicensePricing, {"GUID" & T_KEY, "CustomerGUID" & T_REF, "SchemeGUID" & T_REF, "SchemeDesc" & T_STR,
                       "CalculationStart" & T_MONTH, "UnitPrice" & T_DBL})
                create(dbTables.keysRequestLicenseCalculation, {"GUID" & T_KEY, "CustomerGUID" & T_REF, "SchemeGUID" & T_REF,
                       "InvoiceNumber" & T_STR, "CustomerNumber" & T_STR, "LicenseKey" & T_STR, "UnitPrice" & T_DBL, "Quantity" & T_INT,
                       "CalculationDays" & T_INT, "CalculationMonth" & T_MONTH, "LicenceDate" & T_NODATE, "DeletedDate" & T_NODATE,
                       "Billing" & T_INT, "IsCancellation" & T_INT, "UpdateQuantity" & T_INT})
                create(dbTables.ninja_keys_request_license_calculation_hardcopy, {"GUID" & T_KEY, "CustomerGUID" & T_REF,
                       "SchemeGUID" & T_REF, "CalculationMonth" & T_MONTH, "PDF" & T_BLOB})
                create(dbTables.RequestCalculationUpdates, {"GUID" & T_KEY, "CustomerGUID" & T_REF, "SchemeGUID" & T_REF,
                       "InvoiceNumber" & T_STR, "CustomerNumber" & T_STR, "LicenseKey" & T_STR, "Quantity" & T_INT, "CalculationMonth" & T_MONTH})
                create(dbTables.RequestCalculationCancellations, {"GUID" & T_KEY, "CustomerGUID" & T_REF, "SchemeGUID" & T_REF,
                       "InvoiceNumber" & T_STR, "CustomerNumber" & T_STR, "LicenseKey" & T_STR, "CalculationMonth" & T_MONTH})
            End If

            ' The message lists the physical names of every table whose statement failed, for
            ' example ninja_logs, ninja_files. The tables that succeeded stay created.
            If failed.Count > 0 Then
                Throw New Exception("These tables could not be created: " & String.Join(", ", failed))
            End If
        End Sub

        ''' <summary>CREATE TABLE IF NOT EXISTS with the given columns ("Name TYPE"), the first one the primary
        ''' key, and the timestamp the database keeps (robotimestamp). False when the statement failed.</summary>
        Private Shared Function CreateTable(t As dbTables, columns As String()) As Boolean
            ' Each definition is split at its first space into name and type, and only the name is
            ' quoted: GUID VARCHAR(38) NOT NULL becomes `GUID` VARCHAR(38) NOT NULL.
            Dim quoted As New List(Of String)
            For Each column As String In columns
                ' In a definition without a space, IndexOf returns -1 and Substring throws. That
                ' exception leaves CheckDbTables at once instead of landing in the failed list.
                Dim i As Integer = column.IndexOf(" "c)
                quoted.Add("`" & column.Substring(0, i) & "`" & column.Substring(i))
            Next
            ' The primary key is the name in the first definition, so the order of each list
            ' matters.
            Dim key As String = columns(0).Substring(0, columns(0).IndexOf(" "c))
            ' IF NOT EXISTS leaves an existing table unchanged, so a column added to a list here
            ' reaches only databases where the table is new. Every table also gets robotimestamp,
            ' which the database sets on insert and renews on each update.
            Dim sql As String = String.Format("CREATE TABLE IF NOT EXISTS `{0}` ({1}, `robotimestamp` TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, PRIMARY KEY (`{2}`)) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4",
                                              DB.GetTableName(t), String.Join(", ", quoted), key)
            ' The command's Boolean becomes the result, and a False puts the table on the failed
            ' list.
            Return SQL2.ExecuteCommand(sql)
        End Function

        ''' <summary>The base configuration shipped with the site: the message templates, as a data set whose
        ''' tables are named by their AutoprovConsts.dbTables name.</summary>
        Private Shared ReadOnly Property BaseConfigurationFile As String
            Get
                ' The file lies under the application's base directory, the site root, not under
                ' the APP_DATA_FOLDER setting that Log writes to.
                Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App_Data", "base_configuration.xml")
            End Get
        End Property

        ''' <summary>True while the database holds no message at all (a new database) and the site has its
        ''' base configuration.</summary>
        Public Shared ReadOnly Property ImportBaseConfiguration As Boolean
            Get
                ' The file check comes first, so a site without the file never queries the
                ' database here.
                If Not IO.File.Exists(BaseConfigurationFile) Then Return False
                ' The count runs on the physical messages table, with no condition.
                Return SQL2.SELECT_COUNT_FROM_TABLE(DB.GetTableName(dbTables.Messages), "") = 0
            End Get
        End Property

        ''' <summary>The base configuration in the form Queries2.ImportExport.ImportData reads (a serialized data
        ''' set whose tables carry the physical table names).</summary>
        Public Shared ReadOnly Property BaseConfigurationData As Byte()
            Get
                Using ds As New DataSet
                    ds.ReadXml(BaseConfigurationFile)
                    For Each dt As DataTable In ds.Tables
                        ' Each table of the file is named by its dbTables member, matched
                        ' case-insensitively, and is renamed to the physical name: Messages
                        ' becomes ninja_messages. A name that is no member makes Enum.Parse throw,
                        ' and the property fails.
                        dt.TableName = DB.GetTableName(CType([Enum].Parse(GetType(dbTables), dt.TableName, True), dbTables))
                    Next
                    Return HelpersObnorelPublic.Data.SerializeDataset(ds, True, "<dataset-password>")
                End Using
            End Get
        End Property

        ''' <summary>Adds an active configuration row (empty values) when there is none.</summary>
        Public Shared Sub CheckDefaultConfig()
            Dim tableName As String = DB.GetTableName(dbTables.Configuration)
            ' Only an active row that is not deleted counts; when the only rows are inactive or
            ' deleted, they stay, and a new active row is added beside them.
            If SQL2.SELECT_COUNT_FROM_TABLE(tableName, "active=1 AND Deleted=0") > 0 Then Return

            Dim fields As New List(Of SQL2.FieldValue)
            fields.Add(New SQL2.FieldValue("active", 1))
            fields.Add(New SQL2.FieldValue("AprTemplatePath", ""))
            fields.Add(New SQL2.FieldValue("DownloadContentType", ""))
            fields.Add(New SQL2.FieldValue("DownloadFileName", ""))
            fields.Add(New SQL2.FieldValue("UseCryptedParams", 0))
            fields.Add(New SQL2.FieldValue("Deleted", 0))
            ' The new row gets a fresh NewGUID(32) key, and a failed save throws at once, unlike
            ' CheckDbTables, which collects its failures.
            If Not SQL2.SaveRow(tableName, fields, "GUID", HelpersObnorelPublic.Common.NewGUID(32), True) Then
                Throw New Exception("The default configuration could not be saved in " & tableName)
            End If
        End Sub

        ''' <summary>Adds the super admin agent "admin" (password "admin") when there is no agent that is not
        ''' deleted, so that the first user can log in.</summary>
        Public Shared Sub CheckDefaultAgent()
            Dim tableName As String = DB.GetTableName(dbTables.Agents)
            ' The condition is only Deleted=0, so inactive agents still count: when every agent is
            ' inactive but not deleted, no admin is added.
            If SQL2.SELECT_COUNT_FROM_TABLE(tableName, "Deleted=0") > 0 Then Return

            Dim fields As New List(Of SQL2.FieldValue)
            fields.Add(New SQL2.FieldValue("active", 1))
            ' Only isSuperAdmin is set; AgentType and IsActive are not in the list, so they keep
            ' their column defaults, 0 and 1.
            fields.Add(New SQL2.FieldValue("isSuperAdmin", 1))
            fields.Add(New SQL2.FieldValue("Rights", ""))
            fields.Add(New SQL2.FieldValue("Schemes", ""))
            fields.Add(New SQL2.FieldValue("LoginName", "admin"))
            fields.Add(New SQL2.FieldValue("LoginPsw", "admin"))
            fields.Add(New SQL2.FieldValue("Salutation", 0))
            fields.Add(New SQL2.FieldValue("Firstname", ""))
            fields.Add(New SQL2.FieldValue("Lastname", "Administrator"))
            fields.Add(New SQL2.FieldValue("Email", ""))
            fields.Add(New SQL2.FieldValue("Deleted", 0))
            ' As with the configuration row, a failed save throws, so the caller does not go on
            ' without an agent.
            If Not SQL2.SaveRow(tableName, fields, "GUID", HelpersObnorelPublic.Common.NewGUID(32), True) Then
                Throw New Exception("The default agent could not be saved in " & tableName)
            End If
        End Sub

    End Class

End Namespace
