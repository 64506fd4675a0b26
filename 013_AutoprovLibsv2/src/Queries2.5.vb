' Queries for the autoprovisioning database, grouped by table: scheme parameters, messages, forms,
' logs, poll requests, files, internal settings and poll statistics. Each method builds a WHERE
' string or a list of field values and hands it to SQL2's select, count, save or execute helpers,
' doubling single quotes in several string inputs. Parameter lookup runs getParamValue into
' getParams, which first deletes surplus parameter rows and then reads the active one. Reading
' messages first tops up the messages table from a serialized dataset in App_Data. The stats
' methods turn timeslice rows into a dense, time-ordered list.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Collections.Generic
Imports System.Text
Imports HelpersObnorelPublic


#Region "Condensed from <<Queries.vb>>"
Partial Public Class Queries2

#Region "Params"

    Partial Public Class Params

        ''' <summary>
        ''' Returns the params text of the active, undeleted row for this scheme and type, or ""
        ''' when there is none. Before reading, it prunes rows whenever more than one row matches
        ''' the scheme and type.
        ''' </summary>
        Public Shared Function getParams(ByVal schemeGUID As String, ByVal paramsType As AutoprovConsts.ParamsTypes) As String
            Dim sqlWHERE As New Text.StringBuilder
            sqlWHERE.AppendFormat("SchemeGUID='{0}' AND paramsType={1}", Replace(schemeGUID, "'", "''"), CInt(paramsType))
            Dim paramsResult As String
            ' The count uses only scheme and type, so the cleanup also sees inactive and deleted
            ' rows.
            Select Case SQL2.SELECT_COUNT_FROM_TABLE(tableNameParams, sqlWHERE.ToString)
                Case Is > 1
                    Dim idxMaxLen As Integer = 0
                    Dim arrToDelete As New ArrayList
                    Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(tableNameParams, sqlWHERE.ToString, "")
                    For Each row As DataRow In dt.Rows
                        ' A row is kept only if its params are longer than every earlier row's;
                        ' empty rows and rows of equal or shorter length are queued for deletion.
                        ' For lengths 5, 3, 8 in the order returned, the 5 row is kept (max 5),
                        ' the 3 row is deleted, and the 8 row is kept (max 8). Both the 5 and 8
                        ' rows survive, so the result depends on row order.
                        If row("params") > "" AndAlso CType(row("params"), String).Length > idxMaxLen Then
                            idxMaxLen = CType(row("params"), String).Length
                        Else
                            arrToDelete.Add(row("GUID"))
                        End If
                    Next
                    If arrToDelete.Count > 0 Then
                        ' The GUIDs are quoted and joined with commas to form the IN list.
                        Dim sqlDelete As String = String.Format("DELETE FROM {0} WHERE GUID IN ({1})", tableNameParams, HelpersObnorelPublic.Common.ArrayToString(arrToDelete, ",", "'", "'"))
                        SQL2.ExecuteCommand(sqlDelete)
                    End If
            End Select
            ' The active and deleted filters are added only after the cleanup, so the cleanup
            ' weighs every row while the read below returns only a usable one.
            sqlWHERE.Append(" AND active=1")
            sqlWHERE.Append(" AND Deleted=0")
            Dim row_Data As DataRow = SQL2.SELECT_ROW_FROM_TABLE(tableNameParams, sqlWHERE.ToString, True)
            Dim params As String = ""
            ' No matching row leaves params as "".
            If Not row_Data Is Nothing Then params = row_Data("params")
            paramsResult = params
            Return paramsResult
        End Function

        ''' <summary>
        ''' Looks up a named parameter in up to three tiers: the scheme's company params, then its
        ''' default params, then the template XML if getDefaultFromTemplateXML is set. An empty
        ''' value counts as missing at every tier, so a parameter stored as "" falls through to the
        ''' next tier. The result is "" if no tier yields a value.
        ''' </summary>
        Public Shared Function getParamValue(ByVal schemeGUID As String, ByVal paramName As String, ByVal getDefaultFromTemplateXML As Boolean) As String

            Dim paramValue As String = ""
            Dim params As String = getParams(schemeGUID, AutoprovConsts.ParamsTypes.Company)
            If params > "" Then paramValue = HelpersAutoprov.Params.GetParamValue(params, paramName, HelpersAutoprov.Params.paramsListDelimiter.CrLf)

            If paramValue = "" Then
                params = getParams(schemeGUID, AutoprovConsts.ParamsTypes.Default)
                If params > "" Then paramValue = HelpersAutoprov.Params.GetParamValue(params, paramName, HelpersAutoprov.Params.paramsListDelimiter.CrLf)
            End If

            If paramValue = "" And getDefaultFromTemplateXML Then paramValue = HelpersAutoprov.XmlParams2.getParamValue(paramName)

            Return paramValue
        End Function

        ''' <summary>
        ''' Non-numeric or missing values become 1, and the value is clamped to 1..10 before the
        ''' decrement. The result therefore always lies in 0..9. For example, "15" gives 10 and then
        ''' 9, while "abc" or "-3" give 1 and then 0.
        ''' </summary>
        Public Shared Function getParamValue_MaxProxies(ByVal schemeGUID As String) As Integer
            Dim paramvalue As String = getParamValue(schemeGUID, "\System\MaxProxies", False)
            Dim maxProxies As Integer = IIf(IsNumeric(paramvalue), paramvalue, 1)
            maxProxies = Math.Max(maxProxies, 1)
            maxProxies = Math.Min(maxProxies, 10)
            maxProxies -= 1 'This is because realProxies are maxProxies+1
            Return maxProxies
        End Function

    End Class

