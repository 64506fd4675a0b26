Imports System.Text
Imports HelpersObnorelPublic
Imports HelpersAutoprov

Partial Public Class Queries2

    Partial Public Class Accounts

        ''' <summary>
        ''' Returns an empty string for Nothing, otherwise doubles each backslash and each single
        ''' quote, so O'Brien\x becomes O''Brien\\x before it is placed inside the LIKE literals
        ''' built in getAccounts.
        ''' </summary>
        Private Shared Function EscapeSqlText(ByVal value As String) As String
            If value Is Nothing Then Return ""
            Return value.Replace("\", "\\").Replace("'", "''")
        End Function

        ''' <summary>
        ''' Accounts speichern
        ''' </summary>
        Public Shared Function Save(ByVal accountGUID As String, ByVal schemeGUID As String, ByVal groupGUID As String, ByVal active As Integer, ByVal description As String, ByVal pollIndex As AutoprovConsts.Polls, ByVal intUsername As String, ByVal intPassword As String, ByVal pcInfo As String, ByVal costUnit As String, ByVal saveIntPassword As Boolean, ByVal deleted As Integer, ByVal saveDeleted As Boolean) As Boolean
            ' The field list always carries GUID, scheme, group, flags, description, poll index,
            ' internal username, pcInfo and cost unit; intPassword and deleted are added only when
            ' their save flags are set, so a call with both flags False leaves those two columns
            ' out of the write.
            Dim fields As New ArrayList
            fields.Add(New SQL2.FieldValue("GUID", accountGUID))
            fields.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
            fields.Add(New SQL2.FieldValue("GroupGUID", groupGUID))
            fields.Add(New SQL2.FieldValue("active", active))
            fields.Add(New SQL2.FieldValue("description", description))
            ' The Polls enum is stored as its integer value; duplicateAccount passes the stored
            ' value back in through this same parameter.
            fields.Add(New SQL2.FieldValue("pollIndex", CInt(pollIndex)))
            fields.Add(New SQL2.FieldValue("intUsername", intUsername))
            If saveIntPassword Then
                fields.Add(New SQL2.FieldValue("intPassword", intPassword))
            End If
            fields.Add(New SQL2.FieldValue("pcInfo", pcInfo))
            fields.Add(New SQL2.FieldValue("CostUnit", costUnit))
            If saveDeleted = True Then
                fields.Add(New SQL2.FieldValue("deleted", deleted))
            End If

            Dim theTask As Boolean

            ' SaveRow receives GUID as the key column and accountGUID as the key value, so the
            ' same call serves both a new account and an edit of an existing one; its Boolean
            ' result is returned unchanged.
            theTask = SQL2.SaveRow(DB.GetTableName(AutoprovConsts.dbTables.accounts), fields, "GUID", accountGUID, False)
            Return theTask

        End Function

        ''' <summary>
        ''' Returns every account of one scheme and group, with no filter on the Deleted flag and no
        ''' ordering.
        ''' </summary>
        Public Shared Function getAccounts(ByVal schemeGUID As String, ByVal groupGUID As String) As DataTable
            Dim sb As New StringBuilder
            sb.AppendFormat("SELECT * FROM {0} WHERE SchemeGUID='{1}' AND GroupGUID='{2}'", DB.GetTableName(AutoprovConsts.dbTables.accounts), schemeGUID, groupGUID)
            Dim dt As DataTable = SQL2.GetDataTable(sb.ToString)
            Return dt
        End Function

        ''' <summary>
        ''' Builds a three-table DataSet: the filtered accounts, the selectable poll modes and the
        ''' scheme's groups, named Accounts, Polls and Groups in that order.
        ''' </summary>
        Public Shared Function getAccounts(ByVal schemeGUID As String, ByVal groupGUID As String, ByVal withGroupGUID As Boolean, ByVal deletedAccounts As Boolean, ByVal alphaIndex As String, ByVal filter As Consts.Filter.Accounts) As DataSet
            Dim o As New DataSet

            Dim dt As DataTable
            Dim dtPoll As DataTable

            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("SELECT * FROM {0}", DB.GetTableName(AutoprovConsts.dbTables.accounts))
            sb.AppendFormat(" WHERE SchemeGUID='{0}'", schemeGUID)
            ' When withGroupGUID is False the groupGUID argument is ignored and all accounts of
            ' the scheme are considered.
            If withGroupGUID Then
                sb.AppendFormat(" AND GroupGUID='{0}'", groupGUID)
            End If
            ' A search filter needs both a non-zero field and a non-empty value; only when it is
            ' absent does the alphabetical index apply, so the two never combine.
            If filter.field > 0 And filter.value > "" Then
                Select Case filter.field
                    ' DisplayName and Username live in the credentials table, so matching
                    ' credentials are looked up first and their AccountGUIDs become an IN list on
                    ' the accounts query.
                    Case Consts.Filter.Accounts.fieldType.DisplayName, Consts.Filter.Accounts.fieldType.Username
                        'Table "Credentials"
                        Dim sb_ As New StringBuilder
                        sb_.AppendFormat("SELECT AccountGUID FROM {0}", DB.GetTableName(AutoprovConsts.dbTables.credentials))
                        ' The enum member is formatted by its name, so the field value itself
                        ' becomes the column name in the LIKE clause, e.g. DisplayName LIKE
                        ' '%smith%'.
                        sb_.AppendFormat(" WHERE {0} LIKE '%{1}%'", filter.field, EscapeSqlText(filter.value))
                        Dim guids As ArrayList = SQL2.GetArrayList(sb_)
                        ' An empty result gets one empty string so the IN list renders as ('')
                        ' instead of (), which keeps the statement valid while matching no normal
                        ' account GUID.
                        If guids.Count = 0 Then guids.Add("")
                        sb.AppendFormat(" AND GUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(guids, ",", "'", "'"))

                    ' Every other filter field is assumed to be a column of the accounts table and
                    ' is matched directly with the same name-as-column pattern.
                    Case Else
                        'Table "Accounts"
                        sb.AppendFormat(" AND {0} LIKE '%{1}%'", filter.field, EscapeSqlText(filter.value))
                End Select
            ElseIf alphaIndex > "" Then
                ' The alphabetical index narrows on the Description column; the True argument is
                ' passed through unchanged to Common.AppendAlphaIndexSearch.
                sb.Append(Common.AppendAlphaIndexSearch(alphaIndex, Common.alphaIndexSearchFields.Description, True))
            End If
            ' With deletedAccounts True only rows with Deleted=0 are returned; with False deleted
            ' and non-deleted rows both appear.
            If deletedAccounts Then sb.Append(" AND Deleted=0")
            sb.Append(" ORDER BY Description ASC")
            dt = SQL2.GetDataTable(sb.ToString)
            ' An extra Boolean column mirrors the integer active flag, so 0 becomes False and any
            ' non-zero value True, giving callers a Boolean-typed column.
            dt.Columns.Add(New DataColumn("boolActive", GetType(Boolean)))
            For Each row As DataRow In dt.Rows
                row("boolActive") = CBool(row.Item("active"))
            Next
            dtPoll = Converts.EnumToDataTable(GetType(AutoprovConsts.Polls), True)
            ' The Disabled_by_scheme entry is removed from the poll list so it is not offered as a
            ' choice; the lookup is by the enum member's name, and nothing is removed if no row
            ' matches.
            Dim rows() As DataRow = dtPoll.Select(String.Format("name='{0}'", System.Enum.GetName(GetType(AutoprovConsts.Polls), AutoprovConsts.Polls.Disabled_by_scheme)))
            If rows.Length > 0 Then dtPoll.Rows.Remove(rows(0))

            o.Tables.Add(dt)
            o.Tables.Add(dtPoll)
            o.Tables.Add(Groups.getGroups(schemeGUID, True))

            ' Table names are assigned by position, which relies on the three Tables.Add calls
            ' above staying in this order.
            o.Tables(0).TableName = "Accounts"
            o.Tables(1).TableName = "Polls"
            o.Tables(2).TableName = "Groups"

            Return o
        End Function

        ''' <summary>
        ''' Returns all non-deleted accounts of one group, sorted by Description, plus every
        ''' credential row that belongs to those accounts, as two unnamed tables.
        ''' </summary>
        Public Shared Function getAcounts(ByVal groupGUID As String) As DataSet
            Dim tablename_accounts As String = DB.GetTableName(AutoprovConsts.dbTables.accounts)
            Dim tablename_credentials As String = DB.GetTableName(AutoprovConsts.dbTables.credentials)
            Dim filterAccounts As String
            Dim dt_accounts As DataTable
            Dim guids As ArrayList
            Dim dt_ As DataSet

            'Alle Accounts ermitteln
            filterAccounts = String.Format("Deleted=0 AND GroupGUID='{0}'", groupGUID)
            dt_accounts = SQL2.SELECT_FROM_TABLE(tablename_accounts, "*", "Description", SQL2.OrderBY.ASC, filterAccounts, 0)
            guids = New ArrayList
            For Each row As DataRow In dt_accounts.Rows
                ' The collected account GUIDs drive the credentials query below, so the second
                ' table never holds credentials of accounts outside the first.
                guids.Add(row.Item("GUID"))
            Next

            'Alle Credentials ermitteln
            Dim filterCreds As String = String.Format("AccountGUID>'' AND AccountGUID IN ({0})", IIf(guids.Count = 0, "''", HelpersObnorelPublic.Common.ArrayToString(guids, ",", "'", "'")))
            ' The filter requires a non-empty AccountGUID and falls back to IN ('') when the group
            ' has no accounts, so an empty group yields an empty credentials table.
            Dim dt_creds As DataTable = SQL2.SELECT_FROM_TABLE(tablename_credentials, filterCreds, "")

            dt_ = New DataSet
            dt_.Tables.Add(dt_accounts)
            dt_.Tables.Add(dt_creds)
            Return dt_
        End Function

        ''' <summary>
        ''' Empty scheme or group arguments drop that condition, so getAccountGUIDs("", "") returns
        ''' the GUIDs of every non-deleted account.
        ''' </summary>
        Public Shared Function getAccountGUIDs(ByVal schemeGUID As String, ByVal groupGUID As String) As ArrayList
            Dim sb As New StringBuilder
            sb.AppendFormat("SELECT GUID FROM `{0}`", DB.GetTableName(AutoprovConsts.dbTables.accounts))
            sb.Append(" WHERE Deleted=0")
            If schemeGUID > "" Then sb.AppendFormat(" AND SchemeGUID='{0}'", schemeGUID)
            If groupGUID > "" Then sb.AppendFormat(" AND GroupGUID='{0}'", groupGUID)
            Dim al As ArrayList = SQL2.GetArrayList(sb)
            Return al
        End Function

        Public Shared Function unlinkAccount(ByVal accountGUID As String) As Boolean
            ' Clears only the group link; the account row and its credentials stay in place.
            Dim sql As String = String.Format("UPDATE {0} SET GroupGUID='' WHERE GUID='{1}'", DB.GetTableName(AutoprovConsts.dbTables.accounts), accountGUID)
            Return SQL2.ExecuteCommand(sql)
        End Function

        Public Shared Function reassignAccount(ByVal accountGUID As String, ByVal newGroupGUID As String) As Boolean
            ' Moves the account to another group by overwriting GroupGUID; scheme and credentials
            ' are left unchanged.
            Dim sql As String = String.Format("UPDATE {0} SET GroupGUID='{1}' WHERE GUID='{2}'", DB.GetTableName(AutoprovConsts.dbTables.accounts), newGroupGUID, accountGUID)
            Return SQL2.ExecuteCommand(sql)
        End Function

        Public Shared Function duplicateAccount(ByVal accountGUID As String) As Boolean
            ' Loads the source row by its GUID; if no row is found the method returns False
            ' without writing anything.
            Dim row As DataRow = SQL2.SELECT_ROW_FROM_TABLE(DB.GetTableName(AutoprovConsts.dbTables.accounts), accountGUID, "GUID", "")
            If Not row Is Nothing Then
                Dim schemeGUID As String = row.Item("SchemeGUID")
                Dim groupGUID As String = row.Item("GroupGUID")

                ' The copy gets a fresh 32-character GUID and keeps scheme and group, while its
                ' description gains the suffix " (BIS)".
                Dim e_accountGUID As String = HelpersObnorelPublic.Common.NewGUID(32)
                Dim e_descripton As String = row.Item("description") & " (BIS)"
                ' Both save flags are True, so the stored internal password and deleted flag are
                ' copied along with every other column.
                If Save(e_accountGUID, schemeGUID, groupGUID, CInt(row.Item("active")), e_descripton, row.Item("pollIndex"), row.Item("intUsername"), row.Item("intPassword"), row.Item("pcInfo"), row.Item("costUnit"), True, row.Item("deleted"), True) Then
                    Dim aList_1 As New ArrayList
                    ' Single-element lists give DuplicateCredentials its required one-to-one
                    ' pairing of source and target account.
                    aList_1.Add(accountGUID)
                    Dim aList_2 As New ArrayList
                    aList_2.Add(e_accountGUID)

                    'Credentials kopieren
                    DuplicateCredentials(aList_1, aList_2)
                    ' True reflects only the account save; the result of copying the credentials
                    ' is not checked.
                    Return True
                End If
            End If
            Return False
        End Function

        Public Shared Function RemoveAccount(ByVal accountGUID As String) As Boolean
            ' Deletes the account row and then its credentials.
            Dim ok As Boolean = Common.DELETE_FROM_TABLE("Queries.Accounts.RemoveAccount()", AutoprovConsts.dbTables.accounts, accountGUID, "GUID")
            ' The non-short-circuit And means the credentials delete runs even if the account
            ' delete failed, and the result is True only when both report success.
            ok = Common.DELETE_FROM_TABLE("Queries.Accounts.RemoveAccount()", AutoprovConsts.dbTables.credentials, accountGUID, "AccountGUID") And ok
            Return ok
        End Function

        Public Shared Function RemoveAccounts_FromScheme(ByVal schemeGUID As String) As Boolean
            Dim tableName As String = DB.GetTableName(AutoprovConsts.dbTables.accounts)
            ' GUIDs are read before the account rows are deleted, because afterwards they could no
            ' longer be found to clean up the credentials.
            Dim sql As String = String.Format("SELECT GUID FROM `{0}` WHERE SchemeGUID='{1}'", tableName, schemeGUID)
            Dim al As ArrayList = SQL2.GetArrayList(sql)
            If Common.DELETE_FROM_TABLE("Queries.Accounts.RemoveAccounts_FromScheme()", AutoprovConsts.dbTables.accounts, schemeGUID, "SchemeGUID") Then
                If al.Count > 0 Then
                    tableName = DB.GetTableName(AutoprovConsts.dbTables.credentials)
                    Dim accountGUIDs As String = HelpersObnorelPublic.Common.ArrayToString(al, ",", "'", "'")
                    sql = String.Format("DELETE FROM `{0}` WHERE AccountGUID IN ({1})", tableName, accountGUIDs)
                    ' Credentials are removed only when the account delete succeeded and at least
                    ' one account existed; the method returns True regardless of either delete's
                    ' result.
                    SQL2.ExecuteCommand(sql)
                End If
            End If

            Return True
        End Function

        Public Shared Function RemoveAccounts_FromGroup(ByVal groupGUID As String) As Boolean
            Dim tableName As String = DB.GetTableName(AutoprovConsts.dbTables.accounts)
            ' Same sequence as RemoveAccounts_FromScheme, keyed on GroupGUID: collect GUIDs,
            ' delete accounts, then delete their credentials.
            Dim sql As String = String.Format("SELECT GUID FROM `{0}` WHERE GroupGUID='{1}'", tableName, groupGUID)
            Dim al As ArrayList = SQL2.GetArrayList(sql)
            If Common.DELETE_FROM_TABLE("Queries.Accounts.RemoveAccounts_FromGroup()", AutoprovConsts.dbTables.accounts, groupGUID, "GroupGUID") Then
                If al.Count > 0 Then
                    tableName = DB.GetTableName(AutoprovConsts.dbTables.credentials)
                    Dim accountGUIDs As String = HelpersObnorelPublic.Common.ArrayToString(al, ",", "'", "'")
                    sql = String.Format("DELETE FROM `{0}` WHERE AccountGUID IN ({1})", tableName, accountGUIDs)
                    SQL2.ExecuteCommand(sql)
                End If
            End If

            Return True
        End Function

        Public Shared Function RemoveAccounts_FromGroup(ByVal groupGUID As String, ByVal accountGUIDs As ArrayList) As Boolean
            Dim sql As String = ""
            ' Requested GUIDs are formatted as a quoted list, or ('') when the list is empty, so
            ' the following statement stays valid.
            Dim s_accountGUIDs As String = IIf(accountGUIDs.Count = 0, "''", HelpersObnorelPublic.Common.ArrayToString(accountGUIDs, ",", "'", "'"))

            'Vorher noch Accounts eruieren, die wirklich bearbeitet werden dürfen
            sql = String.Format("SELECT GUID FROM {0} WHERE GroupGUID='{1}' AND GUID IN ({2})", tableNameAccounts, groupGUID, s_accountGUIDs)
            ' Clear empties the caller's own ArrayList before the local variable is rebound, so
            ' the caller sees an empty list after the call.
            accountGUIDs.Clear()
            accountGUIDs = SQL2.GetArrayList(sql)
            s_accountGUIDs = IIf(accountGUIDs.Count = 0, "''", HelpersObnorelPublic.Common.ArrayToString(accountGUIDs, ",", "'", "'"))
            sql = String.Format("DELETE FROM {0} WHERE GUID IN ({1})", tableNameAccounts, s_accountGUIDs)
            If SQL2.ExecuteCommand(sql) Then
                If accountGUIDs.Count > 0 Then
                    ' Credentials are deleted only for the accounts that passed the group check
                    ' and only when the account delete succeeded.
                    sql = String.Format("DELETE FROM `{0}` WHERE AccountGUID IN ({1})", tableNameCredentials, s_accountGUIDs)
                    SQL2.ExecuteCommand(sql)
                End If
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Always returns exactly one row per credential slot from 0 to maxProxies, so with
        ''' maxProxies=2 the result has indexes 0, 1 and 2 even if only index 0 is stored.
        ''' </summary>
        Public Shared Function getCredentials(ByVal accountGUID As String, ByVal maxProxies As Integer) As DataTable
            Dim tableName As String = DB.GetTableName(AutoprovConsts.dbTables.credentials)
            Dim filter As String = String.Format("AccountGUID='{0}'", accountGUID)
            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(tableName, "*", "CredentialsIndex", SQL2.OrderBY.ASC, filter, 0)
            Dim dt_ As DataTable = dt.Clone
            For i = 0 To maxProxies
                ' When several stored rows share an index only the first, in CredentialsIndex
                ' order, is taken.
                Dim aRows() As DataRow = dt.Select(String.Format("CredentialsIndex={0}", i))
                If aRows.Length > 0 Then
                    dt_.ImportRow(aRows(0))
                Else
                    ' A missing slot is filled with an unsaved row that has a new GUID and empty
                    ' name, user and password fields, so the caller can edit and save it through
                    ' SaveCredentials.
                    Dim row As DataRow = dt_.NewRow
                    row.Item("GUID") = HelpersObnorelPublic.Common.NewGUID(32)
                    row.Item("CredentialsIndex") = i
                    row.Item("DisplayName") = ""
                    row.Item("Username") = ""
                    row.Item("AuthUsername") = ""
                    row.Item("Password") = ""
                    dt_.Rows.Add(row)
                End If
            Next

            ' Caps the table at maxProxies+1 rows; the loop above adds one row per index, and a
            ' negative maxProxies leaves the table empty.
            Do While dt_.Rows.Count > maxProxies + 1
                dt_.Rows.RemoveAt(dt_.Rows.Count - 1)
            Loop

            Return dt_
        End Function

        Public Shared Function SaveCredentials(ByVal theGUID As String, ByVal accountGUID As String, ByVal credentialsIndex As Integer, ByVal displayName As String, ByVal username As String, ByVal authUsername As String, ByVal password As String) As Boolean
            Dim fields As New ArrayList
            fields.Add(New SQL2.FieldValue("GUID", theGUID))
            fields.Add(New SQL2.FieldValue("AccountGUID", accountGUID))
            fields.Add(New SQL2.FieldValue("CredentialsIndex", credentialsIndex))
            fields.Add(New SQL2.FieldValue("DisplayName", displayName))
            fields.Add(New SQL2.FieldValue("Username", username))
            fields.Add(New SQL2.FieldValue("AuthUsername", authUsername))
            fields.Add(New SQL2.FieldValue("Password", password))

            ' Saves by the credential's own GUID, so the placeholder GUIDs from getCredentials
            ' create new rows on their first save.
            Return SQL2.SaveRow(DB.GetTableName(AutoprovConsts.dbTables.credentials), fields, "GUID", theGUID, False)
        End Function

        Public Shared Function DuplicateCredentials(ByVal accountGUIDs As ArrayList, ByVal newAccountGUIDs As ArrayList) As Boolean
            ' Rejects Nothing, an empty source list or lists of unequal length, because position i
            ' of one list must pair with position i of the other.
            If accountGUIDs Is Nothing Or newAccountGUIDs Is Nothing Then
                Return False
            ElseIf accountGUIDs.Count = 0 Or accountGUIDs.Count <> newAccountGUIDs.Count Then
                Return False
            End If

            Dim tableName As String = DB.GetTableName(AutoprovConsts.dbTables.credentials)
            Dim filter As String = String.Format("AccountGUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(accountGUIDs, ",", "'", "'"))
            Dim dt_old As DataTable = SQL2.SELECT_FROM_TABLE(tableName, filter, "")

            Dim ll As New List(Of List(Of SQL2.FieldValue))

            For Each row As DataRow In dt_old.Rows
                ' Each old row is mapped to its new account through the shared list position, e.g.
                ' an old GUID at index 1 gets the new GUID at index 1.
                Dim newAccountGUID As String = newAccountGUIDs.Item(accountGUIDs.IndexOf(row.Item("AccountGUID")))
                ' The GUID column is not copied from the source row; GUID is given to
                ' SaveMultiRows as the key column name with type String.
                Dim fields As New List(Of SQL2.FieldValue)
                fields.Add(New SQL2.FieldValue("AccountGUID", newAccountGUID))
                fields.Add(New SQL2.FieldValue("CredentialsIndex", row.Item("CredentialsIndex")))
                fields.Add(New SQL2.FieldValue("DisplayName", row.Item("DisplayName")))
                fields.Add(New SQL2.FieldValue("Username", row.Item("Username")))
                fields.Add(New SQL2.FieldValue("AuthUsername", row.Item("AuthUsername")))
                fields.Add(New SQL2.FieldValue("Password", row.Item("Password")))
                ll.Add(fields)
            Next

            Return SQL2.SaveMultiRows(tableName, ll, "GUID", GetType(String), 0)

        End Function

    End Class

    Partial Public Class Contacts

        ''' <summary>
        ''' Table names resolved once when the class is first used.
        ''' </summary>
        Private Shared db_contacts As String = DB.GetTableName(AutoprovConsts.dbTables.Contacts)
        Private Shared db_contact_groups As String = DB.GetTableName(AutoprovConsts.dbTables.Contact_groups)

        Public Shared Function GetGroups(ByVal schemeGUID As String) As DataTable
            Dim tableName As String = DB.GetTableName(AutoprovConsts.dbTables.Contact_groups)
            Dim dt_groups_DB As DataTable = SQL2.SELECT_FROM_TABLE(tableName, String.Format("SchemeGUID='{0}'", schemeGUID), "")

            Dim list_DB As List(Of Structures.DB.ContactGroup) = HelpersObnorelPublic.Data.DataTableToList(Of Structures.DB.ContactGroup)(dt_groups_DB)
            ' Non-persistent groups are the predefined ones and persistent groups are
            ' user-created; both lists are ordered by ExternGUID.
            Dim ext_list As List(Of Structures.DB.ContactGroup) = list_DB.FindAll(Function(x) x.Persistent = False).OrderBy(Function(x) x.ExternGUID).ToList
            Dim int_list As List(Of Structures.DB.ContactGroup) = list_DB.FindAll(Function(x) x.Persistent = True).OrderBy(Function(x) x.ExternGUID).ToList

            ' The two arrays are paired by position: each fixed ExternGUID takes the designation
            ' at the same index.
            Dim extern_guids As String() = {"{00000000-0000-0000-0001-000000000001}", "{00000000-0000-0000-0001-000000000002}", "{00000000-0000-0000-0001-000000000003}", "{00000000-0000-0000-0001-000000000004}", "{00000000-0000-0000-0001-000000000005}", "{00000000-0000-0000-0001-000000000006}"}
            Dim designation As String() = {"User", "Friends", "Family", "Business", "Private", "Leisure time"}
            Dim ll As New List(Of List(Of SQL2.FieldValue))

            'Gruppe(n) hinzufügen
            For i1 As Integer = 0 To extern_guids.Length - 1
                ' Any predefined group missing for this scheme is queued for insertion as
                ' non-persistent, read-only and collapsed.
                If ext_list.Find(Function(y) y.ExternGUID = extern_guids(i1)) Is Nothing Then
                    'Gruppe existiert noch nicht -> hinzufügen
                    Dim fields As New List(Of SQL2.FieldValue)
                    Dim GUID As String = HelpersObnorelPublic.Common.NewGUID(32)
                    fields.Add(New SQL2.FieldValue("GUID", GUID))
                    fields.Add(New SQL2.FieldValue("ExternGUID", extern_guids(i1)))
                    fields.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
                    fields.Add(New SQL2.FieldValue("Persistent", 0))
                    fields.Add(New SQL2.FieldValue("ReadOnly", 1))
                    fields.Add(New SQL2.FieldValue("Expanded", 0))
                    fields.Add(New SQL2.FieldValue("Designation", designation(i1)))
                    ll.Add(fields)

                    'Füge der Liste eine Gruppe hinzu
                    ext_list.Add(New Structures.DB.ContactGroup With {.GUID = GUID, .ExternGUID = extern_guids(i1), .SchemeGUID = schemeGUID, .Designation = designation(i1), .Persistent = False, .ReadOnly = True, .Expanded = False})
                End If
            Next

            'Wenn Gruppen neu hinzugefügt wurden
            If ll.Count > 0 Then
                ' All missing groups are written in one call, and the list is re-sorted because
                ' the appended entries would otherwise sit out of ExternGUID order.
                SQL2.UpdateMultiRows(tableName, ll, "GUID", GetType(String), 0)
                'Sortieren
                ext_list = ext_list.OrderBy(Function(x) x.ExternGUID).ToList
            End If

            ' Predefined groups come first in the result, followed by the user groups.
            list_DB = ext_list.Concat(int_list).ToList

            Dim dt_ As DataTable = HelpersObnorelPublic.Data.ListToDataTable(list_DB, "")
            Return dt_
        End Function

        ''' <summary>
        ''' Builds a value/text list for selecting a proxy slot from the scheme's account
        ''' parameters.
        ''' </summary>
        Public Shared Function GetProxies(ByVal schemeGUID As String) As DataTable
            Dim maxProxies As Integer = Params.getParamValue_MaxProxies(schemeGUID)
            Dim paramsXML As String = Params.getParams(schemeGUID, AutoprovConsts.ParamsTypes.Accounts)

            Dim dt As New DataTable()
            dt.Columns.Add(New DataColumn("value", GetType(System.Int32)))
            dt.Columns.Add(New DataColumn("text", GetType(System.String)))

            ' Produces maxProxies+2 rows; with maxProxies=1 the values are -99, 0 and 1.
            For i = -1 To maxProxies
                Dim newRow As DataRow = dt.NewRow

                Dim paramName As String = String.Format("\Accounts\Account_{0}\Realm", i)
                Dim displayText As String = HelpersAutoprov.Params.GetParamValue(paramsXML, paramName, HelpersAutoprov.Params.paramsListDelimiter.Backslash)
                ' Slots 0 and up fall back to "Proxy n" when no realm is set, while the -1 entry
                ' keeps an empty text.
                If displayText = "" And i > -1 Then displayText = String.Format("Proxy {0}", i)

                ' Index -1 is stored as value -99.
                newRow.Item("value") = IIf(i = -1, -99, i)
                newRow.Item("text") = displayText

                dt.Rows.Add(newRow)
            Next

            Return dt
        End Function

    End Class

End Class
