' Reads and writes scheme-scoped contact and contact-group rows through the shared SQL2 helpers.
' GetContacts builds a filtered contact query and bundles the result with the scheme's groups and
' proxies into one DataSet. The three tables in that DataSet are renamed to names the caller
' supplies. SaveGroup and SaveContact turn their arguments into FieldValue lists keyed on GUID,
' and they generate an ExternGUID when none is given. GetGroupGUID and ImportContacts serve
' imports: the first maps an external group id to a local group GUID and creates the group on
' first sight, and the second writes a batch of contacts in one SaveMultiRows call.
Imports Microsoft.VisualBasic
Imports System.Data

Imports AutoprovLibs.v2.Structures

Partial Public Class Queries2

    Partial Public Class Contacts

        ''' <summary>
        ''' Get Contacts and Groups
        ''' </summary>
        Shared Function GetContacts(ByVal schemeGUID As String, ByVal dmContacts As String, ByVal dmGroups As String, ByVal dmProxies As String, ByVal filter As Consts.Filter.Contacts) As DataSet
            Dim db_contact_groups As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_ContactGroups)
            Dim db_contacts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_Contacts)

            Dim whereGroups As String = String.Format("SchemeGUID='{0}'", Replace(schemeGUID, "'", "''"))

            ' Every appended value has its single quotes doubled so it stays inside its quoted SQL
            ' literal. The scheme condition always comes first, and each filter adds an AND clause
            ' after it.
            Dim whereContacts As New System.Text.StringBuilder
            whereContacts.AppendFormat("SchemeGUID='{0}'", Replace(schemeGUID, "'", "''"))
            If Not filter Is Nothing Then
                ' The text filter applies only when filter.value is non-empty (Nothing compares
                ' equal to "" here). Only one field family is searched, chosen by filter.field,
                ' and an unmatched field adds nothing. Example: field Name with value "ey" adds a
                ' substring match on Firstname, Lastname or Company, so Lastname "Meyer" matches.
                If filter.value > "" Then
                    Select filter.field
                        Case Consts.Filter.Contacts.fieldType.Name
                            whereContacts.AppendFormat(" AND (Firstname LIKE '%{0}%' OR Lastname LIKE '%{0}%' OR Company LIKE '%{0}%')", Replace(filter.value, "'", "''"))
                        Case Consts.Filter.Contacts.fieldType.PhoneNumber
                            whereContacts.AppendFormat(" AND (Phone1 LIKE '%{0}%' OR Phone2 LIKE '%{0}%' OR Phone3 LIKE '%{0}%' OR Phone4 LIKE '%{0}%')", Replace(filter.value, "'", "''"))
                        Case Consts.Filter.Contacts.fieldType.Entity
                            whereContacts.AppendFormat(" AND Entity LIKE '%{0}%'", Replace(filter.value, "'", "''"))
                        Case Consts.Filter.Contacts.fieldType.AccountSlot
                            whereContacts.AppendFormat(" AND AccountSlot LIKE '%{0}%'", Replace(filter.value, "'", "''"))
                    End Select
                End If
            End If

            ' The group restriction is independent of the text filter, so a filter with an empty
            ' value but a set group still narrows the list to that group's contacts.
            If Not filter Is Nothing Then
                If filter.group > "" Then
                    whereContacts.AppendFormat(" AND GroupGUID='{0}'", Replace(filter.group, "'", "''"))
                End If
            End If

            ' Rows come back ordered by Lastname. The extra Boolean column holds a CBool copy of
            ' IsPresenceRelevant, which SaveContact writes as a string, so every stored value must
            ' be convertible by CBool.
            Dim _dtContacts As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(db_contacts, "*", "Lastname", 1, whereContacts.ToString)
            _dtContacts.Columns.Add(New DataColumn("bool_IsPresenceRelevant", GetType(Boolean)))

            For Each _RowContact As DataRow In _dtContacts.Rows
                _RowContact("bool_IsPresenceRelevant") = CBool(_RowContact("IsPresenceRelevant"))
            Next

            ' Table order matters: indexes 0, 1 and 2 hold contacts, groups and proxies, and the
            ' renaming below relies on that order.
            Dim _contacts As New DataSet
            _contacts.Tables.Add(_dtContacts)
            _contacts.Tables.Add(Queries2.Contacts.GetGroups(schemeGUID))
            _contacts.Tables.Add(Queries2.Contacts.GetProxies(schemeGUID))

            _contacts.Tables(0).TableName = dmContacts
            _contacts.Tables(1).TableName = dmGroups
            _contacts.Tables(2).TableName = dmProxies

            Return _contacts
        End Function


        ''' <summary>
        ''' Get Contact Datarow
        ''' </summary>
        Shared Function GetContact(ByVal contactGUID As String) As DataRow
            ' Looks up a single contact by its GUID column. What comes back when no row matches
            ' depends on SELECT_ROW_FROM_TABLE.
            Dim _db_Contacts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_Contacts)
            Return HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(_db_Contacts, contactGUID, "GUID")
        End Function


        ''' <summary>
        ''' Save Group
        ''' </summary>
        Shared Function SaveGroup(ByVal groupGUID As String, ByVal externGUID As String, ByVal schemeGUID As String, ByVal persistent As Integer, ByVal [readOnly] As Integer, ByVal expanded As Integer, ByVal designation As String) As Boolean
            Dim fieldValues As New ArrayList
            ' An empty externGUID is replaced with a freshly generated registry-style GUID, so
            ' each saved group carries an external id. A non-empty value is kept as given.
            If externGUID = "" Then externGUID = HelpersObnorelPublic.Common.NewGUID_Registry
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ExternGUID", externGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Persistent", persistent))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ReadOnly", [readOnly]))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Expanded", expanded))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Designation", designation))
            ' GUID is not in the field list. SaveRow receives it only as the key column name, with
            ' groupGUID as the key value, and its Boolean result is returned unchanged.
            Return HelpersObnorelPublic.SQL2.SaveRow(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_ContactGroups), fieldValues, "GUID", groupGUID)
        End Function

        ''' <summary>
        ''' Save Contact
        ''' </summary>
        ''' <param name="externGUID">see Contacts.Import function</param>
        Shared Function SaveContact(ByVal contactGUID As String, ByVal externGUID As String, ByVal schemeGUID As String, ByVal groupGUID As String, ByVal persistent As Integer, ByVal [readOnly] As Integer,
                                    ByVal firstname As String, ByVal lastname As String, ByVal company As String, ByVal position As String, ByVal SDI As Integer,
                                    ByVal street As String, ByVal zip As String, ByVal city As String, ByVal country As String,
                                    ByVal phone1 As String, ByVal phone2 As String, ByVal phone3 As String, ByVal phone4 As String, ByVal entity As String, ByVal accountSlot As String, ByVal isPresenceRelevant As String, ByVal remark As String) As Boolean
            Dim _db_Contacts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_Contacts)

            Dim fieldValues As New ArrayList
            ' Same external-id rule as SaveGroup: an empty value means a new one is generated.
            ' Callers that want to keep the link to an imported record must pass its existing
            ' ExternGUID.
            If externGUID = "" Then externGUID = HelpersObnorelPublic.Common.NewGUID_Registry
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ExternGUID", externGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("GroupGUID", groupGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Persistent", persistent))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ReadOnly", [readOnly]))

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Firstname", firstname))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Lastname", lastname))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Company", company))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Position", position))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SDI", SDI))

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Street", street))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Zip", zip))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("City", city))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Country", country))

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Phone1", phone1))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Phone2", phone2))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Phone3", phone3))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Phone4", phone4))

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Entity", entity))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("AccountSlot", accountSlot))
            ' isPresenceRelevant is stored as the string given. GetContacts later reads it back
            ' through CBool.
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("IsPresenceRelevant", isPresenceRelevant))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Remark", remark))

            Return HelpersObnorelPublic.SQL2.SaveRow(_db_Contacts, fieldValues, "GUID", contactGUID)
        End Function

        ''' <summary>
        '''  for contact import - is called from dropboxIF and middleware
        '''  -> check if group extern GUID exist in autoprov group table
        '''  -> on success return groupGUID
        '''  -> otherwise create missing group
        ''' </summary>
        Shared Function GetGroupGUID(ByVal schemeGUID As String, ByVal externGUID As String) As String
            ' Matches on both scheme and external id, so the same external group id in two schemes
            ' resolves to two different local groups.
            Dim _where As String = String.Format("SchemeGUID='{0}' AND ExternGUID='{1}'", Replace(schemeGUID, "'", "''"), Replace(externGUID, "'", "''"))
            Dim groupGUID As String = HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(db_contact_groups, "GUID", _where, GetType(String))

            ' An empty scalar means no group matched. A new local GUID is then created and the
            ' group is saved with Persistent, ReadOnly and Expanded all 0 and the designation "New
            ' group". The Boolean result of SaveGroup is not checked, so the new GUID is returned
            ' either way.
            If groupGUID = "" Then
                groupGUID = HelpersObnorelPublic.Common.NewGUID
                SaveGroup(groupGUID, externGUID, schemeGUID, 0, 0, 0, "New group")
            End If

            Return groupGUID
        End Function

        ''' <summary>
        ''' Add new contact into DB
        ''' </summary>
        Shared Function ImportContacts(ByVal contacts As List(Of DB.Contact)) As Boolean
            ' Each contact becomes one FieldValue list with the same columns as SaveContact, minus
            ' GUID. Unlike SaveContact, an empty ExternGUID is written as is rather than replaced.
            ' An empty input list yields an empty batch.
            Dim multiRows As New List(Of List(Of HelpersObnorelPublic.SQL2.FieldValue))
            For Each x As DB.Contact In contacts
                Dim fieldValues As New List(Of HelpersObnorelPublic.SQL2.FieldValue)
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", x.SchemeGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("GroupGUID", x.GroupGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ExternGUID", x.ExternGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Persistent", x.Persistent))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("ReadOnly", x.ReadOnly))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Firstname", x.Firstname))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Lastname", x.Lastname))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Company", x.Company))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Position", x.Position))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SDI", x.SDI))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Street", x.Street))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Zip", x.Zip))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("City", x.City))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Country", x.Country))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Phone1", x.Phone1))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Phone2", x.Phone2))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Phone3", x.Phone3))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Phone4", x.Phone4))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Entity", x.Entity))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("AccountSlot", x.AccountSlot))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("IsPresenceRelevant", x.IsPresenceRelevant))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Remark", x.Remark))

                multiRows.Add(fieldValues)
            Next

            ' The whole batch goes to SaveMultiRows in one call, with GUID named as the key column
            ' of type String. Its Boolean result is returned directly.
            Return HelpersObnorelPublic.SQL2.SaveMultiRows(db_contacts, multiRows, "GUID", GetType(String), 0)
        End Function


    End Class


End Class