#End Region

#Region "Messages"

    Public Class Messages

        ''' <summary>
        ''' Resolved once per class and shared by all its methods.
        ''' </summary>
        Private Shared tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Messages)

        ''' <summary>
        ''' Saves a message row, passing GUID as the key column and messageGUID as the key value.
        ''' Deleted is written only when saveDeleted is true, so a caller can save a message without
        ''' touching its deleted flag.
        ''' </summary>
        Public Shared Function Save(messageGUID As String, active As Integer, messageType As Integer, _
                              LCID As String, messageId As Integer, messageXML As String, deleted As Integer, saveDeleted As Boolean) As Boolean
            Dim arl As New ArrayList
            arl.Add(New SQL2.FieldValue("GUID", messageGUID))
            arl.Add(New SQL2.FieldValue("active", active))
            arl.Add(New SQL2.FieldValue("messageType", messageType))
            arl.Add(New SQL2.FieldValue("LCID", LCID))
            arl.Add(New SQL2.FieldValue("messageId", messageId))
            arl.Add(New SQL2.FieldValue("messageXML", messageXML))
            If saveDeleted Then arl.Add(New SQL2.FieldValue("Deleted", deleted))
            Dim ok As Boolean = SQL2.SaveRow(tableName, arl, "GUID", messageGUID, False)
            Return ok
        End Function


        ''' <summary>
        ''' Returns the undeleted messages ordered by type, after inserting each type/LCID pair
        ''' found in the bundled dataset that the table lacks. A pair whose stored rows are all
        ''' deleted counts as missing and is inserted again.
        ''' </summary>
        Private Shared Function getAndCheckMessages() As DataTable
            Dim wasAdded As Boolean = False
            Dim wWhere As String = "Deleted=0"
            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(tableName, "*", "MessageType", SQL2.OrderBY.ASC, wWhere, 0)

            'Вдигам XML-а от app_Data и проверявам дали има липсващи messages
            Dim binFileName As String = String.Format("{0}App_Data\base_configuration.bin", System.Web.HttpContext.Current.Request.PhysicalApplicationPath)
            ' The path comes from the current HTTP request's physical application path, so this
            ' needs a live web request.
            Dim fileBytes As Byte() = InOut.FileToByteArray("", binFileName)
            ' The file holds a serialized DataSet; a table named like the messages table supplies
            ' the install-time message rows.
            Dim ds As DataSet = HelpersObnorelPublic.Data.DeserializeDataset(fileBytes, True, "YOUR_DATASET_KEY")
            ' If the dataset has no such table, nothing is added and the first query's result is
            ' returned.
            If ds.Tables.Contains(tableName) Then
                Dim dt_Install As DataTable = ds.Tables(tableName)
                For Each row As DataRow In dt_Install.Rows
                    Dim msgType As AutoprovConsts.MessageTypes = row("messageType")
                    Dim LCID As String = row("LCID")
                    ' Messages match by type and LCID, not by GUID. Each missing row therefore
                    ' gets a fresh 32-character GUID and active=1, while messageId, XML and
                    ' Deleted are copied from the source row.
                    Dim whereFind As String = String.Format("messageType={0} AND LCID='{1}'", CInt(msgType), LCID)
                    If dt.Select(whereFind).Length = 0 Then
                        Save(HelpersObnorelPublic.Common.NewGUID(32), 1, msgType, LCID, row("messageId"), row("messageXML"), row("Deleted"), True)
                        wasAdded = True
                    End If
                Next
            End If
            ' Reloads only when something was inserted, so the new rows appear in the sorted
            ' result.
            If wasAdded Then
                dt = SQL2.SELECT_FROM_TABLE(tableName, "*", "MessageType", SQL2.OrderBY.ASC, wWhere, 0)
            End If
            Return dt
        End Function

        ''' <summary>
        ''' Adds a boolActive column that mirrors the integer active value as a Boolean, where
        ''' nonzero becomes True. It returns that table together with a table built from the
        ''' MessageTypes enum.
        ''' </summary>
        Public Shared Function getMessages() As DataSet
            Dim dt As DataTable = getAndCheckMessages()

            dt.Columns.Add(New DataColumn("boolActive", GetType(Boolean)))
            For Each dr As DataRow In dt.Rows
                dr("boolActive") = CType(dr("active"), Boolean)
            Next

            Dim ds As New DataSet
            ds.Tables.Add(dt)
            ds.Tables.Add(Converts.EnumToDataTable(GetType(AutoprovConsts.MessageTypes), True))
            ' Table names are set after both tables are added: index 0 is the stored messages, and
            ' index 1 is the enum table.
            ds.Tables(0).TableName = "Messages"
            ds.Tables(1).TableName = "MessageTypes"

            Return ds
        End Function

        ''' <summary>
        ''' Builds a type/name list whose first row is -1 with an empty name, acting as a blank
        ''' choice. Then follows one row per stored message, named by its enum member. Messages
        ''' sharing a type in several LCIDs yield repeated rows, and a type not defined in the enum
        ''' gets no name.
        ''' </summary>
        Public Shared Function getAvailableMessages() As DataTable
            Dim ds As DataSet = getMessages()

            Dim dtTypes As New DataTable
            dtTypes.Columns.Add(New DataColumn("messageType", GetType(Integer)))
            dtTypes.Columns.Add(New DataColumn("Message", GetType(String)))

            Dim dr As DataRow = dtTypes.NewRow
            dr("messageType") = -1
            dr("Message") = ""
            dtTypes.Rows.Add(dr)

            For Each row As DataRow In ds.Tables("Messages").Rows
                dr = dtTypes.NewRow
                dr("messageType") = row("messageType")

                Dim msgType As AutoprovConsts.MessageTypes = CType(row("messageType"), AutoprovConsts.MessageTypes)
                Dim msgName As String = System.Enum.GetName(GetType(AutoprovConsts.MessageTypes), msgType)
                dr("Message") = msgName

                dtTypes.Rows.Add(dr)
            Next

            Return dtTypes
        End Function

    End Class

