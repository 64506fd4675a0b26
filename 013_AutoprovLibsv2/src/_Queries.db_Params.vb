' Stores and reads parameter sets per scheme and type. Save keeps one active gpo set per scheme by
' clearing the active flag before writing. getParams_DT reads rows with a Boolean copy of the
' active flag, and getParams_DS pairs them with a lookup table of message types.
Imports System.Data

Partial Public Class Queries2
    Partial Public Class Params
        ''' <summary>
        ''' Resolved once, when the class is first used; the methods below resolve the same table
        ''' name again on each call.
        ''' </summary>
        Private Shared tableNameParams As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_Params)

        Public Shared Function Save(ByVal paramsGUID As String, ByVal schemeGUID As String, ByVal active As Integer, ByVal paramsType As AutoprovConsts.ParamsTypes, ByVal lcid As String, ByVal params As String, ByVal messageType As Integer, ByVal deleted As Integer, ByVal saveDeleted As Boolean) As Boolean
            Dim sql As String = ""

            ' When gpo params are saved as active, every row of that scheme and type is first set
            ' inactive. After the save, the row just written is then the only active one unless
            ' another write intervenes.
            If paramsType = AutoprovConsts.ParamsTypes.gpo And active = 1 Then
                sql = String.Format("UPDATE {0} SET active=0 WHERE SchemeGUID='{1}' AND ParamsType={2}", HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_Params), Replace(schemeGUID, "'", "''"), CInt(paramsType))
                HelpersObnorelPublic.SQL2.ExecuteCommand(sql)
            End If

            Dim fieldValues As New ArrayList
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("GUID", paramsGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("active", active))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("paramsType", CInt(paramsType)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("lcid", lcid))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("params", params))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("messageType", messageType))
            ' Deleted is written only when saveDeleted is True; otherwise the stored flag is left
            ' untouched.
            If saveDeleted Then fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("Deleted", deleted))
            Return HelpersObnorelPublic.SQL2.SaveRow(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_Params), fieldValues, "GUID", paramsGUID)
        End Function

        Public Shared Function getParams_DT(ByVal schemeGUID As String, ByVal paramsType As AutoprovConsts.ParamsTypes, ByVal deletedParams As Boolean) As System.Data.DataTable
            Dim sql As String = ""

            sql = "SELECT * FROM " & HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.db_Params)
            ' paramsType is concatenated as its underlying integer. An empty schemeGUID drops the
            ' scheme condition and returns matching rows of all schemes, and deletedParams False
            ' keeps only rows with Deleted=0.
            sql &= " WHERE paramsType=" & paramsType
            If schemeGUID > "" Then sql &= " AND SchemeGUID='" & Replace(schemeGUID, "'", "''") & "'"
            If Not deletedParams Then sql &= " AND Deleted=0"

            Dim dtParams As System.Data.DataTable = HelpersObnorelPublic.SQL2.GetDataTable(sql)

            dtParams.Columns.Add(New DataColumn("boolActive", GetType(Boolean)))

            For Each dr As DataRow In dtParams.Rows
                dr("boolActive") = CBool(dr("active"))
            Next

            Return dtParams
        End Function

        Public Shared Function getParams_DS(ByVal schemeGUID As String, ByVal paramsType As AutoprovConsts.ParamsTypes, ByVal deletedParams As Boolean) As System.Data.DataSet
            Dim ds As New System.Data.DataSet
            ds.Tables.Add(getParams_DT(schemeGUID, paramsType, deletedParams))
            ds.Tables.Add(HelpersObnorelPublic.Converts.EnumToDataTable(GetType(AutoprovConsts.MessageTypes), True))
            ' Renamed so the lookup's key column shares the name messageType with the params
            ' table, letting consumers join or bind the two by that name.
            ds.Tables(1).Columns(0).ColumnName = "messageType"
            ds.Tables(1).Columns(1).ColumnName = "Message"

            ds.Tables(0).TableName = "Params"
            ds.Tables(1).TableName = "Messages"

            Return ds
        End Function
    End Class
End Class
