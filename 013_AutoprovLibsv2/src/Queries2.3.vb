' Reads, copies and deletes scheme, group and account rows through the SQL2 helpers, looking up
' each table name with DB.GetTableName and doubling single quotes in filter values before placing
' them inside SQL literals. Copying works from the top down: the parent row is saved under a fresh
' GUID from NewGUID(32), then its child rows are read under the old parent and written in batches
' carrying the new parent's GUID. Parallel lists of old and new GUIDs carry that mapping down from
' groups to accounts and then to credentials. Deletion clears the parent row and then the tables
' keyed to it. The other members read or flip single scheme columns and list the setup executables
' found in the templates folder.
Imports HelpersObnorelPublic
Imports HelpersAutoprov

Partial Public Class Queries2
#Region "Schemes"
    Partial Public Class Schemes
        ''' <summary>
        ''' Copies a scheme row under a new GUID, then its files and two kinds of params, and on
        ''' request its non-deleted groups and, within that step, their accounts and credentials.
        ''' newSchemeGUID is assigned only when the source row is found; otherwise nothing is
        ''' written, the ByRef value stays as the caller passed it, and the function still returns
        ''' True. duplicateAccounts has an effect only together with duplicateGroups, because the
        ''' accounts step sits inside the groups branch.
        ''' </summary>
        Public Shared Function duplicateScheme(ByVal schemeGUID As String, ByRef newSchemeGUID As String, ByVal duplicateGroups As Boolean, ByVal duplicateAccounts As Boolean) As Boolean
            Dim drScheme As DataRow = SQL2.SELECT_ROW_FROM_TABLE(DB.GetTableName(AutoprovConsts.dbTables.Schemes), schemeGUID, "GUID", "")
            If Not drScheme Is Nothing Then
                Dim acsPassword As String
                Dim description As String
                ' The copy gets its own GUID and a newly generated ACS password instead of the
                ' source's password.
                newSchemeGUID = HelpersObnorelPublic.Common.NewGUID(32)
                acsPassword = HelpersObnorelPublic.Common.NewGUID(32)
                ' The description gets a suffix, so a scheme described as Main becomes "Main
                ' [DUPL]".
                description = String.Format("{0} [DUPL]", drScheme("description"))
                ' Every other scheme column, including the source's deleted flag, is passed
                ' through unchanged; pollIndex and fetchUrlSequence are cast from the stored
                ' values to their enum types.
                Schemes.Save(newSchemeGUID, description, drScheme("active"), drScheme("isBrand"), acsPassword, drScheme("disablePoll"), drScheme("pollTimer"), drScheme("priorPoll"), CType(drScheme("pollIndex"), AutoprovConsts.Polls), drScheme("brandId"), drScheme("setupTemplate"), drScheme("ACSActive"), drScheme("ACSServer"), drScheme("maxLicences"), drScheme("validUntil"), drScheme("trialDays"), drScheme("forceDisplayName"), drScheme("forceUsername"), drScheme("forceAuthUsername"), drScheme("forcePassword"), CType(drScheme("fetchUrlSequence"), AutoprovConsts.fetchUrlSequence), drScheme("deleted"), True)
                ' Each file row is rebuilt with the new SchemeGUID, the same name, size and bytes,
                ' and the current time as CreatedDate, and all of them go to the table in one
                ' SaveMultiRows call.
                Dim dtFilesRefreshed As DataTable = Files.GetFiles(schemeGUID, True)
                Dim fieldsValuesFiles As List(Of List(Of SQL2.FieldValue))
                fieldsValuesFiles = New List(Of List(Of SQL2.FieldValue))
                Dim fieldsValues As List(Of SQL2.FieldValue)
                Dim drFile As DataRow
                For Each drFile In dtFilesRefreshed.Rows
                    fieldsValues = New List(Of SQL2.FieldValue)
                    fieldsValues.Add(New SQL2.FieldValue("SchemeGUID", newSchemeGUID))
                    fieldsValues.Add(New SQL2.FieldValue("FileName", drFile("FileName")))
                    fieldsValues.Add(New SQL2.FieldValue("FileSize", drFile("FileSize")))
                    fieldsValues.Add(New SQL2.FieldValue("FileBytes", drFile("FileBytes")))
                    fieldsValues.Add(New SQL2.FieldValue("CreatedDate", Now()))
                    fieldsValuesFiles.Add(fieldsValues)
                Next
                Dim tableNameFiles As String = DB.GetTableName(AutoprovConsts.dbTables.SchemeFiles)
                SQL2.SaveMultiRows(tableNameFiles, fieldsValuesFiles, "GUID", GetType(String), 0)

                Dim dtParams As DataTable
                ' Only the DefaultModificationsRemove and DefaultModificationsDefault params are
                ' copied; Merge appends the second set's rows to the first table, so a single loop
                ' handles both.
                dtParams = Params.getParams_DT(schemeGUID, AutoprovConsts.ParamsTypes.DefaultModificationsRemove, False)
                dtParams.Merge(Params.getParams_DT(schemeGUID, AutoprovConsts.ParamsTypes.DefaultModificationsDefault, False))

                ' The batch list is replaced here, so the params batch does not send the file rows
                ' again.
                fieldsValuesFiles = New List(Of List(Of SQL2.FieldValue))

                Dim tableNameParams As String
                Dim drTableParams As DataRow
                For Each drTableParams In dtParams.Rows
                    fieldsValues = New List(Of SQL2.FieldValue)
                    fieldsValues.Add(New SQL2.FieldValue("SchemeGUID", newSchemeGUID))
                    fieldsValues.Add(New SQL2.FieldValue("active", drTableParams("active")))
                    fieldsValues.Add(New SQL2.FieldValue("paramsType", drTableParams("paramsType")))
                    fieldsValues.Add(New SQL2.FieldValue("lcid", drTableParams("lcid")))
                    fieldsValues.Add(New SQL2.FieldValue("params", drTableParams("params")))
                    fieldsValues.Add(New SQL2.FieldValue("messageType", drTableParams("messageType")))
                    fieldsValuesFiles.Add(fieldsValues)
                Next
                tableNameParams = DB.GetTableName(AutoprovConsts.dbTables.Params)
                SQL2.SaveMultiRows(tableNameParams, fieldsValuesFiles, "GUID", GetType(String), 0)
                If duplicateGroups Then
                    Dim tableNameGroups As String = String.Format(DB.GetTableName(AutoprovConsts.dbTables.Groups))
                    Dim tableNameAccounts As String = String.Format(DB.GetTableName(AutoprovConsts.dbTables.Accounts))

                    Dim whereStr As String
                    ' The same filter is reused for groups and accounts, so only rows of the
                    ' source scheme with Deleted=0 are copied; single quotes in the GUID are
                    ' doubled to keep it inside the SQL literal.
                    whereStr = String.Format("SchemeGUID='{0}' AND Deleted=0", Replace(schemeGUID, "'", "''"))
                    ' These lists run in parallel: the old group GUID at index i matches the new
                    ' GUID at the same index, and the accounts loop uses that match to move each
                    ' account under its new group.
                    Dim al_OldGuids, al_NewGuids As ArrayList
                    al_OldGuids = New ArrayList
                    al_NewGuids = New ArrayList
                    Dim groupGUID As String

                    Dim fieldsValuesGroup As List(Of SQL2.FieldValue)
                    fieldsValuesFiles = New List(Of List(Of SQL2.FieldValue))
                    ' Groups are saved and mapped before accounts are read, because each account
                    ' copy needs the new GUID of its group.
                    For Each drTableGroup As DataRow In SQL2.SELECT_FROM_TABLE(tableNameGroups, whereStr, "").Rows
                        groupGUID = HelpersObnorelPublic.Common.NewGUID(32)
                        al_OldGuids.Add(drTableGroup("GUID"))
                        al_NewGuids.Add(groupGUID)

                        fieldsValuesGroup = New List(Of SQL2.FieldValue)
                        fieldsValuesGroup.Add(New SQL2.FieldValue("GUID", groupGUID))
                        fieldsValuesGroup.Add(New SQL2.FieldValue("SchemeGUID", newSchemeGUID))
                        fieldsValuesGroup.Add(New SQL2.FieldValue("active", drTableGroup("active")))
                        fieldsValuesGroup.Add(New SQL2.FieldValue("description", drTableGroup("description")))
                        fieldsValuesGroup.Add(New SQL2.FieldValue("priorPoll", drTableGroup("priorPoll")))
                        fieldsValuesGroup.Add(New SQL2.FieldValue("pollIndex", drTableGroup("pollIndex")))
                        fieldsValuesGroup.Add(New SQL2.FieldValue("params", drTableGroup("Params")))
                        fieldsValuesFiles.Add(fieldsValuesGroup)
                    Next
                    SQL2.SaveMultiRows(tableNameGroups, fieldsValuesFiles, "GUID", GetType(String), 0)

                    If duplicateAccounts Then
                        Dim al_OldGuidsAccounts, al_NewGuids_Accounts As ArrayList
                        al_OldGuidsAccounts = New ArrayList
                        al_NewGuids_Accounts = New ArrayList

                        Dim accountGUID As String
                        Dim newGroupGUID As String

                        Dim fieldsValuesAccounts As List(Of SQL2.FieldValue)
                        fieldsValuesFiles = New List(Of List(Of SQL2.FieldValue))
                        For Each drTableAccount As DataRow In SQL2.SELECT_FROM_TABLE(tableNameAccounts, whereStr, "").Rows
                            ' Finds the account's old group in al_OldGuids and takes the new GUID
                            ' at the same index. If the account's group was not copied, for
                            ' example because that group has Deleted set while the account does
                            ' not, IndexOf returns -1, and reading an ArrayList at -1 throws
                            ' ArgumentOutOfRangeException.
                            newGroupGUID = al_NewGuids(al_OldGuids.IndexOf(drTableAccount("GroupGUID")))
                            accountGUID = HelpersObnorelPublic.Common.NewGUID(32)

                            ' Old and new account GUIDs are kept in matching order for the
                            ' credentials step after the batch is saved.
                            al_OldGuidsAccounts.Add(drTableAccount("GUID"))
                            al_NewGuids_Accounts.Add(accountGUID)

                            fieldsValuesAccounts = New List(Of SQL2.FieldValue)
                            fieldsValuesAccounts.Add(New SQL2.FieldValue("GUID", accountGUID))
                            fieldsValuesAccounts.Add(New SQL2.FieldValue("SchemeGUID", newSchemeGUID))
                            fieldsValuesAccounts.Add(New SQL2.FieldValue("GroupGUID", newGroupGUID))
                            fieldsValuesAccounts.Add(New SQL2.FieldValue("active", drTableAccount("active")))
                            fieldsValuesAccounts.Add(New SQL2.FieldValue("description", drTableAccount("description")))
                            fieldsValuesAccounts.Add(New SQL2.FieldValue("pollIndex", drTableAccount("pollIndex")))
                            fieldsValuesAccounts.Add(New SQL2.FieldValue("intUsername", drTableAccount("intUsername")))
                            fieldsValuesAccounts.Add(New SQL2.FieldValue("intPassword", drTableAccount("intPassword")))
                            fieldsValuesAccounts.Add(New SQL2.FieldValue("pcInfo", drTableAccount("pcInfo")))
                            fieldsValuesFiles.Add(fieldsValuesAccounts)
                        Next
                        SQL2.SaveMultiRows(tableNameAccounts, fieldsValuesFiles, "GUID", GetType(String), 0)

                        ' Passes the old and new account GUIDs as parallel lists, index for index,
                        ' after the accounts batch has been written.
                        Accounts.DuplicateCredentials(al_OldGuidsAccounts, al_NewGuids_Accounts)
                    End If
                End If
            End If
            ' Reached on every path, so True does not show whether a copy was made.
            Return True
        End Function
        ''' <summary>
        ''' Deletes the scheme row by GUID and then, by SchemeGUID, its rows in files, groups and
        ''' params, with accounts removed through Accounts.RemoveAccounts_FromScheme; the result is
        ''' always True.
        ''' </summary>
        Public Shared Function RemoveScheme(ByVal schemeGUID As String) As Boolean
            Common.DELETE_FROM_TABLE("Queries.Schemes.RemoveScheme()", AutoprovConsts.dbTables.Schemes, schemeGUID, "GUID")
            Common.DELETE_FROM_TABLE("Queries.Schemes.RemoveScheme()", AutoprovConsts.dbTables.SchemeFiles, schemeGUID, "SchemeGUID")
            Common.DELETE_FROM_TABLE("Queries.Schemes.RemoveScheme()", AutoprovConsts.dbTables.Groups, schemeGUID, "SchemeGUID")
            Accounts.RemoveAccounts_FromScheme(schemeGUID)
            Common.DELETE_FROM_TABLE("Queries.Schemes.RemoveScheme()", AutoprovConsts.dbTables.Params, schemeGUID, "SchemeGUID")
            Return True
        End Function
        Public Shared Function GetPollTimer(ByVal schemeGUID As String) As Integer
            ' Reads the PollTimer column of the scheme whose GUID matches, with single quotes in
            ' the GUID doubled, and converts the value with CInt.
            Dim pollTimer As Integer = CInt(SQL2.SELECT_SCALAR_FROM_TABLE(dbTable, "PollTimer", String.Format("GUID='{0}'", Replace(schemeGUID, "'", "''")), GetType(Integer)))
            Return pollTimer
        End Function
        ''' <summary>
        ''' Returns the largest poll timer among schemes that are not deleted, are active, are not
        ''' brands, and whose ValidUntil either equals 31 December 1899 or falls on today or later.
        ''' Each date literal uses the syntax of the database in use: quoted strings for MySQL,
        ''' values between # signs for Access, and SQLiteDate output for SQLite.
        ''' </summary>
        Public Shared Function GetMaxPollTimer() As Integer
            Dim dbType As SQL2.dbTypes = SQL2.GetDbType()
            Dim maxPollTimer As Integer
            Dim query As New Text.StringBuilder
            query.AppendFormat("SELECT MAX(pollTimer) FROM {0}", dbTable)
            query.Append(" WHERE Deleted=0 ")
            query.Append(" AND active=1 ")
            query.Append(" AND isBrand=0")
            query.Append(" AND ")
            If dbType = SQL2.dbTypes.MySql Then
                query.AppendFormat(" (ValidUntil='{0}' OR ValidUntil>='{1}')", HelpersObnorelPublic.Common.MySqlDate(New Date(1899, 12, 31), False), HelpersObnorelPublic.Common.MySqlDate(Today, False))
            ElseIf dbType = SQL2.dbTypes.ACCESS Then
                query.AppendFormat(" (ValidUntil=#{0}# OR ValidUntil>=#{1}#)", HelpersObnorelPublic.Common.OleDbDate(New Date(1899, 12, 31), False), HelpersObnorelPublic.Common.OleDbDate(Today, False))
            ElseIf dbType = SQL2.dbTypes.SQLite Then
                query.AppendFormat(" (ValidUntil={0} OR ValidUntil>={1})", HelpersObnorelPublic.Common.SQLiteDate(New Date(1899, 12, 31)), HelpersObnorelPublic.Common.SQLiteDate(Today))
            End If
            maxPollTimer = CInt(SQL2.SELECT_SCALAR_FROM_TABLE(query.ToString(), GetType(Integer)))

            Return maxPollTimer
        End Function
        ''' <summary>
        ''' Reads IsBrand for the scheme and writes back the opposite value: 1 becomes 0, and any
        ''' other value, such as 0 or 2, becomes 1. Only the isBrand column is saved, keyed by GUID,
        ''' and the result is whatever SaveRow returns.
        ''' </summary>
        Public Shared Function ToggleIsBrand(ByVal schemeGUID As String) As Boolean
            Dim isBrand As Integer
            isBrand = CInt(SQL2.SELECT_SCALAR_FROM_TABLE(dbTable, "IsBrand", String.Format("GUID='{0}'", Replace(schemeGUID, "'", "''")), GetType(Integer)))
            isBrand = CType(IIf(isBrand = 1, 0, 1), Integer)

            Dim fieldsValues As New ArrayList
            fieldsValues.Add(New SQL2.FieldValue("isBrand", isBrand))
            Dim ok As Boolean = SQL2.SaveRow(dbTable, fieldsValues, "GUID", schemeGUID, False)
            Return ok
        End Function
        ''' <summary>
        ''' Collects the setup executables from the Templates folder under the app data folder for
        ''' each enabled brand in the license. A file belongs to a brand when its name matches the
        ''' brand name followed by *.exe, searched in the top folder only; product and file versions
        ''' come from the file's version resource.
        ''' </summary>
        Public Shared Function GetSetupTemplates(ByVal licenseBrands As List(Of XLicense.LicBrand)) As List(Of Structures.SetupTemplate)
            Dim setupTemplates As New List(Of Structures.SetupTemplate)

            ' The folder is created when it is missing, so GetFiles below finds no files instead
            ' of throwing DirectoryNotFoundException.
            Dim di As New IO.DirectoryInfo(Consts.ConfigManager.APP_DATA_FOLDER & "Templates\")
            If Not IO.Directory.Exists(di.FullName) Then
                IO.Directory.CreateDirectory(di.FullName)
            End If
            For Each brand As XLicense.LicBrand In licenseBrands
                If brand.Enabled Then
                    For Each file As IO.FileInfo In di.GetFiles(String.Format("{0}*.exe", brand.BrandName), IO.SearchOption.TopDirectoryOnly)
                        Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(file.FullName)

                        Dim objtemp As New Structures.SetupTemplate
                        objtemp.BrandID = brand.BrandID
                        objtemp.BrandName = brand.BrandName
                        objtemp.Version = versionInfo.ProductVersion
                        objtemp.Build = versionInfo.FileVersion
                        objtemp.FilePath = file.FullName
                        With objtemp
                            .SetValues()
                        End With
                        ' Templates below the 6005003 threshold, or with a non-numeric Build, are
                        ' dropped; the numeric check also keeps CInt in the sort from throwing on
                        ' an unparsable build.
                        If objtemp.IntSoftwareVersion >= 6005003 And IsNumeric(objtemp.Build) Then
                            setupTemplates.Add(objtemp)
                        End If
                    Next
                End If
            Next

            ' Sorts by BrandID, then by build number with the highest first, compared as numbers:
            ' builds "120" and "95" put 120 before 95, while a string sort would put "95" first.
            setupTemplates = setupTemplates.OrderBy(Function(x) x.BrandID).ThenByDescending(Function(x) CInt(x.Build)).ToList

            Return setupTemplates
        End Function
    End Class
#End Region

#Region "Groups"
    Public Class Groups
        ''' <summary>
        ''' Saves one group row keyed by its GUID and stores pollIndex as its integer value. The
        ''' Deleted column is written only when saveDeleted is True, so a caller can save the row
        ''' without changing that column.
        ''' </summary>
        Public Shared Function Save(groupGUID As String, schemeGUID As String, active As Integer, description As String, priorPoll As Integer, pollIndex As AutoprovConsts.Polls, params As String, deleted As Integer, saveDeleted As Boolean) As Boolean
            Dim fieldsValues As New ArrayList
            fieldsValues.Add(New SQL2.FieldValue("GUID", groupGUID))
            fieldsValues.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldsValues.Add(New SQL2.FieldValue("active", active))
            fieldsValues.Add(New SQL2.FieldValue("description", description))
            fieldsValues.Add(New SQL2.FieldValue("priorPoll", priorPoll))
            fieldsValues.Add(New SQL2.FieldValue("pollIndex", CInt(pollIndex)))
            fieldsValues.Add(New SQL2.FieldValue("params", params))
            If saveDeleted Then
                fieldsValues.Add(New SQL2.FieldValue("Deleted", deleted))
            End If
            Dim tableName As String = DB.GetTableName(AutoprovConsts.dbTables.Groups)
            Dim ok As Boolean = SQL2.SaveRow(tableName, fieldsValues, "GUID", groupGUID, False)
            Return ok
        End Function
        ''' <summary>
        ''' Returns the non-deleted groups of a scheme. With addEmptyRow, an extra row with empty
        ''' GUID and description and Deleted 0 is inserted at index 0, ahead of the database rows;
        ''' that row exists only in the returned table.
        ''' </summary>
        Public Shared Function getGroups(ByVal schemeGUID As String, ByVal addEmptyRow As Boolean) As DataTable
            Dim dt As DataTable
            Dim sql As New System.Text.StringBuilder
            sql.AppendFormat("SELECT * FROM {0}", DB.GetTableName(AutoprovConsts.dbTables.Groups))
            sql.AppendFormat(" WHERE SchemeGUID='{0}'", Replace(schemeGUID, "'", "''"))
            sql.Append(" AND Deleted=0")
            dt = SQL2.GetDataTable(sql.ToString())
            If addEmptyRow Then
                Dim dr As DataRow = dt.NewRow()
                dr("GUID") = ""
                dr("description") = ""
                dr("Deleted") = 0
                dt.Rows.InsertAt(dr, 0)
            End If
            Return dt
        End Function
        ''' <summary>
        ''' Builds a DataSet with three tables named Groups, Accounts and Polls. When deletedGroups
        ''' is True, only groups with Deleted=0 are read; when it is False, every group of the
        ''' scheme is returned. boolActive and boolPriorPoll hold CBool of the integer columns, so 0
        ''' gives False and any other number gives True.
        ''' </summary>
        Public Shared Function getGroups(ByVal schemeGUID As String, ByVal deletedGroups As Boolean, ByVal deletedAccounts As Boolean, ByVal alphaIndex As String, ByVal filter As Consts.Filter.Accounts) As DataSet
            Dim sql As String = ""
            Dim ds_Out As New DataSet
            sql = "SELECT * FROM " & DB.GetTableName(AutoprovConsts.dbTables.Groups)
            sql += " WHERE SchemeGUID='" & Replace(schemeGUID, "'", "''") & "'"
            If deletedGroups Then
                sql += " AND Deleted=0"
            End If
            Dim dt_Groups As DataTable = SQL2.GetDataTable(sql)
            dt_Groups.Columns.Add(New DataColumn("boolActive", GetType(Boolean)))
            dt_Groups.Columns.Add(New DataColumn("boolPriorPoll", GetType(Boolean)))
            For Each drGroup As DataRow In dt_Groups.Rows
                drGroup("boolActive") = CBool(drGroup("active"))
                drGroup("boolPriorPoll") = CBool(drGroup("priorPoll"))
            Next

            ' deletedAccounts, alphaIndex and filter affect only the account and poll tables taken
            ' from this call.
            Dim ds_Accounts As DataSet = Accounts.getAccounts(schemeGUID, "", False, deletedAccounts, alphaIndex, filter)

            ds_Out.Tables.Add(dt_Groups)
            ' Copy is needed because a DataTable can belong to only one DataSet; adding the tables
            ' owned by ds_Accounts would throw an ArgumentException.
            ds_Out.Tables.Add(ds_Accounts.Tables("Accounts").Copy())
            ds_Out.Tables.Add(ds_Accounts.Tables("Polls").Copy())
            ' The tables are named by position, so callers can look them up as Groups, Accounts
            ' and Polls whatever name the query gave the first table.
            ds_Out.Tables(0).TableName = "Groups"
            ds_Out.Tables(1).TableName = "Accounts"
            ds_Out.Tables(2).TableName = "Polls"
            Return ds_Out
        End Function
        ''' <summary>
        ''' Copies a group into the same scheme under a new GUID and appends " (BIS)" to its
        ''' description, keeping its other columns, including the deleted flag. It then copies the
        ''' group's accounts that have Deleted=0 under the new group, along with their credentials.
        ''' Returns True whether or not the group was found.
        ''' </summary>
        Public Shared Function duplicateGroup(ByVal groupGUID As String) As Boolean
            Dim drGroup As DataRow = SQL2.SELECT_ROW_FROM_TABLE(DB.GetTableName(AutoprovConsts.dbTables.Groups), groupGUID, "GUID", "")
            If Not drGroup Is Nothing Then
                Dim schemeGUID, newGuid, description As String
                schemeGUID = drGroup("SchemeGUID")
                newGuid = HelpersObnorelPublic.Common.NewGUID(32)
                description = drGroup("description") & " (BIS)"
                Save(newGuid, schemeGUID, drGroup("active"), description, CInt(drGroup("priorPoll")), CType(drGroup("pollIndex"), AutoprovConsts.Polls), drGroup("params"), drGroup("deleted"), True)

                Dim tableNameAccounts As String = String.Format(DB.GetTableName(AutoprovConsts.dbTables.Accounts))
                Dim whereStr As String
                ' Only accounts of the source group with Deleted=0 are copied; each keeps its own
                ' SchemeGUID and gets a fresh GUID.
                whereStr = String.Format("GroupGUID='{0}' AND Deleted=0", Replace(groupGUID, "'", "''"))

                Dim accountGUID As String
                Dim fieldsValuesFiles As List(Of List(Of SQL2.FieldValue))
                fieldsValuesFiles = New List(Of List(Of SQL2.FieldValue))
                Dim fieldsValuesAccounts As List(Of SQL2.FieldValue)

                ' Old and new account GUIDs are kept in matching order and handed to
                ' DuplicateCredentials after the accounts batch is saved.
                Dim al_OldGuids, al_NewGuids As ArrayList
                al_OldGuids = New ArrayList
                al_NewGuids = New ArrayList
                For Each drTableAccount As DataRow In SQL2.SELECT_FROM_TABLE(tableNameAccounts, whereStr, "").Rows
                    accountGUID = HelpersObnorelPublic.Common.NewGUID(32)

                    al_OldGuids.Add(drTableAccount("GUID"))
                    al_NewGuids.Add(accountGUID)

                    fieldsValuesAccounts = New List(Of SQL2.FieldValue)
                    fieldsValuesAccounts.Add(New SQL2.FieldValue("GUID", accountGUID))
                    fieldsValuesAccounts.Add(New SQL2.FieldValue("SchemeGUID", drTableAccount("schemeGUID")))
                    fieldsValuesAccounts.Add(New SQL2.FieldValue("GroupGUID", newGuid))
                    fieldsValuesAccounts.Add(New SQL2.FieldValue("active", drTableAccount("active")))
                    fieldsValuesAccounts.Add(New SQL2.FieldValue("description", drTableAccount("description")))
                    fieldsValuesAccounts.Add(New SQL2.FieldValue("pollIndex", drTableAccount("pollIndex")))
                    fieldsValuesAccounts.Add(New SQL2.FieldValue("intUsername", drTableAccount("intUsername")))
                    fieldsValuesAccounts.Add(New SQL2.FieldValue("intPassword", drTableAccount("intPassword")))
                    fieldsValuesAccounts.Add(New SQL2.FieldValue("pcInfo", drTableAccount("pcInfo")))
                    fieldsValuesFiles.Add(fieldsValuesAccounts)
                Next
                SQL2.SaveMultiRows(tableNameAccounts, fieldsValuesFiles, "GUID", GetType(String), 0)

                Accounts.DuplicateCredentials(al_OldGuids, al_NewGuids)
            End If
            Return True
        End Function
        ''' <summary>
        ''' Deletes the group row by GUID and its accounts through
        ''' Accounts.RemoveAccounts_FromGroup; the result is always True.
        ''' </summary>
        Public Shared Function RemoveGroup(ByVal groupGUID As String) As Boolean
            Common.DELETE_FROM_TABLE("Queries.Groups.RemoveGroup()", AutoprovConsts.dbTables.Groups, groupGUID, "GUID")
            Accounts.RemoveAccounts_FromGroup(groupGUID)
            Return True
        End Function
    End Class
#End Region

#Region "Accounts"
    Partial Public Class Accounts
        ''' <summary>
        ''' These are evaluated once, when the Accounts class is first initialised, so they keep the
        ''' names DB.GetTableName returned at that moment.
        ''' </summary>
        Private Shared tableNameGroups As String = DB.GetTableName(AutoprovConsts.dbTables.Groups)
        Private Shared tableNameAccounts As String = DB.GetTableName(AutoprovConsts.dbTables.Accounts)
        Private Shared tableNameCredentials As String = DB.GetTableName(AutoprovConsts.dbTables.Credentials)

    End Class
#End Region
End Class
