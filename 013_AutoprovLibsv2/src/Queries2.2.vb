' Persists and reads the provisioning data of agents, schemes, configuration and device accounts,
' building SQL filter text and field lists that it hands to the shared SQL2 helpers. Reads return
' DataRow, DataTable or typed Scheme lists; writes collect FieldValue pairs into an ArrayList and
' call SaveRow keyed on the GUID column. The import routine reads a dump file, decrypts it, splits
' it into INSERT statements and replays each account row through Accounts.Save and
' Accounts.SaveCredentials. Scheme listing first normalises the brandId of non-brand schemes
' against the license brands, then filters, maps and flags the rows. Table names are resolved once
' into shared fields per class.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Collections.Generic

Partial Public Class Queries2
    Partial Public Class ImportExport_OldForm
        ''' <summary>
        ''' Returns True whenever the loop finishes; the outcome of each Save and SaveCredentials
        ''' call is not checked, so a True result does not mean every row was stored.
        ''' </summary>
        Public Shared Function SplitAccountsAndCredentials(ByVal dumpPath As String) As Boolean
            Dim logFilePath As String = ""
            Dim content As String = HelpersObnorelPublic.InOut.FileToString(logFilePath, dumpPath)
            ' The file content is decrypted as a whole before splitting, so the statement
            ' delimiter only appears after decryption.
            content = HelpersAutoprov.HelpersNinjaTools.DecryptString(content)
            Dim arrList As New ArrayList
            ' Each piece between "%SQL_STATMENT_END%" markers is treated as one statement; pieces
            ' that do not start with the ninja_accounts INSERT prefix are skipped.
            For Each line As String In Split(content, "%SQL_STATMENT_END%")
                ' String comparison with "" is True only for a non-empty piece, which drops the
                ' empty tail after the last delimiter.
                If line > "" Then
                    If line.StartsWith("INSERT INTO ninja_accounts") Then
                        ' Keeps only the text after the opening quote of the value list, e.g.
                        ' "INSERT INTO ninja_accounts (...) VALUES ('a','b');" becomes "a','b');".
                        line = line.Substring(line.IndexOf("VALUES ('") + "VALUES ('".Length)
                        ' Removes every "');" in the text, not just the trailing one, so a value
                        ' containing that sequence would be altered.
                        line = Replace(line, "');", "")
                        ' Splitting on "','" turns "a','b" into {"a", "b"}; a value that itself
                        ' contains "','" would shift all later positions.
                        Dim fieldsArr() As String = Split(line, "','")
                        If fieldsArr.Length > 0 Then



                            ' Field positions follow the column order of the dumped INSERT: 0 to 9
                            ' are read here, 10 to 13 are skipped, and 14 to 18 follow below.
                            Dim ninja_login_name As String = fieldsArr(0)
                            Dim displayName As String = IIf((fieldsArr.Length > 1), fieldsArr(1), "")
                            Dim accountUsername As String = IIf((fieldsArr.Length > 2), fieldsArr(2), "")
                            Dim accountType As String = IIf((fieldsArr.Length > 3), fieldsArr(3), "")

                            Dim password As String = IIf((fieldsArr.Length > 4), fieldsArr(4), "")
                            Dim authUsername As String = IIf((fieldsArr.Length > 5), fieldsArr(5), "")
                            Dim realm As String = IIf((fieldsArr.Length > 6), fieldsArr(6), "")

                            Dim serverGateway As String = IIf((fieldsArr.Length > 7), fieldsArr(7), "")
                            Dim schemeGUID As String = IIf((fieldsArr.Length > 8), fieldsArr(8), "")
                            Dim serverOutbound As String = IIf((fieldsArr.Length > 9), fieldsArr(9), "")

                            Dim regState As String = IIf((fieldsArr.Length > 14), fieldsArr(14), "")
                            Dim hostport As String = IIf((fieldsArr.Length > 15), fieldsArr(15), "")
                            Dim transport As String = IIf((fieldsArr.Length > 16), fieldsArr(16), "")
                            Dim sipUrl As String = IIf((fieldsArr.Length > 17), fieldsArr(17), "")
                            Dim Summary As String = IIf((fieldsArr.Length > 18), fieldsArr(18), "")

                            ' The account row is stored under its login name with the two True
                            ' flags fixed; the argument order differs from the field order above
                            ' (hostport comes before serverGateway).
                            Queries2.Accounts.Save( _
                                ninja_login_name, _
                                displayName, _
                                accountUsername, _
                                accountType, _
                                hostport, _
                                serverGateway, _
                                schemeGUID, _
                                serverOutbound, _
                                transport, _
                                sipUrl, _
                                True, _
                                regState, _
                                True)

                            ' The credentials row gets a fresh GUID on every call and is tied to
                            ' the account through ninja_login_name and the fixed device account
                            ' index, so importing the same dump twice creates a second credentials
                            ' row per account.
                            Queries2.Accounts.SaveCredentials( _
                                HelpersObnorelPublic.Common.NewGUID(), _
                                ninja_login_name, _
                                Autoprov.Consts.App.DEVICE_ACCOUNT_INDEX, _
                                authUsername, _
                                realm, _
                                password, _
                                Summary)
                        End If


                    End If
                End If
            Next
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Holds the single active configuration row of the Configuration table.
    ''' </summary>
    Public Class Config

        ''' <summary>
        ''' Returns the row matching active=1 AND Deleted=0; if several rows match, which one is
        ''' returned is left to SELECT_ROW_FROM_TABLE.
        ''' </summary>
        Public Shared Function getConfiguration() As DataRow
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Configuration)
            Dim strWHERE As String = "active=1 AND Deleted=0"
            getConfiguration = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTable, strWHERE, True)
        End Function


        ''' <summary>
        ''' Writes the configuration row keyed on configGUID and always marks it active=1, so a
        ''' saved configuration is the one getConfiguration will find as long as it is not deleted.
        ''' </summary>
        Public Shared Function Save(ByVal configGUID As String, _
                             ByVal AprTemplatePath As String, _
                             ByVal DownloadContentType As String, _
                             ByVal DownloadFileName As String, _
                             ByVal UseCryptedParams As Integer) As Boolean


            Dim fv As New ArrayList
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("GUID", configGUID))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("active", 1))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("AprTemplatePath", AprTemplatePath))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("DownloadContentType", DownloadContentType))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("DownloadFileName", DownloadFileName))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("UseCryptedParams", UseCryptedParams))

            Save = HelpersObnorelPublic.SQL2.SaveRow(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Configuration), fv, "GUID", configGUID, False)

        End Function

    End Class
    ''' <summary>
    ''' Agent queries share tableName, which is resolved once when the class is first used.
    ''' </summary>
    Public Class Agents

        Private Shared tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Agents)

        ''' <summary>
        ''' "GUID&gt;''" matches every row with a non-empty GUID and gives the later " AND ..."
        ''' clauses something to attach to; the alpha index clause is appended as returned, results
        ''' sorted by Lastname ascending.
        ''' </summary>
        Public Shared Function GetAgents(ByVal getDeleted As Boolean, ByVal alphaIndex As String) As DataTable
            Dim strWHERE As New System.Text.StringBuilder
            strWHERE.Append("GUID>''")
            If Not getDeleted Then strWHERE.Append(" AND Deleted=0")
            strWHERE.Append(Queries2.Common.AppendAlphaIndexSearch(alphaIndex, Queries2.Common.alphaIndexSearchFields.LoginName, True))
            Return HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(tableName, "*", "Lastname", HelpersObnorelPublic.SQL2.OrderBY.ASC, strWHERE.ToString, 0)
        End Function

        ''' <summary>
        ''' Returns only non-deleted agents that are not super admins, as GUID plus a combined Name
        ''' column.
        ''' </summary>
        Public Shared Function GetAgents_NamesList() As DataTable
            Dim strWHERE As String = String.Format("Deleted=0 AND isSuperAdmin=0")
            Dim dt As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(tableName, "GUID, Firstname, Lastname", "Lastname", HelpersObnorelPublic.SQL2.OrderBY.ASC, strWHERE, 0)
            dt.Columns.Add(New DataColumn("Name", GetType(String)))
            For Each r As DataRow In dt.Rows
                ' A row with Lastname "B" and Firstname "A" gets Name "B, A"; the source columns
                ' are then removed, leaving GUID and Name.
                r("Name") = String.Format("{0}, {1}", r("Lastname"), r("Firstname"))
            Next
            dt.Columns.Remove("Lastname")
            dt.Columns.Remove("Firstname")
            Return dt
        End Function

        ''' <summary>
        ''' Looks up one agent row by its GUID column.
        ''' </summary>
        Public Shared Function GetAgent(ByVal agentGUID As String) As DataRow
            GetAgent = Queries2.Common.GetDataRow(AutoprovConsts.dbTables.Agents, agentGUID, "GUID")
        End Function

        ''' <summary>
        ''' Matches an agent only when it is active, not deleted, and both login name and password
        ''' are equal to the stored values.
        ''' </summary>
        Public Shared Function GetAgent(ByVal loginName As String, ByVal loginPsw As String) As DataRow
            Dim strWHERE As New System.Text.StringBuilder
            strWHERE.Append("Active=1")
            strWHERE.Append(" AND Deleted=0")
            ' Single quotes are doubled before being placed inside the quoted literal, e.g. O'Neil
            ' becomes O''Neil.
            strWHERE.AppendFormat(" AND LoginName='{0}'", Replace(loginName, "'", "''"))
            strWHERE.AppendFormat(" AND LoginPsw='{0}'", Replace(loginPsw, "'", "''"))
            GetAgent = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(tableName, strWHERE.ToString, True)
        End Function

        ''' <summary>
        ''' Reads the LoginPsw column of the agent with the given GUID and converts the scalar to
        ''' String.
        ''' </summary>
        Public Shared Function GetLoginPsw(ByVal agentGUID As String) As String
            GetLoginPsw = CStr(HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(tableName, "LoginPsw", String.Format("GUID='{0}'", Replace(agentGUID, "'", "''")), GetType(String)))
        End Function

        ''' <summary>
        ''' Deletes nothing: it returns True only when at least one other agent with IsActive=1 and
        ''' AgentType=0 exists, i.e. removing this agent would still leave such an agent.
        ''' </summary>
        Public Shared Function TryDeleteAgent(ByVal agentGUID As String) As Boolean
            ' Deleted agents are included in the loaded table, so the in-memory filter decides on
            ' IsActive alone; Select throws if the table has no IsActive or AgentType column.
            Dim dt As DataTable = GetAgents(True, "")
            Dim dr() As DataRow = dt.Select(String.Format("GUID<>'{0}' AND IsActive=1 AND AgentType={1}", Replace(agentGUID, "'", "''"), 0))
            TryDeleteAgent = dr.Length > 0
        End Function

        ''' <summary>
        ''' Returns True when a non-deleted agent other than agentGUID already uses loginName.
        ''' </summary>
        Public Shared Function IsUsedLoginName(ByVal agentGUID As String, ByVal loginName As String) As Boolean
            Dim where As New ArrayList
            where.Add(String.Format("LoginName='{0}'", Replace(loginName, "'", "''")))
            where.Add("Deleted=0")
            ' A non-empty agentGUID excludes the agent's own row, so re-saving an agent with its
            ' current name is not a conflict; an empty GUID, as for a new agent, checks every row.
            If agentGUID > "" Then where.Add(String.Format("GUID<>'{0}'", Replace(agentGUID, "'", "''")))

            IsUsedLoginName = HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(tableName, HelpersObnorelPublic.Common.ArrayToString(where, " AND ")) > 0

        End Function

        ''' <summary>
        ''' Writes one agent row keyed on agentGUID; the save flags decide whether Rights, Schemes,
        ''' LoginPsw and Deleted are included in the field list at all.
        ''' </summary>
        Public Shared Function Save(ByVal agentGUID As String, ByVal active As Integer, ByVal isSuperAdmin As Integer, ByVal rights As String, ByVal saveRights As Boolean, ByVal schemes As String, ByVal saveSchemes As Boolean, ByVal loginName As String, ByVal loginPsw As String, ByVal savePassword As Boolean, _
                                    ByVal Firstname As String, ByVal Lastname As String, ByVal Email As String, ByVal deleted As Integer, ByVal saveDeleted As Boolean) As Boolean

            Dim fv As New ArrayList
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("GUID", agentGUID))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("active", active))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("isSuperAdmin", isSuperAdmin))
            If saveRights Then fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Rights", rights))
            If saveSchemes Then fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Schemes", schemes))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("LoginName", loginName))
            ' With savePassword False the LoginPsw field is not passed to SaveRow, so an edit
            ' without a new password does not send the column.
            If savePassword Then fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("LoginPsw", loginPsw))
            ' Salutation is always written as 0, whatever the caller holds.
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Salutation", 0))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Firstname", Firstname))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Lastname", Lastname))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Email", Email))
            If saveDeleted Then fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Deleted", deleted))

            Return HelpersObnorelPublic.SQL2.SaveRow(tableName, fv, "GUID", agentGUID, False)

        End Function
        ''' <summary>
        ''' Sends only GUID and Schemes to SaveRow, leaving every other agent column out of the
        ''' write.
        ''' </summary>
        Public Shared Function UpdateSchemes(ByVal agentGUID As String, ByVal schemes As String) As Boolean


            Dim fv As New ArrayList
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("GUID", agentGUID))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Schemes", schemes))

            Return HelpersObnorelPublic.SQL2.SaveRow(tableName, fv, "GUID", agentGUID, False)

        End Function
    End Class

    ''' <summary>
    ''' Scheme list for the v2 structures; both table names are resolved once into shared fields.
    ''' </summary>
    Public Class SchemesV2

        Private Shared db_schemes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Schemes)
        Private Shared db_params As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Params)

        ''' <summary>
        ''' Assumes licenseBrands holds at least one brand, since Item(0) is read whenever
        ''' unassigned schemes exist and in the single-brand branch.
        ''' </summary>
        Private Shared Sub UpdateSchemesTable(ByVal licenseBrands As List(Of HelpersAutoprov.XLicense.LicBrand), ByVal softwareFolderPath As String)
            Dim where As String = "isBrand=0 AND brandId=0"
            ' Non-brand schemes still carrying brandId 0 are assigned the first license brand.
            If HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(db_schemes, where) > 0 Then
                HelpersObnorelPublic.SQL2.ExecuteCommand(String.Format("UPDATE {0} SET brandId={1} WHERE {2}", db_schemes, licenseBrands.Item(0).BrandID, where))
            End If
            ' With exactly one licensed brand, every non-brand scheme of another brand is moved to
            ' that brand and its software folder is removed.
            If licenseBrands.Count = 1 Then
                where = String.Format("isBrand=0 AND brandId<>{0}", licenseBrands.Item(0).BrandID)
                If HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(db_schemes, where) > 0 Then
                    ' The GUIDs are read before the UPDATE because afterwards the brandId<> filter
                    ' no longer matches those rows.
                    Dim deletedSchemesGUID As ArrayList = HelpersObnorelPublic.SQL2.GetArrayList(String.Format("SELECT GUID FROM {0} WHERE {1}", db_schemes, where))
                    HelpersObnorelPublic.SQL2.ExecuteCommand(String.Format("UPDATE {0} SET brandId={1} WHERE {2}", db_schemes, licenseBrands.Item(0).BrandID, where))
                    For Each schemeGUID As String In deletedSchemesGUID
                        ' The folder path is softwareFolderPath followed directly by the GUID,
                        ' e.g. "C:\sw\" and "abc" give "C:\sw\abc", so the caller's path must end
                        ' with a separator.
                        HelpersObnorelPublic.InOut.DeleteDirectory(String.Format("{0}{1}", softwareFolderPath, schemeGUID))
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs UpdateSchemesTable first so the filtered list already reflects any brand
        ''' reassignment, then filters, maps to Scheme objects, flags alternative setup templates
        ''' and sorts by Description.
        ''' </summary>
        Public Shared Function getSchemes(agentIsSuperAdmin As Boolean, allowedSchemes As ArrayList, onlyThisAgentGUID As String, ByVal isBrand As Boolean, ByVal deletedSchemes As Boolean, ByVal alphaIndex As String, ByVal licensePollTimer As Integer, ByVal licenseBrands As List(Of HelpersAutoprov.XLicense.LicBrand), ByVal softwareFolderPath As String) As List(Of AutoprovLibs.v2.Structures.DB.Scheme)
            UpdateSchemesTable(licenseBrands, softwareFolderPath)
            Dim where As New ArrayList
            where.Add(String.Format("isBrand={0}", IIf(isBrand, 1, 0)))
            ' The Deleted=0 filter is added when deletedSchemes is True.
            If deletedSchemes Then where.Add("Deleted=0")

            If Not agentIsSuperAdmin Then
                ' An empty allowed list gets one "" entry so the IN clause reads IN (''), which
                ' matches no scheme with a non-empty GUID; this also adds the entry to the
                ' caller's list.
                If allowedSchemes.Count = 0 Then allowedSchemes.Add("")
                where.Add(String.Format("GUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(allowedSchemes, ",", "'", "'")))
            ElseIf onlyThisAgentGUID > "" Then
                ' For a super admin restricted to one agent, the caller's list is emptied and a
                ' local list is built from the agent's semicolon-separated Schemes column.
                allowedSchemes.Clear()
                Dim drAgent As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Agents), onlyThisAgentGUID, "GUID", "")
                If Not drAgent Is Nothing Then allowedSchemes = HelpersObnorelPublic.Common.StringToArrayList(CStr(drAgent("Schemes")), ";", GetType(String))
                ' If the agent row is missing or its Schemes value is empty, the list falls back
                ' to IN ('') and no scheme is returned.
                If allowedSchemes.Count = 0 Then allowedSchemes.Add("")
                where.Add(String.Format("GUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(allowedSchemes, ",", "'", "'")))
            End If
            Dim alphaWhere As String = Queries2.Common.AppendAlphaIndexSearch(alphaIndex, Queries2.Common.alphaIndexSearchFields.Description, False)
            If alphaWhere > "" Then where.Add(alphaWhere)

            Dim dt As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_schemes, HelpersObnorelPublic.Common.ArrayToString(where, " AND "), "")

            ' Each DataTable row is mapped onto a Scheme object; the GUIDs collected next drive
            ' the params query.
            Dim list As List(Of AutoprovLibs.v2.Structures.DB.Scheme) = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.Scheme)(dt)
            Dim arrSchemeGUID As New ArrayList
            For Each scheme As AutoprovLibs.v2.Structures.DB.Scheme In list
                arrSchemeGUID.Add(scheme.GUID)
            Next

            ' The params query is skipped when no scheme matched, which also avoids an empty IN ()
            ' clause.
            If arrSchemeGUID.Count > 0 Then
                where = New ArrayList
                where.Add(String.Format("SchemeGUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(arrSchemeGUID, ",", "'", "'")))
                ' Only params rows of type 9 whose text contains the AlternativeSetup key are
                ' loaded, narrowing the rows parsed below.
                where.Add(String.Format("paramsType={0}", 9))
                ' Each backslash in the key path is replaced by four backslashes, and the "\n"
                ' before it is the literal two-character text, not a line break.
                where.Add(String.Format("params LIKE '%\n{0}%'", Replace("\CompilerValue\AlternativeSetup", "\", "\\\\")))
                dt = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_params, HelpersObnorelPublic.Common.ArrayToString(where, " AND "), "")
                Dim listParams As List(Of AutoprovLibs.v2.Structures.DB.Params) = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.Params)(dt)
                For Each drParams As AutoprovLibs.v2.Structures.DB.Params In listParams
                    ' The text match is only a pre-filter; the flag is set from the parsed value,
                    ' so a key present with an empty value gives False.
                    Dim libParams As New AutoprovLibs.v2.libParams(drParams.params)
                    Dim scheme As AutoprovLibs.v2.Structures.DB.Scheme = list.Find(Function(x As AutoprovLibs.v2.Structures.DB.Scheme) x.GUID = drParams.SchemeGUID)
                    ' Schemes without a matching params row keep their HasAlternativeSetupTemplate
                    ' value from the mapping.
                    If Not scheme Is Nothing Then scheme.HasAlternativeSetupTemplate = (AutoprovLibs.v2.libParams.GetParamValue(libParams.AprParams, "\CompilerValue\AlternativeSetup") > "")

                Next
            End If

            ' Sorting happens after flagging because OrderBy returns a new list.
            list = list.OrderBy(Function(x) x.Description).ToList
            Return list
        End Function

    End Class

    Partial Public Class Schemes
        ''' <summary>
        ''' Table name for the legacy scheme queries, resolved once.
        ''' </summary>
        Private Shared dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Schemes)

        ''' <summary>
        ''' Reads the MaxLicences column of the scheme with the given GUID as an Integer.
        ''' </summary>
        Public Shared Function GetMaxLicenses(ByVal schemeGUID As String) As Integer
            Dim strWHERE As String = String.Format("GUID='{0}'", Replace(schemeGUID, "'", "''"))
            GetMaxLicenses = HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTable, "MaxLicences", strWHERE, GetType(Integer))
        End Function

        ''' <summary>
        ''' Super admins get every non-deleted scheme; other agents only those in agentSchemes,
        ''' sorted by Description.
        ''' </summary>
        Public Shared Function getSchemesList(ByVal isSuperAdmin As Boolean, ByVal agentSchemes As ArrayList) As DataTable
            Dim strSelect As String = "GUID, Description, isBrand, brandId"
            Dim strWHERE As New System.Text.StringBuilder
            strWHERE.Append("GUID<>'' AND Deleted=0")
            If Not isSuperAdmin Then
                ' A null or empty agentSchemes list gives IN (''), which together with GUID<>''
                ' returns no rows.
                strWHERE.AppendFormat(" AND GUID IN ({0})", If(agentSchemes Is Nothing OrElse agentSchemes.Count = 0, "''", HelpersObnorelPublic.Common.ArrayToString(agentSchemes, ",", "'", "'")))
            End If

            getSchemesList = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTable, strSelect, "Description", HelpersObnorelPublic.SQL2.OrderBY.ASC, strWHERE.ToString, 0)
        End Function

        ''' <summary>
        ''' Writes every scheme column keyed on schemeGUID; only Deleted is optional, controlled by
        ''' saveDeleted.
        ''' </summary>
        Public Shared Function Save(ByVal schemeGUID As String, _
                                    ByVal description As String, ByVal active As Integer, ByVal isBrand As Integer, ByVal phoneId As String, ByVal disablePoll As Integer, ByVal pollTimer As Integer, ByVal priorPoll As Integer, ByVal pollIndex As AutoprovConsts.Polls, ByVal brandId As Integer, ByVal setupTemplate As String, ByVal ACSActive As Integer, ByVal ACSServer As String, _
                                    ByVal maxLicences As Integer, ByVal validUntil As Date, ByVal trialDays As Integer, ByVal forceDisplayName As Integer, ByVal forceUsername As Integer, ByVal forceAuthUsername As Integer, ByVal forcePassword As Integer, ByVal fetchUrlSequence As AutoprovConsts.fetchUrlSequence, _
                                    ByVal deleted As Integer, ByVal saveDeleted As Boolean) As Boolean

            Dim fv As New ArrayList
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("GUID", schemeGUID))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Description", description))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("active", active))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("isBrand", isBrand))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("phoneId", phoneId))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("disablePoll", disablePoll))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("pollTimer", pollTimer))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("priorPoll", priorPoll))
            ' Enum arguments are stored as their Integer values.
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("pollIndex", CInt(pollIndex)))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("setupTemplate", setupTemplate))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("brandId", brandId))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("ACSActive", ACSActive))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("ACSServer", ACSServer))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("maxLicences", maxLicences))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("validUntil", validUntil))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("trialDays", trialDays))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("forceDisplayName", forceDisplayName))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("forceUsername", forceUsername))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("forceAuthUsername", forceAuthUsername))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("forcePassword", forcePassword))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("fetchUrlSequence", CInt(fetchUrlSequence)))

            If saveDeleted Then fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Deleted", deleted))
            Return HelpersObnorelPublic.SQL2.SaveRow(dbTable, fv, "GUID", schemeGUID, False)

        End Function
        ''' <summary>
        ''' Saves from a Scheme object; GUID is used only as the SaveRow key and is not in the field
        ''' list, and Deleted is never written here.
        ''' </summary>
        Public Shared Function Save(ByVal scheme As AutoprovLibs.v2.Structures.DB.Scheme) As Boolean

            Dim fv As New ArrayList

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("Description", scheme.Description))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("active", scheme.active))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("isBrand", scheme.isBrand))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("phoneId", scheme.phoneId))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("disablePoll", scheme.disablePoll))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("pollTimer", scheme.pollTimer))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("priorPoll", scheme.priorPoll))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("pollIndex", scheme.pollIndex))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("setupTemplate", scheme.setupTemplate))


            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("brandId", scheme.brandId))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("ACSActive", scheme.ACSActive))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("ACSServer", scheme.ACSServer))

            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("maxLicences", scheme.maxLicences))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("validUntil", scheme.validUntil))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("trialDays", scheme.trialDays))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("forceDisplayName", scheme.forceDisplayName))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("forceUsername", scheme.forceUsername))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("forceAuthUsername", scheme.forceAuthUsername))
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("forcePassword", scheme.forcePassword))

            ' fetchUrlSequence is converted with CInt, as in the parameter-based Save.
            fv.Add(New HelpersObnorelPublic.SQL2.FieldValue("fetchUrlSequence", CInt(scheme.fetchUrlSequence)))

            Return HelpersObnorelPublic.SQL2.SaveRow(dbTable, fv, "GUID", scheme.GUID, False)

        End Function
    End Class

End Class