#End Region

#Region "Forms"
    Public Class Forms

        Private Shared tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Forms)

        ''' <summary>
        ''' Saves a form row keyed by GUID, storing formType as its integer value.
        ''' </summary>
        Public Shared Function Save(formGUID As String, isActive As Integer, formType As AutoprovConsts.FormType, description As String, _
                        content As String, width As Integer, height As Integer, positioning As Integer) As Boolean
            Dim arl As New ArrayList
            arl.Add(New SQL2.FieldValue("GUID", formGUID))
            arl.Add(New SQL2.FieldValue("isActive", isActive))
            arl.Add(New SQL2.FieldValue("formType", CInt(formType)))
            arl.Add(New SQL2.FieldValue("description", description))
            arl.Add(New SQL2.FieldValue("content", content))
            arl.Add(New SQL2.FieldValue("width", width))
            arl.Add(New SQL2.FieldValue("height", height))
            arl.Add(New SQL2.FieldValue("positioning", positioning))
            Dim ok As Boolean = SQL2.SaveRow(tableName, arl, "GUID", formGUID, False)
            Return ok
        End Function

        ''' <summary>
        ''' Returns the undeleted forms of one type, in no particular order.
        ''' </summary>
        Public Shared Function getForms(ByVal formType As AutoprovConsts.FormType) As DataTable
            Dim sqlw As String = String.Format("Deleted=0 AND FormType={0}", CInt(formType))
            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(tableName, sqlw, "")
            Return dt
        End Function

    End Class
