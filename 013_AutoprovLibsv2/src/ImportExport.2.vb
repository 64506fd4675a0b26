Imports System.Data
Imports HelpersObnorelPublic

Partial Class Queries2
Partial Public Class ImportExport_OldForm

    Private Shared g_dbTable_accounts As String = "ninja_accounts"
    Private Shared g_dbTable_groups As String = "ninja_groups"
    Private Shared g_dbTable_agents As String = "ninja_agents"
    Private Shared g_dbTable_configuration As String = "ninja_configuration"
    Private Shared g_dbTable_logs As String = "ninja_logs"
    Private Shared g_dbTable_messages As String = "ninja_messages"
    Private Shared g_dbTable_params As String = "ninja_params"
    Private Shared g_dbTable_poll_requests As String = "ninja_poll_requests"
    Private Shared g_dbTable_schemes As String = "ninja_schemes"
    ''' <summary></summary>
    ''' <param name="inDump">Input dump</param>
    ''' <param name="replacePhoneIDs"> If phone ID already exists in DB they are replaced by unique id</param>
    Public Shared Sub ImportData(ByVal inDump As String, replacePhoneIDs As Boolean, ByRef insertCount As Integer, ByRef errorCount As Integer)
        Dim dbType As SQL2.dbTypes
        Dim queries As String()

        ' Make a list of the tables deleted before import 
        Dim deletedTables As New ArrayList
        If inDump.IndexOf(String.Format("INSERT INTO {0}", g_dbTable_accounts)) > -1 Then
            deletedTables.Add(g_dbTable_accounts)
        End If
        If inDump.IndexOf(String.Format("INSERT INTO {0}", g_dbTable_groups)) > -1 Then
            deletedTables.Add(g_dbTable_groups)
        End If
        If inDump.IndexOf(String.Format("INSERT INTO {0}", g_dbTable_schemes)) > -1 Then
            deletedTables.Add(g_dbTable_schemes)
        End If
        If inDump.IndexOf(String.Format("INSERT INTO {0}", g_dbTable_params)) > -1 Then
            deletedTables.Add(g_dbTable_params)
        End If
        If inDump.IndexOf(String.Format("INSERT INTO {0}", g_dbTable_messages)) > -1 Then
            deletedTables.Add(g_dbTable_messages)
        End If
        If inDump.IndexOf(String.Format("INSERT INTO {0}", g_dbTable_agents)) > -1 Then
            deletedTables.Add(g_dbTable_agents)
        End If

        ' The action - clear existing data
        For Each table As String In deletedTables
            SQL2.ExecuteCommand(String.Format("DELETE FROM {0} WHERE GUID<>''", table))
        Next
        dbType = SQL2.GetDbType

        queries = Split(inDump, "%SQL_STATMENT_END%")

        ' Insert of the content of the dump in the DB
        For Each sQuery As String In queries
            If sQuery > "" Then
                Try
                    ' If existing phoneID replace is with unique value
                    If replacePhoneIDs Then
                        ReplacePhoneID(sQuery)
                    End If
                    ' For MySQL replace \ with \\ for normal insert
                    If dbType = SQL2.dbTypes.mysql Then
                        sQuery = Replace(sQuery, "\", "\\")
                    End If
                    ' Insert
                    SQL2.ExecuteCommand(sQuery)

                    insertCount += 1
                Catch ex As Exception
                    errorCount += 1
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Replace phoneID in the query if it exists in the DB
    ''' </summary>
    ''' <param name="query">The query</param>
    ''' <remarks></remarks>
    Private Shared Sub ReplacePhoneID(ByRef query As String)
        Dim fieldNames As String()
        Dim fieldValues As String()
        Dim phoneIDPos As Integer
        Dim insertToken1 As String, insertToken2 As String, insertToken3 As String

        ' The IMPORT_DUMP2 query will look like: 
        '  - INSERT INTO ninja_params (`GUID`,`schemeGUID`,`paramName`,`paramDefaultValue`,`Deleted`,`createdUserGUID`,`createdDate`,`modifiedUserGUID`,`modifiedDate`,`robotimestamp`) 
        '      VALUES (''0001FQc4eVuDGCkYl8dLfRC8flVC'',''000DGY9VvbMdc0x9fVukmdomcNq9'',''CSQ'','''',0,'''',''2015-11-17 12:22:24'','''',''2015-11-17 12:22:24'',''0'')%SQL_STATMENT_END%INSERT INTO ...
        insertToken2 = String.Format("INSERT INTO {0} (", g_dbTable_schemes)
        insertToken1 = ") VALUES ("
        insertToken3 = ")"

        If query.StartsWith(insertToken2) Then
            Dim sFieldNames As String = query.Substring(query.IndexOf(insertToken2) + insertToken2.Length)
            sFieldNames = sFieldNames.Substring(0, sFieldNames.IndexOf(insertToken1))

            Dim sFieldValues As String = query.Substring(query.IndexOf(insertToken1) + insertToken1.Length)
            sFieldValues = sFieldValues.Substring(0, sFieldValues.LastIndexOf(insertToken3))

            fieldNames = Split(sFieldNames, ",")
            fieldValues = SplitValues(sFieldValues)

            phoneIDPos = -1

            Dim sQuery As New Text.StringBuilder

            ' Make the query from the fields and the values
            sQuery.Append(insertToken2)
            For i As Integer = 0 To fieldNames.Length - 1
                sQuery.AppendFormat("{0},", fieldNames(i))
                ' Get the phoneID position 
                If fieldNames(i).ToLower = "`phoneid`" Then
                    phoneIDPos = i
                End If
            Next
            sQuery.Remove(sQuery.Length - 1, 1)

            ' Add the values
            sQuery.Append(insertToken1)
            For j As Integer = 0 To fieldValues.Length - 1
                Dim fieldValue As String = fieldValues(j)
                'check only for phoneid
                If j = phoneIDPos AndAlso IsExistingValue("", g_dbTable_schemes, "phoneId", Replace(fieldValue, "'", ""), GetType(String)) Then
                    fieldValue = String.Format("'{0}'", HelpersObnorelPublic.Common.NewGUID(32))
                End If
                sQuery.AppendFormat("{0},", fieldValue)
            Next
            sQuery.Remove(sQuery.Length - 1, 1)

            sQuery.Append(insertToken3)
            query = sQuery.ToString
        End If

    End Sub

    Private Shared Function SplitValues(ByVal values As String) As String()
        Dim result As New List(Of String)
        Dim inQuote As Boolean = False
        Dim start As Integer = 0
        For k As Integer = 0 To values.Length - 1
            If values(k) = "'"c Then
                inQuote = Not inQuote
            ElseIf values(k) = ","c AndAlso Not inQuote Then
                result.Add(values.Substring(start, k - start))
                start = k + 1
            End If
        Next
        result.Add(values.Substring(start))
        Return result.ToArray
    End Function

    ''' <summary>
    ''' Check for existing value.
    ''' </summary>
    ''' <param name="dataRowGUID">current datarow GUID</param>
    ''' <param name="tableName">table to check in</param>
    ''' <param name="fieldName">field name</param>
    ''' <param name="fieldValue">value to check the field with</param>
    ''' <param name="fieldType"></param>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Private Shared Function IsExistingValue(dataRowGUID As String, tableName As String, fieldName As String, fieldValue As String, fieldType As Type) As Boolean
        Dim sw As New System.Text.StringBuilder
        sw.AppendFormat("SELECT COUNT(*) FROM {0}", tableName)
        sw.AppendFormat(" WHERE GUID<>'{0}'", dataRowGUID)
        If fieldType.Name.ToLower.IndexOf("string") > -1 Then
            sw.AppendFormat(" AND {0}='{1}'", fieldName, fieldValue)
        Else
            If IsNumeric(fieldValue) Then
                sw.AppendFormat(" AND {0}={1}", fieldName, CInt(fieldValue))
            Else
                sw.AppendFormat(" AND {0}='{1}'", fieldName, fieldValue)
            End If
        End If
        Return SQL2.GetScalar(sw.ToString) > 0
    End Function

End Class
End Class
