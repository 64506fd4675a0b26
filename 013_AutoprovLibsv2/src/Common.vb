Imports System.Data
Imports AutoprovConsts
Imports HelpersAutoprov
Imports HelpersObnorelPublic

Partial Class Queries2
Public Class Common

    ''' <summary>
    ''' Copies the DB-log switch, the log table name and the caller name into shared state on SQL2,
    ''' so that later SQL2 calls that write logs record them. DELETE_FROM_TABLE and CLEAR_TABLE call
    ''' it first. Because the values are shared, they stay set for any calls that follow.
    ''' </summary>
    Friend Shared Sub SetDbLog(callerFunction As String)
        HelpersObnorelPublic.SQL2.WriteDbLogs = Consts.ConfigManager.WRITE_DB_LOGS
        HelpersObnorelPublic.SQL2.DbLogsTableName = DB.GetTableName(dbTables.db_logs)
        HelpersObnorelPublic.SQL2.CallerFunction = callerFunction
    End Sub

    ''' <summary>
    ''' The member names are used as column names exactly as written, so their spelling must match
    ''' the database columns.
    ''' </summary>
    Public Enum alphaIndexSearchFields
        LoginName
        Description
        username
    End Enum

    '''<summary>Returns string: " AND (fieldName LIKE '0%' OR fieldName LIKE '1%' OR ... )" or " AND fieldName LIKE 'initialLetter%'" </summary>
    '''<remarks>Can be used in queries where we need to find records by their initial letter</remarks>
    Friend Shared Function AppendAlphaIndexSearch(alphaIndex As String, searchField As alphaIndexSearchFields, prependAND As Boolean) As String
        Dim sw As New System.Text.StringBuilder
        ' For example, searchField = LoginName gives the column name "LoginName".
        Dim fieldName As String = System.Enum.GetName(GetType(alphaIndexSearchFields), searchField)

        ' This is a string comparison. Any non-empty alphaIndex is greater than "", and VB
        ' compares Nothing as an empty string, so both empty and Nothing produce an empty result.
        If alphaIndex > "" Then
            ' Search the fields starting with a digit
            If alphaIndex = "0" Then
                sw.Append("(")
                Dim ar As New ArrayList
                For i As Integer = 0 To 9
                    ar.Add(String.Format("{0} LIKE '{1}%'", fieldName, i))
                Next
                sw.AppendFormat(HelpersObnorelPublic.Common.ArrayToString(ar, " OR "))
                sw.Append(")")
            Else
                ' Any other value longer than one character adds nothing, so the result stays
                ' empty.
                If (alphaIndex.Length = 1) Then
                    sw.AppendFormat("{0} LIKE '{1}%'", fieldName, alphaIndex)
                End If
            End If
        End If
        ' The " AND " prefix is added only when a condition was built, so an empty index never
        ' leaves a dangling AND in the caller's query.
        If prependAND AndAlso sw.Length > 0 Then
            sw.Insert(0, " AND ")
        End If
        Return sw.ToString
    End Function

    ''' <summary>
    ''' Saves one field of the row whose GUID column equals theGUID and returns the result of
    ''' SaveRow.
    ''' </summary>
    Public Shared Function SetSingleValue(dbTable As dbTables, theGUID As String, field As String, value As Object) As Boolean
        Dim ar As New ArrayList
        ar.Add(New SQL2.FieldValue(field, value))
        ' Setting the SuperAdmin right clears the other rights
        If dbTable = dbTables.db_users AndAlso field.ToLower = "issuperadmin" AndAlso value = 1 Then
            ar.Add(New SQL2.FieldValue("Rights", ""))
        End If
        Dim ret As Boolean = SQL2.SaveRow(DB.GetTableName(dbTable), ar, "GUID", theGUID, False)
        Return ret
    End Function

    ''' <summary>
    ''' Marks the row matched by GUIDField with Deleted = 1 instead of removing it. SetAsRestored
    ''' undoes this by writing Deleted = 0.
    ''' </summary>
    Public Shared Function SetAsDeleted(table As dbTables, GUID As String, Optional GUIDField As String = "GUID") As Boolean
        Dim ar As New ArrayList
        ar.Add(New SQL2.FieldValue("Deleted", 1))
        Dim ret As Boolean = SQL2.SaveRow(DB.GetTableName(table), ar, GUIDField, GUID, False)
        Return ret
    End Function

    Public Shared Function SetAsRestored(table As dbTables, GUID As String, Optional GUIDField As String = "GUID") As Boolean
        Dim ar As New ArrayList
        ar.Add(New SQL2.FieldValue("Deleted", 0))
        Dim ret As Boolean = SQL2.SaveRow(DB.GetTableName(table), ar, GUIDField, GUID, False)
        Return ret
    End Function

    ''' <summary>
    ''' Removes the row for real. SetDbLog runs first so that the deletion is logged under
    ''' CallerFunction.
    ''' </summary>
    Public Shared Function DELETE_FROM_TABLE(CallerFunction As String, table As dbTables, GUID As String, Optional GUIDField As String = "GUID") As Boolean
        SetDbLog(CallerFunction)
        Dim ret As Boolean = SQL2.DELETE_FROM_TABLE(DB.GetTableName(table), GUID, GUIDField)
        Return ret
    End Function

    Public Shared Function CLEAR_TABLE(CallerFunction As String, table As dbTables) As Boolean
        SetDbLog(CallerFunction)
        Dim ret As Boolean = SQL2.CLEAR_TABLE(DB.GetTableName(table))
        Return ret
    End Function

    ''' <summary>
    ''' Reads the single row matched by guidField, passing an empty string as the last argument of
    ''' SELECT_ROW_FROM_TABLE.
    ''' </summary>
    Public Shared Function GetDataRow(table As dbTables, guidValue As String, Optional guidField As String = "GUID") As DataRow
        Dim dr As DataRow = SQL2.SELECT_ROW_FROM_TABLE(DB.GetTableName(table), guidValue, guidField, "")
        Return dr
    End Function

    ' Escapes a value for use inside a quoted SQL string
    Friend Shared Function SqlText(value As String) As String
        ' Nothing is returned unchanged.
        If value Is Nothing Then
            Return value
        End If
        ' Doubles single quotes, so it's becomes it''s and stays inside the quoted literal.
        Dim ret As String = Replace(value, "'", "''")
        ' MySQL also treats a backslash as an escape character inside string literals, so
        ' backslashes are doubled only for that database type.
        If SQL2.GetDbType = SQL2.dbTypes.mysql Then
            ret = Replace(ret, "\", "\\")
        End If
        Return ret
    End Function

    ' Check for existing value
    Public Shared Function ExistingValue(dataRowGUID As String, dbTable As dbTables, fieldName As String, fieldValue As String, fieldType As Type) As Boolean
        Dim sw As New System.Text.StringBuilder
        Dim tableName As String = DB.GetTableName(dbTable)
        sw.AppendFormat("SELECT COUNT(*) FROM {0}", tableName)
        sw.AppendFormat(" WHERE GUID<>'{0}'", SqlText(dataRowGUID))
        ' Any type whose name contains "string" is quoted. For other types, a numeric value is
        ' written bare through CInt, so "42" gives "Field=42", while a non-numeric value is
        ' quoted.
        If fieldType.Name.ToLower.IndexOf("string") > -1 Then
            sw.AppendFormat(" AND {0}='{1}'", fieldName, SqlText(fieldValue))
        Else
            If IsNumeric(fieldValue) Then
                sw.AppendFormat(" AND {0}={1}", fieldName, CInt(fieldValue))
            Else
                sw.AppendFormat(" AND {0}='{1}'", fieldName, SqlText(fieldValue))
            End If
        End If
        Return SQL2.GetScalar(sw.ToString) > 0
    End Function

    ''' <summary>
    ''' Runs the same check on two fields together: it returns True only when another row matches
    ''' both values.
    ''' </summary>
    Public Shared Function ExistingValue(dataRowGUID As String, dbTable As dbTables, fieldName1 As String, fieldValue1 As String, fieldType1 As Type, fieldName2 As String, fieldValue2 As String, fieldType2 As Type) As Boolean
        Dim sw As New System.Text.StringBuilder
        Dim tableName As String = DB.GetTableName(dbTable)
        sw.AppendFormat("SELECT COUNT(*) FROM {0}", tableName)
        sw.AppendFormat(" WHERE GUID<>'{0}'", SqlText(dataRowGUID))
        ' Here only Int32 is written unquoted. CInt throws on non-numeric text, and this overload
        ' does not test IsNumeric first.
        If fieldType1 Is GetType(System.Int32) Then
            sw.AppendFormat(" AND {0}={1}", fieldName1, CInt(fieldValue1))
        Else
            sw.AppendFormat(" AND {0}='{1}'", fieldName1, SqlText(fieldValue1))
        End If
        If fieldType2 Is GetType(System.Int32) Then
            sw.AppendFormat(" AND {0}={1}", fieldName2, CInt(fieldValue2))
        Else
            sw.AppendFormat(" AND {0}='{1}'", fieldName2, SqlText(fieldValue2))
        End If
        Return SQL2.GetScalar(sw.ToString) > 0
    End Function


End Class
End Class