#End Region

#Region "Logs"
    Public Class Logs

        Private Shared tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Logs)

        ''' <summary>
        ''' Picks the log scope in order. A given schemeGUID restricts the logs to that scheme.
        ''' Otherwise a non-super-admin with a scheme list is restricted to those schemes. In every
        ''' other case no filter is applied.
        ''' </summary>
        Public Shared Function getLogs(schemeGUID As String, accountGUID As String, agentIsSuperAdmin As Boolean, _
                                       agentSchemes As ArrayList) As DataTable
            Dim sql_SELECT As String = "schemeGUID, accountGUID, reqLIC, reqLCID, LicenseKey, VersionID, WindowsUser, LocalIP" _
            & ", reqDisplayName, reqUsername, reqAuthUsername, reqPassword, reqIntUsername, reqIntPassword, errorIndex, CreatedDate"
            Dim sql_WHERE As String = ""
            If schemeGUID > "" Then '<:::.....gets the logs ONLY for this scheme...
                sql_WHERE = String.Format("SchemeGUID='{0}'", Replace(schemeGUID, "'", "''"))
            ElseIf Not agentIsSuperAdmin And Not agentSchemes Is Nothing Then
                sql_WHERE = String.Format("SchemeGUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(agentSchemes, ",", "'", "'"))
            End If

            ' Newest entries come first.
            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(tableName, sql_SELECT, "CreatedDate", SQL2.OrderBY.DESC, sql_WHERE, 0) '<--...this query can get heavy after 1Mil records...
            dt.Columns.Add(New DataColumn("Scheme", GetType(String)))
            dt.Columns.Add(New DataColumn("foundAccount", GetType(Boolean)))

            ' All schemes are loaded once, and each log row looks up its scheme in memory.
            Dim dt_Schemes As DataTable = SQL2.GetDataTable("SELECT GUID, Description FROM " & HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Schemes))
            For Each row As DataRow In dt.Rows
                ' Scheme is filled only when no schemeGUID was passed, since a single-scheme query
                ' already names its scheme. A scheme GUID not found among the schemes gives
                ' "unknown!", and an empty GUID leaves Scheme blank.
                If schemeGUID = "" AndAlso row("schemeGUID") > "" Then
                    Dim foundScheme As DataRow() = dt_Schemes.Select("GUID='" & row("schemeGUID") & "'")
                    If foundScheme.Length > 0 Then
                        row("Scheme") = foundScheme(0)("Description")
                    Else
                        row("Scheme") = "unknown!"
                    End If
                End If
                ' True whenever the log row carries a non-empty account GUID.
                row("foundAccount") = row("accountGUID") > ""
            Next

            ' The GUID columns are dropped only after the derived columns are filled, so callers
            ' see the description and flag instead of IDs.
            dt.Columns.Remove("schemeGUID")
            dt.Columns.Remove("accountGUID")

            Return dt
        End Function

    End Class

#End Region

#Region "pollRequests"
    Public Class pollRequests

        ''' <summary>
        ''' Returns poll requests with a scheme description in place of the scheme GUID. On MySQL
        ''' and Access, only requests from the last 60 minutes of the web server's clock are
        ''' returned, using each engine's date literal syntax.
        ''' </summary>
        Public Shared Function getPolls(schemeGUID As String) As DataTable

            Dim sqlMain As New Text.StringBuilder
            Dim dbType As SQL2.dbTypes = SQL2.GetDbType
            sqlMain.AppendFormat("SELECT PollDate, LICID, SchemeGUID FROM {0}", HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.pollingRequests))
            Select Case dbType
                Case SQL2.dbTypes.MySQL
                    sqlMain.AppendFormat(" WHERE PollDate>'{0}'", HelpersObnorelPublic.Common.MySqlDate(Now.AddMinutes(-60), True))
                Case SQL2.dbTypes.MSAccess
                    sqlMain.AppendFormat(" WHERE PollDate>#{0}#", HelpersObnorelPublic.Common.OleDbDate(Now.AddMinutes(-60), True))
                Case SQL2.dbTypes.MSSQL
                    ' 1=1 gives the optional scheme clause below a WHERE to follow.
                    sqlMain.Append(" WHERE 1=1")
            End Select
            If schemeGUID > "" Then
                sqlMain.AppendFormat(" AND SchemeGUID='{0}'", Replace(schemeGUID, "'", "''"))
            End If

            ' Schemes are loaded once and matched per row in memory.
            Dim dtSchemes As DataTable = Schemes.getSchemesList(True, Nothing)
            Dim dt As DataTable = SQL2.GetDataTable(sqlMain.ToString())
            dt.Columns.Add(New DataColumn("scheme", GetType(String)))
            For Each dtrMain As DataRow In dt.Rows
                ' When no scheme matches, indexing the empty Select result throws. The exception
                ' is swallowed, so that row's scheme stays empty.
                Try : dtrMain("scheme") = dtSchemes.Select(String.Format("GUID='{0}'", dtrMain("SchemeGUID")))(0)("Description") : Catch : End Try
            Next
            dt.Columns.Remove("SchemeGUID")

            Return dt
        End Function

    End Class

