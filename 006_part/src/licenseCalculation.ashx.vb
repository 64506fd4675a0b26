' Serves a monthly license billing statement for one customer and scheme pair as a stored PDF, and
' answers with the GUID of that PDF row. ProcessRequest checks the session agent and super-admin
' rights, reads the pair and month from the query string and passes them to CalculateThisMonth.
' That method returns an existing hardcopy if there is one. Otherwise it builds the month's rows
' from the previous month's rows, the updates and cancellations stored for this month, and this
' month's request history. It saves the new rows and the schedules they create for later months,
' then renders everything through Rendering into a PDF that Queries.HardcopySave stores. Because
' rows are carried forward, a month's result depends on what was stored for the month before.
Imports System.Web
Imports System.Web.SessionState

Imports HelpersObnorelPublic

''' <summary>
''' Handler instances hold no fields of their own; state comes from the session, the application and
''' the database.
''' </summary>
Public Class licenseCalculation
    Implements System.Web.IHttpHandler, IRequiresSessionState

    ''' <summary>
    ''' Row shapes that DataTableToList fills from the database and that CalculateThisMonth builds
    ''' in memory.
    ''' </summary>
    Public Class Structures

        ''' <summary>
        ''' One billed line of a month: Quantity units at UnitPrice for CalculationDays of a 30-day
        ''' month. The same shape also carries scheduled updates and cancellations in memory, which
        ''' fill only some of its properties.
        ''' </summary>
        Public Class LicenseRequestCalculation

            Public Property GUID As String

            Public Property InvoiceNumber As String

            Public Property CustomerNumber As String

            Public Property LicenseKey As String

            ''' <summary>
            ''' Per-unit price for a full 30-day month.
            ''' </summary>
            Public Property UnitPrice As Double

            Public Property Quantity As Integer

            ''' <summary>
            ''' 30 for a carried row; fewer for a request made partway through the month, counted
            ''' from its creation day to the month end inclusive.
            ''' </summary>
            Public Property CalculationDays As Integer

            ''' <summary>
            ''' First day of the billed month; queries match it exactly.
            ''' </summary>
            Public Property CalculationMonth As DateTime

        End Class

        ''' <summary>
        ''' A quantity change stored for a later month, which replaces the carried-forward quantity
        ''' when that month is calculated.
        ''' </summary>
        Public Class LicenseRequestCalculationUpdates

            Public Property InvoiceNumber As String

            Public Property CustomerNumber As String

            Public Property LicenseKey As String

            Public Property Quantity As Integer

            Public Property CalculationMonth As DateTime

        End Class

        ''' <summary>
        ''' A cancellation stored for a later month; a matching previous-month row is not carried
        ''' into that month.
        ''' </summary>
        Public Class LicenseRequestCalculationCancellations

            Public Property InvoiceNumber As String

            Public Property CustomerNumber As String

            Public Property LicenseKey As String

            Public Property CalculationMonth As DateTime

        End Class

        ''' <summary>
        ''' One service request made during the month, read in CreatedDate order.
        ''' </summary>
        Public Class LicenseRequestHistory

            Public Property InvoiceNumber As String

            Public Property CustomerNumber As String

            Public Property LicenseKey As String

            Public Property CreatedDate As DateTime

            Public Property Quantity As Integer

            ''' <summary>
            ''' Only MoveWorkplace, CancelLicense and UpdateLicense change the calculation; other
            ''' request types pass through without effect.
            ''' </summary>
            Public Property RequestType As HelpersAutoprov.Enums.ServiceRequestType

        End Class

    End Class

    ''' <summary>
    ''' Database access for the handler; conditions are built as SQL text, so text values go through
    ''' SqlEscape first.
    ''' </summary>
    Private Class Queries

        Friend Class DB
            ''' <summary>
            ''' Table names are resolved once, when the shared fields initialise on first use of DB.
            ''' </summary>
            Friend Shared RequestCustomers As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestCustomers)
            Friend Shared Pricing As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Pricing)
            Friend Shared RequestHistory As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestHistory)
            Friend Shared RequestCalculation As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestCalculation)
            Friend Shared RequestCalculationHardcopy As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestCalculationHardcopy)
            Friend Shared RequestCalculationUpdates As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestCalculationUpdates)
            Friend Shared RequestCalculationCancellations As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestCalculationCancellations)
        End Class

        ''' <summary>
        ''' Doubles backslashes and single quotes so that a quote inside the value does not end the
        ''' quoted literal it is placed in; Nothing is returned unchanged.
        ''' </summary>
        Private Shared Function SqlEscape(value As String) As String
            If value Is Nothing Then Return value
            Return value.Replace("\", "\\").Replace("'", "''")
        End Function

        ''' <summary>
        ''' Deletes the pair's update and cancellation rows whose CalculationMonth is before the
        ''' given month, using one condition for both tables; it returns True whatever the deletes
        ''' do.
        ''' </summary>
        Friend Shared Function RemoveCalculationUpdatesAndCancellations(customerGUID As String, schemeGUID As String, calculationMonth As DateTime) As Boolean

            Dim sbCondition As New System.Text.StringBuilder
            sbCondition.AppendFormat("CustomerGUID='{0}'", SqlEscape(customerGUID))
            sbCondition.AppendFormat(" AND SchemeGUID='{0}'", SqlEscape(schemeGUID))
            sbCondition.AppendFormat(" AND CalculationMonth<'{0}'", Common.MySqlDate(calculationMonth, True))

            SQL2.DELETE_FROM_TABLE(DB.RequestCalculationUpdates, sbCondition)
            SQL2.DELETE_FROM_TABLE(DB.RequestCalculationCancellations, sbCondition)

            Return True
        End Function

        ''' <summary>
        ''' Picks the price in effect for the month: among the pair's pricing rows that start on or
        ''' before the month, it takes the one with the latest CalculationStart. With rows starting
        ''' in the first and fourth month, a sixth-month calculation takes the fourth-month price.
        ''' </summary>
        Friend Shared Function GetCalculationUnitPrice(customerGUID As String, schemeGUID As String, calculationMonth As DateTime) As Double

            Dim sb As New System.Text.StringBuilder
            sb.AppendFormat("SELECT UnitPrice FROM {0}", DB.Pricing)
            sb.AppendFormat(" WHERE CalculationStart <='{0}'", Common.MySqlDate(calculationMonth, False))
            sb.AppendFormat(" AND customerGUID ='{0}'", SqlEscape(customerGUID))
            sb.AppendFormat(" AND schemeGUID ='{0}'", SqlEscape(schemeGUID))
            sb.Append(" ORDER BY CalculationStart DESC")
            sb.Append(" LIMIT 1")

            Return SQL2.GetScalar(sb)
        End Function

        ''' <summary>
        ''' Shared key condition: the pair plus an exact CalculationMonth. The hardcopy,
        ''' calculation, update and cancellation lookups all use it.
        ''' </summary>
        Private Shared Function COND_CalculationMonth(cid As String, sid As String, month As DateTime) As String
            Return String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}' AND CalculationMonth='{2}'", SqlEscape(cid), SqlEscape(sid), Common.MySqlDate(month, False))
        End Function

        ''' <summary>
        ''' Reads the GUID of the stored PDF for the pair and month.
        ''' </summary>
        Friend Shared Function GetHardCopyGUID(cid As String, sid As String, month As DateTime) As String
            Return SQL2.SELECT_SCALAR_FROM_TABLE(DB.RequestCalculationHardcopy, "GUID", COND_CalculationMonth(cid, sid, month), GetType(String))
        End Function

        ''' <summary>
        ''' True when any hardcopy row exists for the pair and month; it counts the hardcopy table,
        ''' not RequestCalculation.
        ''' </summary>
        Friend Shared Function HasCalculationForThisMonth(cid As String, sid As String, month As DateTime) As Boolean
            Return SQL2.SELECT_COUNT_FROM_TABLE(DB.RequestCalculationHardcopy, COND_CalculationMonth(cid, sid, month)) > 0
        End Function

        ''' <summary>
        ''' All stored calculation rows for the pair and month; CalculateThisMonth also calls it
        ''' with the previous month to carry rows forward.
        ''' </summary>
        Friend Shared Function GetMonthXCalculation(cid As String, sid As String, month As DateTime) As List(Of Structures.LicenseRequestCalculation)
            Return HelpersObnorelPublic.Data.DataTableToList(Of Structures.LicenseRequestCalculation)(SQL2.SELECT_FROM_TABLE(DB.RequestCalculation, COND_CalculationMonth(cid, sid, month), ""))
        End Function

        ''' <summary>
        ''' Updates stored with this exact month as the month they take effect.
        ''' </summary>
        Friend Shared Function GetCalculationUpdates(cid As String, sid As String, month As DateTime) As List(Of Structures.LicenseRequestCalculationUpdates)
            Return HelpersObnorelPublic.Data.DataTableToList(Of Structures.LicenseRequestCalculationUpdates)(SQL2.SELECT_FROM_TABLE(DB.RequestCalculationUpdates, COND_CalculationMonth(cid, sid, month), ""))
        End Function

        ''' <summary>
        ''' Cancellations stored with this exact month as the month they take effect.
        ''' </summary>
        Friend Shared Function GetCalculationCancellations(cid As String, sid As String, month As DateTime) As List(Of Structures.LicenseRequestCalculationCancellations)
            Return HelpersObnorelPublic.Data.DataTableToList(Of Structures.LicenseRequestCalculationCancellations)(SQL2.SELECT_FROM_TABLE(DB.RequestCalculationCancellations, COND_CalculationMonth(cid, sid, month), ""))
        End Function

        Friend Shared Function GetRequestHistory(customerGUID As String, schemeGUID As String, calculationMonth As DateTime) As List(Of Structures.LicenseRequestHistory)

            Dim sbCondition As New System.Text.StringBuilder
            sbCondition.AppendFormat("CustomerGUID='{0}'", SqlEscape(customerGUID))
            sbCondition.AppendFormat(" AND SchemeGUID='{0}'", SqlEscape(schemeGUID))
            ' The window covers the whole month, from its first moment to one second before the
            ' first of the next month; BETWEEN includes both ends.
            sbCondition.AppendFormat(" AND CreatedDate BETWEEN '{0}' AND '{1}'", Common.MySqlDate(calculationMonth, True), Common.MySqlDate(calculationMonth.AddMonths(1).AddSeconds(-1), True))

            ' Ascending CreatedDate, so requests are applied in the order they were made.
            Dim dt As System.Data.DataTable = SQL2.SELECT_FROM_TABLE(DB.RequestHistory, "*", "CreatedDate", SQL2.OrderBY.Ascending, sbCondition.ToString, 0)

            Return HelpersObnorelPublic.Data.DataTableToList(Of Structures.LicenseRequestHistory)(dt)
        End Function

        ''' <summary>
        ''' Writes one RequestCalculation row per item, keyed by the pair passed in rather than by
        ''' anything on the item.
        ''' </summary>
        Friend Shared Function SaveCalculations(customerGUID As String, schemeGUID As String, calculations As List(Of Structures.LicenseRequestCalculation)) As Boolean

            Dim fvDataList As New List(Of List(Of SQL2.FieldValue))

            For Each calculation As Structures.LicenseRequestCalculation In calculations

                Dim fvList As New List(Of SQL2.FieldValue)

                fvList.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
                fvList.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
                fvList.Add(New SQL2.FieldValue("InvoiceNumber", calculation.InvoiceNumber))
                fvList.Add(New SQL2.FieldValue("CustomerNumber", calculation.CustomerNumber))
                fvList.Add(New SQL2.FieldValue("LicenseKey", calculation.LicenseKey))
                fvList.Add(New SQL2.FieldValue("UnitPrice", calculation.UnitPrice))
                fvList.Add(New SQL2.FieldValue("Quantity", calculation.Quantity))
                fvList.Add(New SQL2.FieldValue("CalculationDays", calculation.CalculationDays))
                fvList.Add(New SQL2.FieldValue("CalculationMonth", calculation.CalculationMonth))
                fvDataList.Add(fvList)

            Next

            ' GUID is the key column passed to SaveMultiRows.
            Return SQL2.SaveMultiRows(DB.RequestCalculation, fvDataList, "GUID", GetType(String), 0)

        End Function

        ''' <summary>
        ''' Stores only the identifying fields and the target month; the items' price, quantity and
        ''' days are not written.
        ''' </summary>
        Friend Shared Function SaveCancellations(customerGUID As String, schemeGUID As String, cancellations As List(Of Structures.LicenseRequestCalculation)) As Boolean

            Dim fvDataList As New List(Of List(Of SQL2.FieldValue))

            For Each cancellation As Structures.LicenseRequestCalculation In cancellations

                Dim fvList As New List(Of SQL2.FieldValue)

                fvList.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
                fvList.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
                fvList.Add(New SQL2.FieldValue("InvoiceNumber", cancellation.InvoiceNumber))
                fvList.Add(New SQL2.FieldValue("CustomerNumber", cancellation.CustomerNumber))
                fvList.Add(New SQL2.FieldValue("LicenseKey", cancellation.LicenseKey))
                fvList.Add(New SQL2.FieldValue("CalculationMonth", cancellation.CalculationMonth))
                fvDataList.Add(fvList)

            Next

            Return SQL2.SaveMultiRows(DB.RequestCalculationCancellations, fvDataList, "GUID", GetType(String), 0)

        End Function

        ''' <summary>
        ''' Stores the new quantity with the month it takes effect; price and days are not written.
        ''' </summary>
        Friend Shared Function SaveUpdates(customerGUID As String, schemeGUID As String, updates As List(Of Structures.LicenseRequestCalculation)) As Boolean

            Dim fvDataList As New List(Of List(Of SQL2.FieldValue))

            For Each update As Structures.LicenseRequestCalculation In updates

                Dim fvList As New List(Of SQL2.FieldValue)

                fvList.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
                fvList.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
                fvList.Add(New SQL2.FieldValue("InvoiceNumber", update.InvoiceNumber))
                fvList.Add(New SQL2.FieldValue("CustomerNumber", update.CustomerNumber))
                fvList.Add(New SQL2.FieldValue("LicenseKey", update.LicenseKey))
                fvList.Add(New SQL2.FieldValue("Quantity", update.Quantity))
                fvList.Add(New SQL2.FieldValue("CalculationMonth", update.CalculationMonth))
                fvDataList.Add(fvList)

            Next

            Return SQL2.SaveMultiRows(DB.RequestCalculationUpdates, fvDataList, "GUID", GetType(String), 0)

        End Function

        ''' <summary>
        ''' Renders the rows to a PDF and stores it under theGUID, which is the value
        ''' CalculateThisMonth returns to the caller.
        ''' </summary>
        Friend Shared Function HardcopySave(theGUID As String, customerGUID As String, customerDesc As String, schemeGUID As String, schemeDesc As String, calculationMonth As DateTime, licenseRequestCalculation As List(Of Structures.LicenseRequestCalculation)) As Boolean

            ' PrintPDF takes no arguments and renders from PDF.Layout, so the CSS, header, footer
            ' and content are all set here before it is called.
            PDF.Layout.CSS.Content = Rendering.WriteCSS()

            PDF.Layout.Header.Show = True
            ' The header is drawn on the first page only.
            PDF.Layout.Header.ShowOnEveryPage = False
            PDF.Layout.Header.Height = 24
            PDF.Layout.Header.Content = Rendering.WriteDocumentHeader(calculationMonth, customerGUID, customerDesc, schemeGUID, schemeDesc)

            PDF.Layout.Footer.Show = False

            PDF.Layout.Content.AddBlankPageForDuplex = True
            PDF.Layout.Content.Content = Rendering.WriteCalculation(licenseRequestCalculation)

            Dim bytesPDF() As Byte = PDF.PrintPDF()

            Dim fvlist As New List(Of SQL2.FieldValue)
            fvlist.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
            fvlist.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
            fvlist.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))
            ' The rendered PDF bytes are stored in the row itself.
            fvlist.Add(New SQL2.FieldValue("PDF", bytesPDF))

            Return SQL2.SaveRow(DB.RequestCalculationHardcopy, fvlist, "GUID", theGUID, False)
        End Function

    End Class

    Private Class Rendering

        ''' <summary>
        ''' Style classes used by WriteDocumentHeader (docheader, docheadervalue, comment) and by
        ''' WriteCalculation (result, nodata, overheader, header, right, red).
        ''' </summary>
        Friend Shared Function WriteCSS() As String

            Dim sb As New System.Text.StringBuilder
            sb.Append(" table          { width:100%; border-collapse:collapse; }")
            sb.Append(" .docheader     { font-size:10pt; font-family:'consolas'; color:gray; }")
            sb.Append(" .docheader td  { padding-right:10pt; }")
            sb.Append(" .docheadervalue { font-weight:bold; color:black; }")
            sb.Append(" .comment       { font-style:italic; font-size:66%; }")
            ' Cells with the comment class show their value in square brackets.
            sb.Append(" .comment:before { content:""[""; }")
            sb.Append(" .comment:after { content:']'; }")

            sb.Append(" .result        { font-size:8pt; font-family:'consolas'; }")
            sb.Append(" .result td     { padding:3pt 6pt; }")
            sb.Append(" .nodata        { font-weight:bold; font-size:125%; color:gray; font-style:italic; }")
            sb.Append(" .overheader    { font-weight:bold; font-size:150%; border-bottom:solid 1px gray; padding-top:6pt; padding-bottom:6pt; }")
            sb.Append(" .header        { font-weight:bold; font-size:125%; border-bottom:solid 1px gray; padding-top:6pt; padding-bottom:6pt; }")
            sb.Append(" .right         { text-align:right; }")
            sb.Append(" .red           { color:red; }")

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Builds three rows of five cells for month, partner and profile. Each row holds a label,
        ''' a value, then the GUID in brackets or the print date, padded with blank gap cells.
        ''' Passing True to AddTD opens a new row.
        ''' </summary>
        Friend Shared Function WriteDocumentHeader(calculationDate As DateTime, customerGUID As String, customerDesc As String, schemeGUID As String, schemeDesc As String) As String

            Dim wcont As New Web.UI.WebControls.Table
            wcont.CssClass = "docheader"
            With wcont
                HTML.AddTD(wcont, True, "Calculation&nbsp;for:")
                ' "y" is the year-month pattern of the current culture.
                HTML.AddTD(wcont, False, calculationDate.ToString("y"), "docheadervalue", "")
                HTML.AddTD(wcont, False, "") ' gap
                HTML.AddTD(wcont, False, "") ' gap
                ' This is the print date, not the calculation month.
                HTML.AddTD(wcont, False, Today.ToString("d"))
                HTML.AddTD(wcont, True, "Partner:")
                HTML.AddTD(wcont, False, customerDesc, "docheadervalue", "")
                HTML.AddTD(wcont, False, customerGUID, "comment", "")
                HTML.AddTD(wcont, False, "") ' gap
                HTML.AddTD(wcont, False, "") ' gap
                HTML.AddTD(wcont, True, "Profile:")
                HTML.AddTD(wcont, False, schemeDesc, "docheadervalue", "")
                HTML.AddTD(wcont, False, schemeGUID, "comment", "")
                HTML.AddTD(wcont, False, "") ' gap
                HTML.AddTD(wcont, False, "") ' gap
            End With

            Return HTML.RenderControl(wcont)
        End Function

        ''' <summary>
        ''' Builds the statement table: a total row, a heading row, then one row per item. A missing
        ''' or empty list gives a single "No data" cell instead.
        ''' </summary>
        Friend Shared Function WriteCalculation(licenseRequestCalculation As List(Of Structures.LicenseRequestCalculation)) As String

            Dim wcont As New Web.UI.WebControls.Table
            wcont.CssClass = "result"
            With wcont

                If licenseRequestCalculation Is Nothing OrElse licenseRequestCalculation.Count = 0 Then
                    HTML.AddTD(wcont, True, "No data to display", "nodata", "")
                Else
                    ' In the total row, the label spans four columns and the amount cell spans the
                    ' last two. The amount stays blank until the loop has summed every row.
                    HTML.AddTD(wcont, True, "Total amount for this month", "overheader", "", 4)
                    HTML.AddTD(wcont, False, "", "overheader right red", "", 2)

                    HTML.AddTD(wcont, True, "Invoice number", "header", "")
                    HTML.AddTD(wcont, False, "License key", "header", "")
                    HTML.AddTD(wcont, False, "Quantity", "header right", "")
                    HTML.AddTD(wcont, False, "Unit price", "header right", "")
                    HTML.AddTD(wcont, False, "Calculation days", "header right", "")
                    HTML.AddTD(wcont, False, "Total amount", "header right", "")

                    Dim totalAmount As Double = 0
                    For Each calc As Structures.LicenseRequestCalculation In licenseRequestCalculation

                        ' Prorated on a 30-day month: 4 units at 6.00 for 15 days gives 4 × 15 × 6
                        ' / 30 = 12.00. A full 30-day row comes to quantity × price.
                        Dim amount As Double = calc.Quantity * calc.CalculationDays * calc.UnitPrice / 30
                        totalAmount += amount

                        HTML.AddTD(wcont, True, calc.InvoiceNumber)
                        HTML.AddTD(wcont, False, calc.LicenseKey)
                        ' "00" pads to two digits, so 5 shows as 05.
                        HTML.AddTD(wcont, False, Format(calc.Quantity, "00"), "right", "")
                        ' Currency of the current culture, with three decimals.
                        HTML.AddTD(wcont, False, FormatCurrency(calc.UnitPrice, 3), "right", "")
                        HTML.AddTD(wcont, False, Format(calc.CalculationDays, "00"), "right", "")
                        HTML.AddTD(wcont, False, FormatCurrency(amount, 3), "right", "")

                    Next

                    ' Cell 1 of row 0 is the spanned amount cell of the total row, which was added
                    ' first.
                    wcont.Rows(0).Cells(1).Text = FormatCurrency(totalAmount, 3)

                End If

            End With

            Return HTML.RenderControl(wcont)
        End Function

    End Class

    ''' <summary>
    ''' Returns an empty response unless the session has an agent with a GUID, the application
    ''' license is loaded, and the agent counts as super admin for that license's customer.
    ''' </summary>
    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim k As SessionVars = HttpContext.Current.Session("SessionVariables")
        If k Is Nothing OrElse k.agent.GUID = "" Then Return

        Dim lic As HelpersAutoprov.XLicense.Lic = HttpContext.Current.Application("AppVarName_License")
        If lic Is Nothing Then Return
        If Not HelpersAutoprov.Common.IsMelvaRexSuperAdmin(lic.customerGUID, k.agent.AgentType) Then Return

        Dim req As HttpRequest = HttpContext.Current.Request
        Dim cid As String = req.QueryString("cid")
        Dim cdesc As String = req.QueryString("cdesc")
        Dim sid As String = req.QueryString("sid")
        Dim sdesc As String = req.QueryString("sdesc")

        ' Year 1899 marks a missing or unreadable y and stops the request; a missing m falls back
        ' to the first month. The DateTime constructor needs m between 1 and 12.
        Dim month As Integer = 1
        Dim year As Integer = 1899
        If Not Integer.TryParse(req.QueryString("m"), month) Then month = 1
        If Not Integer.TryParse(req.QueryString("y"), year) Then year = 1899

        Dim calculationMonth As New DateTime(year, month, 1)
        If calculationMonth.Year = 1899 Then Return

        ' The response body is the GUID of the stored PDF, not the document itself.
        Dim result As String = CalculateThisMonth(cid, cdesc, sid, sdesc, calculationMonth)
        HTTP.ResponseString(result)
    End Sub

    ''' <summary>
    ''' Handles three cases. If a stored PDF exists, its GUID is returned. If stored rows exist,
    ''' they are rendered again. Otherwise the month is built fresh, and its rows and schedules are
    ''' saved before rendering.
    ''' </summary>
    Private Function CalculateThisMonth(customerGUID As String, customerDesc As String, schemeGUID As String, schemeDesc As String, calculationMonth As DateTime) As String

        Dim hardcopyGUID As String = Queries.GetHardCopyGUID(customerGUID, schemeGUID, calculationMonth)
        ' VB string comparison treats Nothing as empty, so both Nothing and an empty GUID fall
        ' through.
        If hardcopyGUID > "" Then Return hardcopyGUID

        Dim monthXCalculations As New List(Of Structures.LicenseRequestCalculation)
        ' Schedules produced this month for later months; SaveUpdates and SaveCancellations store
        ' them.
        Dim monthXUpdatesToMonthXPlus1 As New List(Of Structures.LicenseRequestCalculation)
        Dim monthXCancellationsToMonthXPlus1 As New List(Of Structures.LicenseRequestCalculation)

        ' When this holds, no rows, updates or cancellations are written again; the stored rows
        ' are only rendered into a new PDF.
        If Queries.HasCalculationForThisMonth(customerGUID, schemeGUID, calculationMonth) Then

            monthXCalculations = Queries.GetMonthXCalculation(customerGUID, schemeGUID, calculationMonth)

        Else

            ' One price applies to every row of the month, including carried-forward rows that an
            ' earlier month priced at another rate.
            Dim unitPrice As Double = Queries.GetCalculationUnitPrice(customerGUID, schemeGUID, calculationMonth)

            ' The month's rows start from the previous month's stored rows.
            Dim monthXMinus1Calculations As List(Of Structures.LicenseRequestCalculation) = Queries.GetMonthXCalculation(customerGUID, schemeGUID, calculationMonth.AddMonths(-1))
            Dim monthXUpdates As List(Of Structures.LicenseRequestCalculationUpdates) = Queries.GetCalculationUpdates(customerGUID, schemeGUID, calculationMonth)
            Dim monthXCancellations As List(Of Structures.LicenseRequestCalculationCancellations) = Queries.GetCalculationCancellations(customerGUID, schemeGUID, calculationMonth)
            Dim requestHistory As List(Of Structures.LicenseRequestHistory) = Queries.GetRequestHistory(customerGUID, schemeGUID, calculationMonth)

            ' Each previous row is matched to scheduled changes by invoice number, customer number
            ' and license key together.
            For Each calc As Structures.LicenseRequestCalculation In monthXMinus1Calculations

                Dim cancellation As Structures.LicenseRequestCalculationCancellations = monthXCancellations.Find(Function(x) x.InvoiceNumber = calc.InvoiceNumber And x.CustomerNumber = calc.CustomerNumber And x.LicenseKey = calc.LicenseKey)
                Dim updatedQ As Structures.LicenseRequestCalculationUpdates = monthXUpdates.Find(Function(x) x.InvoiceNumber = calc.InvoiceNumber And x.CustomerNumber = calc.CustomerNumber And x.LicenseKey = calc.LicenseKey)

                Dim invoiceNumber As String = calc.InvoiceNumber
                Dim customerNumber As String = calc.CustomerNumber
                Dim licenseKey As String = calc.LicenseKey
                Dim quantity As Integer = calc.Quantity

                ' Carried rows are billed for the full 30-day month.
                Dim calculationDays As Integer = 30

                ' A cancellation drops the row. An update carries it with the new quantity.
                ' Otherwise it is carried with the old quantity. Each kept row takes the current
                ' unit price.
                If cancellation IsNot Nothing Then
                    ' record cancellation
                ElseIf updatedQ IsNot Nothing Then
                    ' record update
                    monthXCalculations.Add(New Structures.LicenseRequestCalculation With {.InvoiceNumber = invoiceNumber, .CustomerNumber = customerNumber, .LicenseKey = licenseKey, .UnitPrice = unitPrice, .Quantity = updatedQ.Quantity, .CalculationDays = calculationDays, .CalculationMonth = calculationMonth})
                Else
                    ' record regular
                    monthXCalculations.Add(New Structures.LicenseRequestCalculation With {.InvoiceNumber = invoiceNumber, .CustomerNumber = customerNumber, .LicenseKey = licenseKey, .UnitPrice = unitPrice, .Quantity = quantity, .CalculationDays = calculationDays, .CalculationMonth = calculationMonth})
                End If

            Next

            ' Requests made during the month: new workplaces are billed pro rata, and
            ' cancellations and quantity changes are scheduled for later months.
            For Each entry As Structures.LicenseRequestHistory In requestHistory

                Dim crequest As Structures.LicenseRequestCalculationCancellations = monthXCancellations.Find(Function(x) x.InvoiceNumber = entry.InvoiceNumber And x.CustomerNumber = entry.CustomerNumber And x.LicenseKey = entry.LicenseKey)
                Dim updatedQ As Structures.LicenseRequestCalculationUpdates = monthXUpdates.Find(Function(x) x.InvoiceNumber = entry.InvoiceNumber And x.CustomerNumber = entry.CustomerNumber And x.LicenseKey = entry.LicenseKey)

                Dim invoiceNumber As String = entry.InvoiceNumber
                Dim customerNumber As String = entry.CustomerNumber
                Dim licenseKey As String = entry.LicenseKey
                Dim quantity As String = entry.Quantity

                If entry.RequestType = HelpersAutoprov.Enums.ServiceRequestType.MoveWorkplace Then

                    ' Days from the creation day to the month end inclusive: a request on day 20
                    ' of a 31-day month bills 31 − 20 + 1 = 12 days.
                    Dim calculationDays As Integer = DateTime.DaysInMonth(entry.CreatedDate.Year, entry.CreatedDate.Month) - entry.CreatedDate.Day + 1
                    monthXCalculations.Add(New Structures.LicenseRequestCalculation With {.InvoiceNumber = invoiceNumber, .CustomerNumber = customerNumber, .LicenseKey = licenseKey, .UnitPrice = unitPrice, .Quantity = CInt(quantity), .CalculationDays = calculationDays, .CalculationMonth = calculationMonth})

                ElseIf entry.RequestType = HelpersAutoprov.Enums.ServiceRequestType.CancelLicense Then

                    ' The cancellation takes effect two months on, so a row cancelled in month X
                    ' is still carried into X+1 and dropped in X+2.
                    monthXCancellationsToMonthXPlus1.Add(New Structures.LicenseRequestCalculation With {.InvoiceNumber = invoiceNumber, .CustomerNumber = customerNumber, .LicenseKey = licenseKey, .CalculationMonth = calculationMonth.AddMonths(2)})

                ElseIf entry.RequestType = HelpersAutoprov.Enums.ServiceRequestType.UpdateLicense Then

                    ' The previous month's row for the same license, whose quantity is compared
                    ' with the requested one.
                    Dim entryCalculation As Structures.LicenseRequestCalculation = monthXMinus1Calculations.Find(Function(x) x.InvoiceNumber = invoiceNumber And x.CustomerNumber = customerNumber And x.LicenseKey = licenseKey)

                    ' A lower quantity is stored for X+2, so the old quantity is billed through
                    ' X+1.
                    If CDbl(quantity) < entryCalculation.Quantity Then

                        monthXUpdatesToMonthXPlus1.Add(New Structures.LicenseRequestCalculation With {.InvoiceNumber = invoiceNumber, .CustomerNumber = customerNumber, .LicenseKey = licenseKey, .Quantity = entry.Quantity, .CalculationMonth = calculationMonth.AddMonths(2)})

                    Else

                        ' An equal or higher quantity applies from X+1, and the extra units are
                        ' also billed pro rata this month as a separate row.
                        monthXUpdatesToMonthXPlus1.Add(New Structures.LicenseRequestCalculation With {.InvoiceNumber = invoiceNumber, .CustomerNumber = customerNumber, .LicenseKey = licenseKey, .Quantity = entry.Quantity, .CalculationMonth = calculationMonth.AddMonths(1)})

                        Dim calculationDays As Integer = DateTime.DaysInMonth(entry.CreatedDate.Year, entry.CreatedDate.Month) - entry.CreatedDate.Day + 1
                        ' Only the difference is billed: going from 5 to 8 units on day 11 of a
                        ' 30-day month gives 3 units for 30 − 11 + 1 = 20 days.
                        quantity = CStr(CDbl(quantity) - entryCalculation.Quantity)
                        ' The "*" suffix on the keys marks this prorated extra row in the
                        ' statement.
                        monthXCalculations.Add(New Structures.LicenseRequestCalculation With {.InvoiceNumber = invoiceNumber & "*", .CustomerNumber = customerNumber & "*", .LicenseKey = licenseKey & "*", .UnitPrice = unitPrice, .Quantity = CInt(quantity), .CalculationDays = calculationDays, .CalculationMonth = calculationMonth})

                    End If

                End If

            Next

            ' Rows are stored so later months can carry them forward; the schedules go to their
            ' own tables, keyed by their target month.
            Queries.SaveCalculations(customerGUID, schemeGUID, monthXCalculations)
            Queries.SaveCancellations(customerGUID, schemeGUID, monthXCancellationsToMonthXPlus1)
            Queries.SaveUpdates(customerGUID, schemeGUID, monthXUpdatesToMonthXPlus1)

        End If

        ' Fresh and stored rows alike are sorted by invoice number before rendering.
        monthXCalculations.Sort(Function(x, y) x.InvoiceNumber.CompareTo(y.InvoiceNumber))

        ' New key for the hardcopy row, returned to the caller once the PDF is saved.
        Dim theGUID As String = Common.NewGUID(32)
        Queries.HardcopySave(theGUID, customerGUID, customerDesc, schemeGUID, schemeDesc, calculationMonth, monthXCalculations)

        Return theGUID
    End Function

    ''' <summary>
    ''' False makes ASP.NET create a new handler instance for each request.
    ''' </summary>
    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
