' Builds MySQL query text and calls the shared SQL helpers to read and write license keys, their
' phone IDs, logs, parameters, pricing rows and error logs, and to compute daily license
' statistics per scheme. Table names are resolved once into shared fields that every method,
' including those of the nested Stats class, uses. GetLicenseKeys chains three queries: a page of
' licenses, then the phone IDs of those keys, then the logs matching both. String inputs pass
' through SqlQuote before they are embedded in a WHERE clause. Statistics are padded with empty
' rows so that every requested scheme has one entry per day.
Imports System.IO
Imports System.Text

Partial Public Class Queries2

    Partial Public Class StatsOLD

        Partial Public Class Polling

        End Class
    End Class

    ''' <summary>
    ''' Holds only shared members. The table-name fields below are initialised when the type is
    ''' first used, and the nested Stats class reads them directly.
    ''' </summary>
    Public Class Licensing

        ''' <summary>
        ''' Each field holds the resolved table name that is placed into the FROM clauses. Changing
        ''' an enum entry here changes the table for every query that uses the field.
        ''' </summary>
        Private Shared pDB_keysLicenseCodes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.keysLicenseCodes)
        Private Shared pDB_keysLicenseCodesPhoneIDs As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.keysLicenseCodesPhoneIDs)
        Private Shared pDB_syncPhoneIdsDeletes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.syncPhoneIdsDeletes)
        Private Shared pDB_keysLicenseCodesParams As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.keysLicenseCodesParams)
        Private Shared pDB_keysLicenseCodesLogs As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.keysLicenseCodesLogs)
        Private Shared pDB_keysRequestLicenseCalculation As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.keysRequestLicenseCalculation)
        Private Shared pDB_keysRequestCustomers As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.keysRequestCustomers)
        Private Shared pDB_keysRequestHistory As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.keysRequestHistory)
        Private Shared pDB_keysLicensePricing As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.keysLicensePricing)
        Private Shared pDB_keysLicenseErrorLogs As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.keysLicenseErrorLogs)
        Private Shared pDB_schemes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.schemes)

        ''' <summary>
        ''' Doubles backslashes and single quotes so the value can sit inside a quoted SQL literal,
        ''' e.g. O'Br\x becomes O''Br\\x. Nothing is returned unchanged.
        ''' </summary>
        Private Shared Function SqlQuote(ByVal value As String) As String
            If value Is Nothing Then Return value
            Return value.Replace("\", "\\").Replace("'", "''")
        End Function

        Public Shared Function GetLicenseKeys(ByRef Count As Integer, ByVal dmLicenseKeys As String, ByVal dmPhoneIDs As String, ByVal dmLogs As String, ByVal dmSchemes As String, ByVal filter As Structures.Licensing.Filter) As DataSet
            ' Dashes are removed before trimming, so a key typed in dashed groups is compared in
            ' its stored, dash-free form.
            filter.LicenseKey = Replace(filter.LicenseKey, "-", "")
            filter.LicenseKey = Trim(filter.LicenseKey)

            Dim result As New DataSet
            Dim conditions As New ArrayList

            ' In Visual Basic, Nothing compares equal to "", so > "" holds only for a non-empty
            ' string, and an unset filter adds no condition.
            If filter.SchemeGUID > "" Then
                conditions.Add(String.Format("lic.SchemeGUID='{0}'", SqlQuote(filter.SchemeGUID)))
            End If
            If filter.CustomerNumber > "" Then
                conditions.Add(String.Format("lic.CustomerNumber LIKE '%{0}%'", SqlQuote(filter.CustomerNumber)))
            End If
            If filter.InvoiceNumber > "" Then
                conditions.Add(String.Format("lic.InvoiceNumber LIKE '%{0}%'", SqlQuote(filter.InvoiceNumber)))
            End If
            If filter.LicenseKey > "" Then
                ' A 20-character key after dash removal is matched exactly, e.g.
                ' "ABCDE-FGHIJ-KLMNO-PQRST" becomes 20 characters and uses =, while any shorter
                ' fragment is matched as a substring with LIKE.
                If filter.LicenseKey.Length = 20 Then
                    conditions.Add(String.Format("lic.LicenseKey='{0}'", SqlQuote(filter.LicenseKey)))
                Else
                    conditions.Add(String.Format("lic.LicenseKey LIKE '%{0}%'", SqlQuote(filter.LicenseKey)))
                End If
            End If
            ' A value of -1 or below leaves trial and non-trial keys unfiltered, and any other
            ' value is compared with IsTestKey as an integer.
            If filter.TrialKeys > -1 Then
                conditions.Add(String.Format("lic.IsTestKey={0}", CInt(filter.TrialKeys)))
            End If
            If filter.Deleted > -1 Then
                conditions.Add(String.Format("lic.Deleted={0}", CInt(filter.Deleted)))
            End If
            ' Only a phone filter brings the phone-ID table into the query, so the join condition
            ' is added together with the substring match on PhoneID or MD5.
            If filter.PhoneID > "" Then
                conditions.Add(String.Format("(lid.PhoneID LIKE '%{0}%' OR lid.MD5 LIKE '%{0}%')", SqlQuote(filter.PhoneID)))
                conditions.Add("lid.LicenseKey=lic.LicenseKey")
            End If

            Dim licTable As String = String.Format("{0} AS lic", pDB_keysLicenseCodes)
            Dim lidTable As String = String.Format("{0} AS lid", pDB_keysLicenseCodesPhoneIDs)
            ' The FROM list matches the conditions above: the phone-ID table is listed only when a
            ' phone filter exists, because the lid.* conditions would otherwise reference an
            ' unknown alias.
            Dim fromTables As String = CStr(IIf(String.IsNullOrEmpty(filter.PhoneID), licTable, licTable & ", " & lidTable))

            ' The count uses the same tables and conditions as the page query but ignores paging,
            ' so it reports the total number of matches for the pager.
            Count = HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(fromTables, HelpersObnorelPublic.Common.ArrayToString(conditions, " AND "))
            ' Licenses come newest first by LicenseDate. PageSize*PageIndex and PageSize are
            ' passed as the window, e.g. PageSize 25 and PageIndex 2 give 50 and 25.
            Dim licenses As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(fromTables, "lic.*", "lic.LicenseDate", HelpersObnorelPublic.SQL2.OrderBY.DESC, conditions, filter.PageSize * filter.PageIndex, filter.PageSize)

            Dim licenseKeys As New ArrayList
            For Each licenseRow As DataRow In licenses.Rows
                licenseKeys.Add(licenseRow("LicenseKey"))
            Next
            ' An empty page still yields IN (''), which keeps the SQL valid and matches no real
            ' key, instead of producing an empty IN () list.
            If licenseKeys.Count = 0 Then
                licenseKeys.Add("")
            End If

            Dim phoneIDsWhere As New StringBuilder
            phoneIDsWhere.AppendFormat("LicenseKey IN ({0})", HelpersObnorelPublic.Common.ArrayToString(licenseKeys, ",", "'", "'"))
            ' With a phone filter, only the matching phone rows of each listed license are
            ' returned, not all of that license's phone IDs.
            If filter.PhoneID > "" Then
                phoneIDsWhere.AppendFormat(" AND (PhoneID LIKE '%{0}%' OR MD5 LIKE '%{0}%')", SqlQuote(filter.PhoneID))
            End If
            Dim phoneIDs As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(pDB_keysLicenseCodesPhoneIDs, "*", "CreatedDate", HelpersObnorelPublic.SQL2.OrderBY.DESC, phoneIDsWhere.ToString(), 0)

            Dim phoneIDList As New ArrayList
            For Each phoneRow As DataRow In phoneIDs.Rows
                phoneIDList.Add(phoneRow("PhoneID"))
            Next
            ' Uses the same placeholder as the key list so the logs query below always has a
            ' non-empty PhoneID list.
            If phoneIDList.Count = 0 Then
                phoneIDList.Add("")
            End If

            ' Logs must match a key from the current page and a phone ID from the list above,
            ' which limits them to the licenses and phones being shown.
            Dim logsWhere As New StringBuilder
            logsWhere.AppendFormat("LicenseKey IN ({0})", HelpersObnorelPublic.Common.ArrayToString(licenseKeys, ",", "'", "'"))
            logsWhere.AppendFormat(" AND PhoneID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(phoneIDList, ",", "'", "'"))
            Dim logs As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(pDB_keysLicenseCodesLogs, "*", "CreatedDate", HelpersObnorelPublic.SQL2.OrderBY.DESC, logsWhere.ToString(), 0)

            ' The order of these Add calls fixes the table indexes that are renamed below, so the
            ' two blocks must stay aligned.
            result.Tables.Add(licenses)
            result.Tables.Add(phoneIDs)
            result.Tables.Add(logs)
            result.Tables.Add(Queries2.Schemes.getSchemesList(True, Nothing))

            result.Tables(0).TableName = dmLicenseKeys
            result.Tables(1).TableName = dmPhoneIDs
            result.Tables(2).TableName = dmLogs
            result.Tables(3).TableName = dmSchemes

            Return result
        End Function

        ''' <summary>
        ''' Returns the single license row whose GUID matches, with the GUID quoted into the WHERE
        ''' clause.
        ''' </summary>
        Public Shared Function GetLicenseKey(ByVal licenseGUID As String) As DataRow
            Dim where As String = String.Format("GUID='{0}'", SqlQuote(licenseGUID))
            Return HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(pDB_keysLicenseCodes, where, True)
        End Function

        ''' <summary>
        ''' Writes only the validUntil column of the license row identified by its GUID.
        ''' </summary>
        Public Shared Function SetLicenseValidUntil(ByVal theGUID As String, ByVal validUntil As Date) As Boolean
            Dim values As New ArrayList
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("validUntil", validUntil))
            Return HelpersObnorelPublic.SQL2.SaveRow(pDB_keysLicenseCodes, values, "GUID", theGUID, False)
        End Function

        ''' <summary>
        ''' Overwrites key, counter and factor of the license row identified by its GUID.
        ''' LicenseDate is written only when supplied.
        ''' </summary>
        Public Shared Function SetLicenseNewValues(ByVal theGUID As String, ByVal licenseKey As String, ByVal licenseCounter As Integer, ByVal factor As Double, ByVal licenseDate As Date) As Boolean
            Dim values As New List(Of HelpersObnorelPublic.SQL2.FieldValue)
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", licenseKey))
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseCounter", licenseCounter))
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("Factor", factor))
            ' Dates with a year of 1899 or earlier are skipped, e.g. an unset Date (year 1), so
            ' the stored LicenseDate is kept.
            If licenseDate.Year > 1899 Then
                values.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseDate", licenseDate))
            End If
            Return HelpersObnorelPublic.SQL2.SaveRow(pDB_keysLicenseCodes, values, "GUID", theGUID, False)
        End Function

        ''' <summary>
        ''' Reads the Params text stored for a license code, found through its LicenseCodeGUID
        ''' rather than the params row's own GUID.
        ''' </summary>
        Public Shared Function GetLicenseKeyParams(ByVal licenseGUID As String) As String
            Dim where As String = String.Format("LicenseCodeGUID='{0}'", SqlQuote(licenseGUID))
            Return CStr(HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(pDB_keysLicenseCodesParams, "Params", where, GetType(String)))
        End Function

        Public Shared Function SaveLicenseParams(ByVal licenseCodeGUID As String, ByVal params As String) As Boolean
            ' Looks up an existing params row for this license code so that saving reuses its GUID
            ' instead of creating another row.
            Dim paramsGUID As String = CStr(HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(pDB_keysLicenseCodesParams, "GUID", String.Format("LicenseCodeGUID='{0}'", SqlQuote(licenseCodeGUID)), GetType(String)))
            ' An empty or Nothing lookup result means no row exists yet, so a new GUID is
            ' generated for the row that SaveRow writes.
            If paramsGUID = "" Then
                paramsGUID = HelpersObnorelPublic.Common.NewGUID(32)
            End If

            Dim values As New List(Of HelpersObnorelPublic.SQL2.FieldValue)
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseCodeGUID", licenseCodeGUID))
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("Params", params))
            Return HelpersObnorelPublic.SQL2.SaveRow(pDB_keysLicenseCodesParams, values, "GUID", paramsGUID, False)
        End Function

        ''' <summary>
        ''' Deletes params rows by LicenseCodeGUID, so every params row of that license code is
        ''' matched.
        ''' </summary>
        Public Shared Function RemoveLicenseParams(ByVal licenseCodeGUID As String) As Boolean
            Return HelpersObnorelPublic.SQL2.DELETE_FROM_TABLE(pDB_keysLicenseCodesParams, licenseCodeGUID, "LicenseCodeGUID")
        End Function

        ''' <summary>
        ''' Returns only the scheme/customer pairs that also appear in the external XML definitions.
        ''' Read or parse failures are reported through ex, and in that case the list comes back
        ''' empty.
        ''' </summary>
        Public Shared Function GetLicensePricingSchemes(ByRef ex As Exception) As List(Of Structures.LicenseCalculationScheme)
            Dim sql As New StringBuilder
            ' DISTINCT applies to the whole selected row, so each scheme/customer pair from the
            ' request history appears once, joined to the customer's company name.
            sql.Append("SELECT DISTINCT(HIST.SchemeGUID) AS SchemeGUID, HIST.CustomerGUID, CUST.Company AS CustomerDesc")
            sql.AppendFormat(" FROM {0} AS HIST, {1} AS CUST", pDB_keysRequestHistory, pDB_keysRequestCustomers)
            sql.Append(" WHERE HIST.CustomerGUID = CUST.GUID")
            Dim schemesTable As DataTable = HelpersObnorelPublic.SQL2.GetDataTable(sql)

            Dim result As New List(Of Structures.LicenseCalculationScheme)
            Dim schemes As List(Of Structures.LicenseCalculationScheme) = HelpersObnorelPublic.Data.DataTableToList(Of Structures.LicenseCalculationScheme)(schemesTable)

            Dim fileName As String = "extern_scheme_definitions.xml"
            Dim filePath As String = Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, fileName)
            Dim xmlData As String = HelpersObnorelPublic.InOut.ReadTextData(filePath, ex)

            ' The XML is parsed only when reading the file raised no error. If it was read but
            ' could not be mapped, ex is set to a message naming the file and path.
            If ex Is Nothing Then
                Dim xmlEx As Exception = Nothing
                Dim definition As Structures.ExternSchemesDefinition = HelpersObnorelPublic.Data.XMLtoGeneric(Of Structures.ExternSchemesDefinition)(xmlData, "extern_schemes", xmlEx)
                If definition Is Nothing Then
                    ex = New Exception(String.Format("Could not read ""{0}""! Please make sure that the path ""{1}"" is correct and that IIS-Worker-Process has read access on it.", fileName, filePath))
                Else
                    For Each scheme As Structures.LicenseCalculationScheme In schemes
                        ' A pair is kept only when both its customer and its scheme are found in
                        ' the definitions, and the scheme description is taken from the XML.
                        Dim customer As Structures.ExternSchemesDefinition.Customer = definition.Customers.Find(Function(cust) cust.CustomerGUID = scheme.CustomerGUID)
                        If customer IsNot Nothing Then
                            Dim externScheme As Structures.ExternSchemesDefinition.Customer.ExternScheme = customer.ExternSchemes.Find(Function(ext) ext.SchemeGUID = scheme.SchemeGUID)
                            If externScheme IsNot Nothing Then
                                ' The description is set on the loop variable and that same
                                ' variable is added, so the value is kept whether the type is a
                                ' class or a structure.
                                scheme.SchemeDesc = externScheme.Description
                                result.Add(scheme)
                            End If
                        End If
                    Next
                End If
            End If

            ' Sorted by company name and then by scheme description, which gives the final display
            ' order.
            result = result.OrderBy(Function(item) item.CustomerDesc).ThenBy(Function(item) item.SchemeDesc).ToList()
            Return result
        End Function

        Public Shared Function GetLicensePricing(ByVal schemeGUID As String) As List(Of Structures.LicensePricing)
            Dim pricingTable As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(pDB_keysLicensePricing, String.Format("SchemeGUID='{0}'", SqlQuote(schemeGUID)), "")
            Dim pricing As List(Of Structures.LicensePricing) = HelpersObnorelPublic.Data.DataTableToList(Of Structures.LicensePricing)(pricingTable)
            ' CInt(True) is -1 in Visual Basic, so this comparer returns -1 when a's
            ' CalculationStart is later than b's and 0 otherwise.
            pricing.Sort(Function(a, b) CInt(a.CalculationStart > b.CalculationStart))
            Return pricing
        End Function

        ''' <summary>
        ''' Writes a pricing row keyed by theGUID. The GUID is also passed as a field value, so it
        ''' is stored in the row's GUID column.
        ''' </summary>
        Public Shared Function SaveLicensePricing(ByVal theGUID As String, ByVal customerGUID As String, ByVal schemeGUID As String, ByVal schemeDesc As String, ByVal calculationStart As Date, ByVal unitPrice As Double) As Boolean
            Dim values As New ArrayList
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("GUID", theGUID))
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("CustomerGUID", customerGUID))
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeDesc", schemeDesc))
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("CalculationStart", calculationStart))
            values.Add(New HelpersObnorelPublic.SQL2.FieldValue("UnitPrice", unitPrice))
            Return HelpersObnorelPublic.SQL2.SaveRow(pDB_keysLicensePricing, values, "GUID", theGUID, False)
        End Function

        ''' <summary>
        ''' Returns the key's error logs, newest first, together with the schemes list, each table
        ''' named by the caller.
        ''' </summary>
        Public Shared Function GetErrorLogs(ByVal LicenseKey As String, ByVal dmErrorLogs As String, ByVal dmSchemes As String) As DataSet
            Dim where As String = String.Format("LicenseKey='{0}'", SqlQuote(LicenseKey))
            Dim errorLogs As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(pDB_keysLicenseErrorLogs, "*", "CreatedDate", HelpersObnorelPublic.SQL2.OrderBY.DESC, where, 0)
            Dim schemes As DataTable = Queries2.Schemes.getSchemesList(True, Nothing)

            Dim result As New DataSet
            errorLogs.TableName = dmErrorLogs
            schemes.TableName = dmSchemes
            result.Tables.Add(errorLogs)
            result.Tables.Add(schemes)
            Return result
        End Function

        Public Class Stats

            ''' <summary>
            ''' Lists each scheme that has at least one license and is flagged IsBrand=1, ordered by
            ''' description.
            ''' </summary>
            Public Shared Function GetSchemes() As List(Of Structures.Schemes.Scheme)
                Dim fromTables As String = String.Format("{0} AS sch, {1} as lic", pDB_schemes, pDB_keysLicenseCodes)
                Dim fields As String = "DISTINCT(lic.SchemeGUID), sch.Description"
                Dim where As String = "sch.GUID=lic.SchemeGUID AND sch.IsBrand=1"
                Dim schemesTable As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(fromTables, fields, "Description", HelpersObnorelPublic.SQL2.OrderBY.ASC, where, 0)
                Return HelpersObnorelPublic.Data.DataTableToList(Of Structures.Schemes.Scheme)(schemesTable)
            End Function

            Public Shared Function GetLicenseStats(ByVal schemes As ArrayList, ByVal dateStart As Date, ByVal dateEnd As Date) As List(Of Structures.HandlerResponse.LicenseStats)
                ' An empty list gets a "" entry, which changes the caller's ArrayList and keeps
                ' the IN list below valid. The padding loop then adds one row per day with an
                ' empty SchemeGUID.
                If schemes.Count = 0 Then
                    schemes.Add("")
                End If

                Dim quotedSchemes As New ArrayList
                For Each schemeItem As Object In schemes
                    quotedSchemes.Add(SqlQuote(CStr(schemeItem)))
                Next

                Dim sql As New StringBuilder
                ' Grouping by day and scheme yields one row per pair, with the counters of all
                ' licenses on that day summed and cast to an unsigned integer.
                sql.Append("SELECT DISTINCT DATE(lic.LicenseDate) AS LicenseDay, CAST(SUM(lic.LicenseCounter) AS UNSIGNED) AS LicenseCounter, lic.SchemeGUID, sch.Description AS SchemeDescription")
                sql.AppendFormat(" FROM {0} AS lic, {1} AS sch", pDB_keysLicenseCodes, pDB_schemes)
                sql.Append(" WHERE lic.SchemeGUID= sch.GUID")
                sql.AppendFormat(" AND lic.SchemeGUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(quotedSchemes, ",", "'", "'"))
                sql.AppendFormat(" AND lic.LicenseDate BETWEEN '{0}' AND '{1}'", HelpersObnorelPublic.Common.MySqlDate(dateStart, True), HelpersObnorelPublic.Common.MySqlDate(dateEnd, True))
                sql.Append(" GROUP BY LicenseDay, SchemeGUID")
                sql.Append(" ORDER BY LicenseDay ASC;")

                Dim statsTable As DataTable = HelpersObnorelPublic.SQL2.GetDataTable(sql)
                Dim stats As List(Of Structures.HandlerResponse.LicenseStats) = HelpersObnorelPublic.Data.DataTableToList(Of Structures.HandlerResponse.LicenseStats)(statsTable)

                ' Fills the gaps so each scheme has a row for every day. Days run from dateStart
                ' up to but not including dateEnd, e.g. days 1 to 4 give entries for days 1, 2 and
                ' 3.
                For Each scheme As Object In schemes
                    Dim currentDay As Date = dateStart
                    Do While currentDay < dateEnd
                        ' A row is added only when no query row exists for that scheme and day, so
                        ' existing counts are never duplicated. The added rows have the counter
                        ' left at its default value.
                        If stats.Find(Function(item) item.SchemeGUID = scheme And item.LicenseDay = currentDay) Is Nothing Then
                            stats.Add(New Structures.HandlerResponse.LicenseStats With {.SchemeGUID = CStr(scheme), .LicenseDay = currentDay})
                        End If
                        currentDay = currentDay.AddDays(1)
                    Loop
                Next

                ' Uses the same -1/0 comparison pattern as the pricing sort, here applied to
                ' LicenseDay.
                stats.Sort(Function(a, b) CInt(a.LicenseDay < b.LicenseDay))
                Return stats
            End Function

        End Class

    End Class

End Class