#End Region 'pollRequests

#Region "Files"
    Public Class Files

        ''' <summary>
        ''' Lists a scheme's files sorted by name. FileBytes is selected only on request, so plain
        ''' listings do not load the binary content.
        ''' </summary>
        Public Shared Function GetFiles(schemeGUID As String, getFileBytes As Boolean) As DataTable
            Dim sql_SELECT As String = "GUID, FileName, FileSize, CreatedDate"
            If getFileBytes Then sql_SELECT &= ", FileBytes"
            Dim tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Files)
            Dim sql_WHERE As String = String.Format("SchemeGUID='{0}'", Replace(schemeGUID, "'", "''"))
            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(tableName, sql_SELECT, "FileName", SQL2.OrderBY.ASC, sql_WHERE, 0)
            Return dt
        End Function

        ''' <summary>
        ''' Fetches a single file row by its GUID column.
        ''' </summary>
        Public Shared Function GetFile(fileGUID As String) As DataRow
            Dim tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Files)
            Dim dr As DataRow = SQL2.SELECT_ROW_FROM_TABLE(tableName, fileGUID, "GUID", "")
            Return dr
        End Function

        ''' <summary>
        ''' True when the scheme already has at least one file with this exact name.
        ''' </summary>
        Public Shared Function FileExists(schemeGUID As String, fileName As String) As Boolean
            Dim tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Files)
            Dim sql_WHERE As String = String.Format("SchemeGUID='{0}' AND FileName='{1}'", Replace(schemeGUID, "'", "''"), Replace(fileName, "'", "''"))
            Dim scount As Integer = SQL2.SELECT_COUNT_FROM_TABLE(tableName, sql_WHERE)
            Return scount > 0
        End Function

        ''' <summary>
        ''' Saves a new file row stamped with the current local time. The GUID key value is passed
        ''' empty, unlike the other Save methods, which pass an existing GUID. Name clashes are not
        ''' checked here; FileExists is separate.
        ''' </summary>
        Public Shared Function SaveFile(schemeGUID As String, fileName As String, fileSize As Double, fileBytes As Byte()) As Boolean
            Dim arl As New ArrayList
            arl.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
            arl.Add(New SQL2.FieldValue("FileName", fileName))
            arl.Add(New SQL2.FieldValue("FileSize", fileSize))
            arl.Add(New SQL2.FieldValue("FileBytes", fileBytes))
            arl.Add(New SQL2.FieldValue("CreatedDate", Now))
            Dim ok As Boolean = SQL2.SaveRow(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Files), arl, "GUID", "", False)
            Return ok
        End Function

    End Class

#End Region

#Region "Settings"
    Public Class Settings

        ''' <summary>
        ''' Keeps one row per setting type, keyed by the type's integer value, and stores the enum
        ''' name alongside it. settingData is left out of the saved fields when it is Nothing.
        ''' </summary>
        Public Shared Function SaveSetting(settingType As AutoprovConsts.Intern.SettingType, settingValue As String, settingData As Byte()) As Boolean
            Dim arl As New ArrayList
            arl.Add(New SQL2.FieldValue("settingType", CInt(settingType)))
            arl.Add(New SQL2.FieldValue("settingName", System.Enum.GetName(GetType(AutoprovConsts.Intern.SettingType), settingType)))
            arl.Add(New SQL2.FieldValue("settingValue", settingValue))
            If Not settingData Is Nothing Then
                arl.Add(New SQL2.FieldValue("settingData", settingData))
            End If
            Dim ok As Boolean = SQL2.SaveRow(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.intern_settings), arl, "settingType", CInt(settingType), False)
            Return ok
        End Function

        ''' <summary>
        ''' Reads settingValue for one setting type as a single scalar.
        ''' </summary>
        Public Shared Function GetSettingValue(settingType As AutoprovConsts.Intern.SettingType) As String
            Dim tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.intern_settings)
            Dim sqlw As String = String.Format("SettingType={0}", CInt(settingType))
            Dim result As String = SQL2.SELECT_SCALAR_FROM_TABLE(tableName, "settingValue", sqlw, GetType(String))
            Return result
        End Function

        ''' <summary>
        ''' Binary counterpart of GetSettingValue, reading settingData.
        ''' </summary>
        Public Shared Function GetSettingData(settingType As AutoprovConsts.Intern.SettingType) As Byte()
            Dim tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.intern_settings)
            Dim sqlw As String = String.Format("SettingType={0}", CInt(settingType))
            Dim result As Byte() = SQL2.SELECT_SCALAR_FROM_TABLE(tableName, "settingData", sqlw, GetType(Byte()))
            Return result
        End Function

    End Class

#End Region

#Region "Stats"
    Public Class Stats
        Public Class Polling

            ''' <summary>
            ''' Counts distinct LICIDs per slice of interval seconds over the last periodHours
            ''' hours, optionally for one scheme. It then converts the slices to DateTimes and pads
            ''' the slices that had no polls.
            ''' </summary>
            Public Shared Function GetPollStats(schemeGUID As String, periodHours As Integer, interval As Integer) As List(Of AutoprovLibs.v2.Structures.DB.poll_counter)
                Dim tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_polls)

                Dim sqlStats As New Text.StringBuilder
                sqlStats.Append("SELECT")
                ' CEILING(t/interval)*interval rounds each timestamp up to its slice end, so
                ' slices are labelled by their end. With interval 300, a timestamp of 1000 seconds
                ' gives ceiling(3.33)=4, which is 1200.
                sqlStats.AppendFormat(" CEILING(UNIX_TIMESTAMP(CONVERT_TZ(RoboTimeStamp, '+00:00', @@global.time_zone))/{0})*{0} As TimeSlice,", interval)
                ' DISTINCT makes a device that polls several times in one slice count once.
                sqlStats.Append(" COUNT(DISTINCT(LICID)) AS PollCount")
                sqlStats.AppendFormat(" FROM {0}", tableName)
                sqlStats.AppendFormat(" WHERE RoboTimeStamp>= DATE_SUB(NOW(), INTERVAL {0} HOUR)", periodHours)
                If schemeGUID > "" Then sqlStats.AppendFormat(" AND SchemeGUID='{0}'", Replace(schemeGUID, "'", "''"))
                sqlStats.Append(" GROUP BY TimeSlice")
                sqlStats.Append(" ORDER BY TimeSlice ASC")

                Dim dt_Stats As DataTable = SQL2.GetDataTable(sqlStats)
                Dim dt_Stats_deserialized As List(Of AutoprovLibs.v2.Structures.DB.poll_counter_temp) = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.poll_counter_temp)(dt_Stats)

                Dim result As New List(Of AutoprovLibs.v2.Structures.DB.poll_counter)
                For Each item As AutoprovLibs.v2.Structures.DB.poll_counter_temp In dt_Stats_deserialized
                    ' TimeSlice holds seconds since 1970-01-01 and becomes a DateTime that the
                    ' padding below treats as UTC.
                    result.Add(New AutoprovLibs.v2.Structures.DB.poll_counter() With {.PollCount = item.PollCount, .TimeSlice = New DateTime(1970, 1, 1).AddSeconds(item.TimeSlice)})
                Next

                ' Pads the range with empty entries so that times without polls show as zero. The
                ' padding starts at the first slice end of the period by the web server's clock, in
                ' UTC like the slices, while the query uses the database's NOW, and steps interval
                ' seconds. interval must be above zero, or this loop never advances.
                Dim epoch As New DateTime(1970, 1, 1)
                ' Uses the same round-up-to-a-multiple rule as the query, so padded slices line up
                ' exactly with returned ones. With interval 3600, periodHours 24 and UTC now at
                ' 10:20, padding runs from yesterday 11:00 through today 10:00. Today's 11:00
                ' slice appears only if the query returned it.
                Dim dateStartForeach As Date = epoch.AddSeconds(Math.Ceiling((Date.UtcNow.AddHours(-periodHours) - epoch).TotalSeconds / interval) * interval)
                While dateStartForeach < Date.UtcNow
                    ' Find is a linear scan, so padding costs grow with slices times results.
                    If result.Find(Function(x) x.TimeSlice = dateStartForeach) Is Nothing Then
                        result.Add(New AutoprovLibs.v2.Structures.DB.poll_counter() With {.TimeSlice = dateStartForeach})
                    End If
                    dateStartForeach = dateStartForeach.AddSeconds(interval)
                End While

                ' Padded entries were appended at the end, so the list is re-sorted by time.
                result = (From x In result Order By x.TimeSlice Ascending Select x).ToList

                Return result
            End Function

        End Class
    End Class

