Imports System.Data
Imports AutoprovConsts
Imports HelpersAutoprov
Imports HelpersObnorelPublic

Partial Class Queries2

Public Class ImportExport

    ''' <summary>
    ''' Serializes whole tables into password-protected bytes. When exportableTables is non-empty,
    ''' it picks the tables. Otherwise every dbTables member not listed in notExportableTables is
    ''' taken. When both are empty or Nothing, the serialized DataSet holds no tables.
    ''' </summary>
    Public Shared Function ExportDatabase(exportableTables() As dbTables, notExportableTables() As dbTables) As Byte()
        Dim ds As New DataSet
        Dim tables As New ArrayList

        ' List all tables to be exported
        If exportableTables IsNot Nothing AndAlso exportableTables.Length > 0 Then
            For Each dbTable As dbTables In exportableTables
                ' Several enum members can map to one table name, so names are deduplicated before
                ' any table is loaded.
                If Not tables.Contains(DB.GetTableName(dbTable)) Then tables.Add(DB.GetTableName(dbTable))
            Next
        ElseIf notExportableTables IsNot Nothing AndAlso notExportableTables.Length > 0 Then
            For Each dbTable As dbTables In [Enum].GetValues(GetType(dbTables))
                If Array.IndexOf(notExportableTables, dbTable) < 0 Then
                    If Not tables.Contains(DB.GetTableName(dbTable)) Then tables.Add(DB.GetTableName(dbTable))
                End If
            Next
        End If
        ' Fill the dataset with the data from all tables
        For Each tableName As String In tables
            Dim dt As DataTable = Nothing
            ' A table that fails to load is skipped without error, so the export still holds the
            ' others.
            Try
                dt = SQL2.SELECT_FROM_TABLE(tableName, "", "")
                ds.Tables.Add(dt)
                ' The DataTable is renamed to the database table name because ImportData uses that
                ' name as the target table.
                ds.Tables(ds.Tables.Count - 1).TableName = tableName
            Catch
            End Try
        Next
        Dim buff As Byte() = HelpersObnorelPublic.Data.SerializeDataset(ds, True, "<dataset-password>")
        Return buff
    End Function

    ' Deserializes the dataset and saves its rows in the DB
    Public Shared Function ImportData(dataBuff As Byte(), clearBeforeImport As Boolean, ByRef cntTables As Integer, ByRef cntTablesCleared As Integer, ByRef cntRows As Integer, ByRef errors As Integer, ByRef agentsImported As Boolean, ByRef schemesImported As Boolean) As Boolean
        cntTables = 0
        cntTablesCleared = 0
        cntRows = 0
        ' Assigning Nothing to an Integer sets it to 0.
        errors = Nothing
        agentsImported = False
        Common.SetDbLog("Queries.ImportExport.ImportData()")
        Dim ds As DataSet = HelpersObnorelPublic.Data.DeserializeDataset(dataBuff, True, "<dataset-password>")

        If ds IsNot Nothing Then
            For Each dt0 As DataTable In ds.Tables
                Dim tablename As String = dt0.TableName
                ' The first column is treated as the key column, and its type decides whether key
                ' values are quoted.
                Dim guidFieldName As String = dt0.Columns(0).ColumnName
                Dim fieldType As Type = dt0.Columns(0).DataType 'int or string
                Dim GUIDs As New ArrayList
                'clear tables before import
                If clearBeforeImport AndAlso SQL2.CLEAR_TABLE(tablename) Then
                    cntTablesCleared += 1
                End If

                ' Fetches no rows, only the target table's columns, so imported columns missing
                ' from the current schema are dropped below.
                Dim dt As DataTable = SQL2.SELECT_FROM_TABLE_LIMIT_0(tablename)
                Dim fields As DataColumnCollection = dt.Columns

                'collect the rows with the existing fields only
                Dim mfv2 As New List(Of List(Of SQL2.FieldValue))
                For Each dr As DataRow In dt0.Rows
                    Dim fv2 As New List(Of SQL2.FieldValue)

                    For Each dc As DataColumn In dt0.Columns
                        Dim fieldName As String = dc.ColumnName
                        If fields.Contains(fieldName) Then
                            Dim fieldValue As Object = dr(fieldName)
                            ' When the table was not cleared, a row with the same key is deleted
                            ' first so that the imported version can be inserted. For example, an
                            ' integer key 5 in column ID gives "ID=5", and a string key ab gives
                            ' "GUID='ab'".
                            If Not clearBeforeImport AndAlso dc.Ordinal = 0 Then 'del existing rows (on first field and when tableClear is unchecked)
                                Dim conditionTemplate As String = IIf(fieldType Is GetType(Integer), "{0}={1}", "{0}='{1}'")
                                Dim condition As String = String.Format(conditionTemplate, fieldName, If(TypeOf fieldValue Is String, Common.SqlText(CStr(fieldValue)), fieldValue))
                                If SQL2.SELECT_COUNT_FROM_TABLE(tablename, condition) > 0 Then
                                    SQL2.DELETE_FROM_TABLE(tablename, fieldValue, fieldName)
                                End If
                            End If

                            'change some unique values, or they will not be entered in the DB
                            If tablename = DB.GetTableName(dbTables.db_configurations_all) And fieldName.ToLower = "phoneid" Then
                                If Common.ExistingValue("", dbTables.db_configurations_all, fieldName, fieldValue, GetType(String)) Then
                                    fieldValue = HelpersObnorelPublic.Common.NewGUID(32)
                                End If
                            End If

                            ' The robotimestamp column is never saved.
                            If fieldName.ToLower <> "robotimestamp" Then
                                fv2.Add(New SQL2.FieldValue(fieldName, fieldValue))
                            End If
                        End If
                    Next
                    ' A row with no matching columns still adds an empty list.
                    mfv2.Add(fv2)
                Next

                Try
                    ' SaveMultiRows writes the whole table at once. The counters and flags change
                    ' only when it reports success. An exception adds one error for the table, and
                    ' the loop moves on to the next table.
                    If mfv2.Count > 0 Then
                        Dim cntRows1 As Integer = 0
                        If SQL2.SaveMultiRows(tablename, mfv2, guidFieldName, fieldType, cntRows1) Then
                            cntTables += 1
                            cntRows += cntRows1
                            If tablename = DB.GetTableName(dbTables.db_users) Then
                                agentsImported = True
                            ElseIf tablename = DB.GetTableName(dbTables.db_configurations_all) Then
                                schemesImported = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Log.WriteLog("ImportDatabase", String.Format("Table: {0}, Exception: {1}", tablename, ex.Message))
                    errors += 1
                End Try
            Next

            ds.Dispose()
            ds = Nothing
        End If

        Return True
    End Function

    ''' <summary>
    ''' Adds a table's rows to DS under the database table name. When DS already holds that name,
    ''' the new rows are merged into the existing table instead.
    ''' </summary>
    Private Shared Sub ExportDT(ByRef DS As DataSet, dbTable As dbTables, condition As String)
        Dim tableName As String = DB.GetTableName(dbTable)
        If DS.Tables.Contains(tableName) Then
            ' Two export names of one table (db_configurations and db_params are both the params table): its rows once.
            Dim more As DataTable = SQL2.SELECT_FROM_TABLE(tableName, condition, "")
            ' Merge matches rows by primary key. Making the first column the key on both tables
            ' means a row present in both is updated rather than added twice.
            more.PrimaryKey = {more.Columns(0)}
            DS.Tables(tableName).PrimaryKey = {DS.Tables(tableName).Columns(0)}
            DS.Tables(tableName).Merge(more)
            Exit Sub
        End If
        DS.Tables.Add(SQL2.SELECT_FROM_TABLE(tableName, condition, ""))
        DS.Tables(DS.Tables.Count - 1).TableName = tableName
    End Sub

    ''' <summary>
    ''' Accounts and groups are always exported. Users, messages, error params and schemes are added
    ''' according to the flags, and the whole set is serialized into password-protected bytes.
    ''' </summary>
    Public Shared Function ExportData(doExportAgents As Boolean, doExportSchemes As Boolean, doExportParamsError As Boolean, doExportMessages As Boolean) As Byte()
        Dim DS As New DataSet

        ExportDT(DS, dbTables.db_accounts, "Deleted=0")
        ExportDT(DS, dbTables.db_groups, "")

        If doExportAgents Then
            ExportDT(DS, dbTables.db_users, "Deleted=0")
        End If
        If doExportMessages Then
            ExportDT(DS, dbTables.db_messages, "Deleted=0")
        End If

        If doExportParamsError Then
            ' Only rows with paramsType 1 are exported here.
            ExportDT(DS, dbTables.db_configurations, String.Format("Deleted=0 AND paramsType={0}", 1))
        End If
        If doExportSchemes Then
            ExportSchemes(DS, "")
            ' DataSetName is set only when schemes are exported.
            DS.DataSetName = System.Enum.GetName(GetType(Consts.ImportExport.ExportType), Consts.ImportExport.ExportType.WholeDatabase)
        End If
        Dim dataBuff As Byte() = HelpersObnorelPublic.Data.SerializeDataset(DS, True, "<dataset-password>")
        Return dataBuff
    End Function


    ''' <summary>
    ''' Adds the non-deleted schemes, all of them or only schemeGUID when it is given, then the
    ''' configurations, params, apn and settings rows linked to them by schemeGUID, and then
    ''' tariffs. DS is ByRef, so a new DataSet reaches the caller when Nothing is passed in.
    ''' </summary>
    Public Shared Sub ExportSchemes(ByRef DS As DataSet, schemeGUID As String)
        If DS Is Nothing Then
            DS = New DataSet
        End If

        Dim tableName As String = DB.GetTableName(dbTables.db_configurations_all)

        Dim condition As String = "Deleted=0" & IIf(schemeGUID = "", "", String.Format(" AND GUID='{0}'", schemeGUID))
        Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(tableName, condition, "")
        ' This add does not go through ExportDT, so the table name must not already be in DS.
        DS.Tables.Add(dt)
        DS.Tables(DS.Tables.Count - 1).TableName = tableName

        Dim schemes As New ArrayList ' list of schemeGUIDs
        For Each dr As DataRow In dt.Rows
            schemes.Add(dr("GUID"))
        Next
        If schemes.Count > 0 Then
            ' For example, scheme GUIDs a and b give "Deleted=0 AND schemeGUID IN ('a','b')".
            condition = String.Format("Deleted=0 AND schemeGUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(schemes, ",", "'", "'"))
            tableName = DB.GetTableName(dbTables.db_configurations)
            dt = SQL2.SELECT_FROM_TABLE(tableName, condition, "")
            If DS.Tables.Contains(tableName) Then
                DS.Tables(tableName).Merge(dt)
            Else
                DS.Tables.Add(dt)
                DS.Tables(DS.Tables.Count - 1).TableName = tableName
            End If

            ' The params table gets the same filter without the Deleted condition.
            ExportDT(DS, dbTables.db_params, Replace(condition, "Deleted=0 AND ", ""))
            ExportDT(DS, dbTables.db_apn, condition)
            ExportDT(DS, dbTables.db_settings, condition)

            Dim accounts As New ArrayList
            ' The GUID of every exported settings row becomes the AccountGUID list used to select
            ' tariffs.
            For Each dr As DataRow In DS.Tables(DB.GetTableName(dbTables.db_settings)).Rows
                accounts.Add(dr("GUID"))
            Next
            ' When no values were collected, tariffs are left out, which avoids an empty IN ().
            If accounts.Count > 0 Then
                condition = String.Format("AccountGUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(accounts, ",", "'", "'"))
                ExportDT(DS, dbTables.db_tariffs, condition)
            End If
        End If
    End Sub
#Region "autobackup"
    ''' <summary>
    ''' Records one backup run as a new row in the backups table, with an empty GUID and True as the
    ''' last argument of SaveRow.
    ''' </summary>
    Public Shared Function SaveAutoBackup(dataLength As Integer, cntTables As Integer, cntRows As Integer, cntErrors As Integer) As Boolean
        Dim ar As New ArrayList
        ar.Add(New SQL2.FieldValue("DataLength", dataLength))
        ar.Add(New SQL2.FieldValue("CntTables", cntTables))
        ar.Add(New SQL2.FieldValue("CntRows", cntRows))
        ar.Add(New SQL2.FieldValue("CntErrors", cntErrors))
        Return SQL2.SaveRow(DB.GetTableName(dbTables.db_backups), ar, "GUID", "", True)
    End Function

    Public Shared Function GetLastAutoBackup() As DateTime
        ' Uses MySQL backtick quoting and LIMIT. Runs that saved no tables and no rows are
        ' skipped, so the date returned is that of the latest backup that stored data.
        Dim q As String = String.Format("SELECT CreatedDate FROM `{0}` WHERE CntTables>0 OR CntRows>0 ORDER BY CreatedDate DESC LIMIT 1", DB.GetTableName(dbTables.db_backups))
        Dim ret As DateTime = HelpersObnorelPublic.Common.NotNullValue(SQL2.GetScalar(q), GetType(System.DateTime))
        Return ret
    End Function
#End Region
End Class
End Class