#End Region

#Region "OLD Stats & Polling"
    Partial Public Class StatsOLD
        Partial Public Class Polling

            ''' <summary>
            ''' Table name resolved once for this class.
            ''' </summary>
            Private Shared db_ninja_poll_counter As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_poll_counter)

            'OLD:
            Public Shared Function GetStats(schemeGUID As String, dateStart As Date, interval As Integer) As List(Of AutoprovLibs.v2.Structures.DB.poll_counter)
                Dim filters As New ArrayList
                filters.Add(String.Format("CreatedDate BETWEEN '{0}' AND CURDATE()", HelpersObnorelPublic.Common.MySqlDate(dateStart, True)))
                If schemeGUID > "" Then filters.Add(String.Format("SchemeGUID='{0}'", schemeGUID))
                Dim sqlW As String = HelpersObnorelPublic.Common.ArrayToString(filters, " AND ")


                Dim sqlStatsAllTime As New Text.StringBuilder
                ' Sums the stored PollCount values per slice of interval seconds, using the same
                ' round-up-to-slice-end rule as GetPollStats.
                sqlStatsAllTime.AppendFormat("SELECT SUM(PollCount) AS PollCount, ROUND((CEILING(UNIX_TIMESTAMP(CreatedDate)/{0})*{0})) As TimeSlice", interval)
                sqlStatsAllTime.AppendFormat(" FROM {0}", db_ninja_poll_counter)
                sqlStatsAllTime.Append(" GROUP BY TimeSlice")

                Dim dt_AllTime As DataTable = SQL2.GetDataTable(sqlStatsAllTime)
                Dim dt_AllTime_deserialized As List(Of AutoprovLibs.v2.Structures.DB.poll_counter_temp) = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.poll_counter_temp)(dt_AllTime)

                Dim result As New List(Of AutoprovLibs.v2.Structures.DB.poll_counter)
                For Each item As AutoprovLibs.v2.Structures.DB.poll_counter_temp In dt_AllTime_deserialized
                    ' Slice seconds since 1970 become DateTimes that the padding below treats as
                    ' UTC.
                    result.Add(New AutoprovLibs.v2.Structures.DB.poll_counter() With {.PollCount = item.PollCount, .TimeSlice = New DateTime(1970, 1, 1).AddSeconds(item.TimeSlice)})
                Next

                ' Same padding as in GetPollStats, here starting from the first slice end after
                ' dateStart; interval must be above zero here too.
                Dim epoch As New DateTime(1970, 1, 1)
                ' dateStart is converted to UTC first; a date of unspecified kind is treated as
                ' local time by ToUniversalTime. Padding then starts at the first slice end at or
                ' after that moment.
                Dim dateStartForeach As Date = epoch.AddSeconds(Math.Ceiling((dateStart.ToUniversalTime() - epoch).TotalSeconds / interval) * interval)
                While dateStartForeach < Date.UtcNow
                    If result.Find(Function(x) x.TimeSlice = dateStartForeach) Is Nothing Then
                        result.Add(New AutoprovLibs.v2.Structures.DB.poll_counter() With {.TimeSlice = dateStartForeach})
                    End If
                    dateStartForeach = dateStartForeach.AddSeconds(interval)
                End While

                ' Re-sorts so the appended padding falls into time order.
                result = (From x In result Order By x.TimeSlice Ascending Select x).ToList

                Return result
            End Function

        End Class
    End Class

#End Region

End Class

#End Region
