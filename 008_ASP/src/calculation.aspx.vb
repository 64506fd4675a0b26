Imports HelpersObnorelPublic
Imports System.Web
Imports System.Web.UI
Imports System.IO
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Partial Public Class temp_dev_calculation
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private dbt_schemes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Schemes)
    Private dbt_requestCustomers As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestCustomers)
    Private dbt_requestLicense As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestLicense)
    Private dbt_requestHistory As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestHistory)
    Private dbt_requestCalculation As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestCalculation)
    Private dbt_requestCalculationHardcopy As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.RequestCalculationHardcopy)

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim pdfGUID As String = Request.QueryString("pdf")
        ' VB string comparison treats Nothing as an empty string, so a missing "pdf" parameter
        ' falls through to the Else branch and the page is prepared for normal use instead of
        ' streaming a file.
        If pdfGUID > "" Then
            ' Reads the PDF bytes of the hardcopy row whose GUID matches the query value; the
            ' value is passed through SqlEscape before it is quoted into the filter.
            Dim pdf As Byte() = SQL2.SELECT_SCALAR_FROM_TABLE(Me.dbt_requestCalculationHardcopy, "PDF", String.Format("GUID='{0}'", SqlEscape(pdfGUID)), GetType(Byte))
            Dim Y As String = Request.QueryString("y")
            Dim M As String = Request.QueryString("m")
            Dim C As String = Request.QueryString("cus")
            Dim S As String = Request.QueryString("sch")
            ' The download name joins the year, month, customer text and scheme text from the
            ' query string. Any character the platform reports as invalid in file names, such as a
            ' slash in a company name, is replaced before the name is used.
            Dim fileName As String = RemoveInvalidFileNameChars(String.Format("calculation_{0}_{1}_{2}_{3}.pdf", Y, M, C, S))
            HTTP.ResponseBYTE(pdf, fileName, HTTP.ResponseType.pdf, Nothing, False, True)
        Else
            Me.LoadJS()
            Me.LoadCSS()
        End If
    End Sub

    ''' <summary>
    ''' Prepares a value for use inside single quotes in a SQL filter by doubling each backslash and
    ''' each single quote, so a'b becomes a''b. Nothing gives an empty string.
    ''' </summary>
    Private Function SqlEscape(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Replaces every character from Path.GetInvalidFileNameChars with an asterisk, one Replace
    ''' pass per character, so the result keeps its length.
    ''' </summary>
    Private Function RemoveInvalidFileNameChars(ByVal fileName As String) As String
        Dim invalidChars As Char() = System.IO.Path.GetInvalidFileNameChars()
        Dim ch As Char
        For Each ch In invalidChars
            fileName = fileName.Replace(ch, "*")
        Next
        Return fileName
    End Function

    ''' <summary>
    ''' Emits checkInputs(), which returns true only when both combo boxes hold a non-empty value.
    ''' The blank first item that each combo's Init handler inserts has an empty value, so it fails
    ''' the check. ClientID can be read here because child controls run their Init handlers before
    ''' the page does.
    ''' </summary>
    Private Sub LoadJS()
        Dim sb As New Text.StringBuilder
        Dim sbr As String = System.Environment.NewLine
        sb.Append(sbr & "function checkInputs() {")
        sb.AppendFormat(sbr & "  var check1 = $find('{0}').get_value() > '';", Me.cmb_customers.ClientID)
        sb.AppendFormat(sbr & "  var check2 = $find('{0}').get_value() > '';", Me.cmb_schemes.ClientID)
        sb.Append(sbr & "        return check1 && check2;")
        sb.Append(sbr & "}")
        ' jQuery is registered as a header file before the inline script block.
        Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.js", False)
        Scripts.RegisterBlockHeader(sb.ToString(), "")
    End Sub

    ''' <summary>
    ''' Registers, under a fixed key, the classes that DrayResultIcon uses for the results table and
    ''' the month tiles.
    ''' </summary>
    Private Sub LoadCSS()
        Dim sb As New Text.StringBuilder
        sb.Append(".tbl_PdfResults {margin-top:32px; border-collapse:collapse; font: bold 12px tahoma}")
        sb.Append(".div_month { border:solid 1px gray; width:64px; padding:8px; margin:4px; }")
        sb.Append(".div_month:hover { background:silver; }")
        Styles.RegisterStyleBlock(sb, "css_editor_licensing_calculation")
    End Sub

    ''' <summary>
    ''' Loads every row of the customer table. The GUID becomes the item value that DoJob filters
    ''' on, and the company text becomes the label shown on the page and printed in the PDF header.
    ''' </summary>
    Protected Sub cmb_customers_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_customers.Init
        Dim d As DataTable = Sql2.SELECT_FROM_TABLE(Me.dbt_requestCustomers, "", "")
        With Me.cmb_customers
            .Width = WebControls.Unit.Pixel(220)
            .DataSource = d
            .DataValueField = "GUID"
            .DataTextField = "Company"
            .DataBind()
            ' The empty item is inserted after DataBind so that it sits at index 0, leaving no
            ' customer chosen on first load.
            .Items.Insert(0, New RadComboBoxItem)
        End With
    End Sub

    ''' <summary>
    ''' Lists only schemes that have at least one row in the license request table. The join matches
    ''' sch.GUID to req.SchemeGUID, and GROUP BY collapses the repeats to one row per scheme.
    ''' </summary>
    Protected Sub cmb_schemes_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_schemes.Init
        Dim sb As New Text.StringBuilder
        sb.AppendFormat("SELECT sch.GUID, sch.description FROM {0} AS sch, {1} AS req", Me.dbt_schemes, Me.dbt_requestLicense)
        sb.Append(" WHERE sch.GUID=req.SchemeGUID")
        sb.Append(" GROUP BY sch.GUID")
        Dim d As DataTable = Sql2.GetDataTable(sb)

        With Me.cmb_schemes
            .Width = WebControls.Unit.Pixel(280)
            .DataSource = d
            .DataValueField = "GUID"
            .DataTextField = "description"
            .DataBind()
            .Items.Insert(0, New RadComboBoxItem)
        End With
    End Sub

    Protected Sub btn_get_Click(sender As Object, e As EventArgs) Handles btn_get.Click
        DoJob()
    End Sub

    ''' <summary>
    ''' For the chosen customer and scheme, walks month by month from the month of the earliest
    ''' request history row up to the last completed month. It calculates and stores a PDF for any
    ''' month without a hardcopy and adds one download tile per month. Months run in ascending
    ''' order, which CalculateThisMonth relies on because it starts from the previous month's
    ''' calculation rows.
    ''' </summary>
    Private Sub DoJob()
        Dim customerGUID As String = Me.cmb_customers.SelectedItem.Value
        Dim schemeGUID As String = Me.cmb_schemes.SelectedItem.Value
        Dim where As String
        ' ORDER BY CreatedDate ASC with LIMIT 1 picks the single oldest history entry for the
        ' pair.
        where = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}' ORDER BY CreatedDate ASC LIMIT 1", SqlEscape(customerGUID), SqlEscape(schemeGUID))
        Dim firstRequest As Date = SQL2.SELECT_SCALAR_FROM_TABLE(Me.dbt_requestHistory, "CreatedDate", where, GetType(Date))
        ' The first day of the current month minus one second is the last second of the previous
        ' month, so the current, unfinished month is never calculated. If today falls in March,
        ' lastMonth lands on the last day of February.
        Dim lastMonth As Date = New Date(Today.Year, Today.Month, 1).AddSeconds(-1)
        Dim firstM As Integer
        Dim lastM As Integer
        Dim hardcopyGUID As String
        ' Example: a first request in November of year Y and lastMonth in February of Y+1 give
        ' months 11 and 12 of Y, then 1 and 2 of Y+1, four passes in all.
        For iY As Integer = firstRequest.Year To lastMonth.Year
            firstM = IIf(iY = firstRequest.Year, firstRequest.Month, 1)
            lastM = IIf(iY = lastMonth.Year, lastMonth.Month, 12)
            For iM As Integer = firstM To lastM
                Dim _thisMonth As New Date(iY, iM, 1)
                Dim thisMonth = Common.MySqlDate(_thisMonth, True)
                where = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}' AND CalculationMonth='{2}'", SqlEscape(customerGUID), SqlEscape(schemeGUID), thisMonth)
                hardcopyGUID = SQL2.SELECT_SCALAR_FROM_TABLE(Me.dbt_requestCalculationHardcopy, "GUID", where, GetType(String))
                ' An existing hardcopy is reused as it is; only months with no stored PDF reach
                ' the calculation below.
                If hardcopyGUID > "" Then
                Else
                    Dim requestCalculation As New List(Of objLicenseRequestCalculation)
                    requestCalculation = CalculateThisMonth(customerGUID, schemeGUID, _thisMonth, 0.86)
                    ' hardcopyGUID is passed ByRef and receives the new hardcopy's GUID, which the
                    ' tile link below then uses.
                    QUERIES_HardcopySave(hardcopyGUID, customerGUID, schemeGUID, _thisMonth, requestCalculation)
                End If
                DrayResultIcon(hardcopyGUID, iY, iM)
            Next
        Next
    End Sub

    ''' <summary>
    ''' All tiles go into cells of the first row of tbl_pdfResults, which is created on the first
    ''' call, so that one row grows by one cell per month. Each tile links back to this page with
    ''' the hardcopy GUID and the labels Page_Init turns into a file name, and it opens in a new
    ''' window.
    ''' </summary>
    Private Sub DrayResultIcon(ByVal hardcopyGUID As String, ByVal year As Integer, ByVal month As Integer)
        Me.tbl_pdfResults.CssClass = "tbl_PdfResults"
        If Me.tbl_pdfResults.Rows.Count = 0 Then
            Me.tbl_pdfResults.Rows.Add(New TableRow)
        End If

        Dim cel As New TableCell
        Me.tbl_pdfResults.Rows(0).Cells.Add(cel)
        cel.HorizontalAlign = HorizontalAlign.Center

        Dim a As New WebControls.HyperLink
        ' The cus and sch values are the visible combo texts, not GUIDs, because they only feed
        ' the download file name.
        a.NavigateUrl = String.Format("calculation.aspx?pdf={0}&y={1}&m={2}&cus={3}&sch={4}", hardcopyGUID, year, month, Me.cmb_customers.SelectedItem.Text, Me.cmb_schemes.SelectedItem.Text)
        a.Target = "_blank"
        cel.Controls.Add(a)

        Dim div1 As New HtmlControls.HtmlGenericControl("div")
        div1.Attributes.Add("class", "div_month")
        a.Controls.Add(div1)

        Dim div2 As New HtmlControls.HtmlGenericControl("div")
        div1.Controls.Add(div2)

        Dim img As New WebControls.Image()
        div2.Controls.Add(img)
        img.ImageUrl = Consts.URLs.Images.Icons.x48.pdf

        Dim div3 As New HtmlControls.HtmlGenericControl("div")
        div1.Controls.Add(div3)

        Dim lit As New Literal
        div3.Controls.Add(lit)
        ' The month is zero-padded to two digits, so month 3 shows as 03, followed by a slash and
        ' the year.
        lit.Text = String.Format("{0:00}/{1}", month, year)
    End Sub

    ''' <summary>
    ''' Plain holder for one license request: invoice, customer number, key, creation date, quantity
    ''' and two month flags, all set by the constructor.
    ''' </summary>
    Friend Class objLicenseRequest
        Public InvoiceNumber As String
        Public CustomerNumber As String
        Public LicenseKey As String
        Public CreatedDate As Date
        Public Quantity As Integer
        Public FullMonth As Boolean
        Public DoNotAddNextMonth As Boolean

        Public Sub New(ByVal _invoiceNumber As String, ByVal _customerNumber As String, ByVal _licenseKey As String, ByVal _createdDate As Date, ByVal _quantity As Integer, ByVal _fullMonth As Boolean, ByVal _doNotAddNextMonth As Boolean)
            InvoiceNumber = _invoiceNumber
            CustomerNumber = _customerNumber
            LicenseKey = _licenseKey
            CreatedDate = _createdDate
            Quantity = _quantity
            FullMonth = _fullMonth
            DoNotAddNextMonth = _doNotAddNextMonth
        End Sub
    End Class

    ''' <summary>
    ''' One request history row of the month being calculated. CalculateThisMonth matches these on
    ''' InvoiceNumber, CustomerNumber and LicenseKey and branches on RequestType.
    ''' </summary>
    Friend Class objLicenseRequestHistory
        Public InvoiceNumber As String
        Public CustomerNumber As String
        Public LicenseKey As String
        Public CreatedDate As Date
        Public Quantity As Integer
        Public RequestType As HelpersAutoprov.Enums.ServiceRequestType

        Public Sub New(ByVal _invoiceNumber As String, ByVal _customerNumber As String, ByVal _licenseKey As String, ByVal _createdDate As Date, ByVal _quantity As Integer, ByVal _requestType As Integer)
            InvoiceNumber = _invoiceNumber
            CustomerNumber = _customerNumber
            LicenseKey = _licenseKey
            CreatedDate = _createdDate
            Quantity = _quantity
            ' The Integer argument is assigned straight to the enum field, so any stored request
            ' type value is accepted.
            RequestType = _requestType
        End Sub
    End Class

    Friend Class objLicenseUpdateQuantity
        Public InvoiceNumber As String
        Public CustomerNumber As String
        Public LicenseKey As String
        Public Month As Integer
        Public Year As Integer
        Public Quantity As Integer

        Public Sub New(ByVal _invoiceNumber As String, ByVal _customerNumber As String, ByVal _licenseKey As String, ByVal _month As Integer, ByVal _year As Integer, ByVal _quantity As Integer)
            InvoiceNumber = _invoiceNumber
            CustomerNumber = _customerNumber
            LicenseKey = _licenseKey
            Month = _month
            Year = _year
            Quantity = _quantity
        End Sub
    End Class

    ''' <summary>
    ''' Mirrors one row of the calculation table and also serves as one line of the PDF result,
    ''' where Quantity × CalculationDays × UnitPrice / 30 gives its amount.
    ''' </summary>
    Friend Class objLicenseRequestCalculation
        Public GUID As String
        Public InvoiceNumber As String
        Public CustomerNumber As String
        Public LicenseKey As String
        Public UnitPrice As Double
        Public Quantity As Integer
        Public CalculationDays As Integer
        Public CalculationMonth As Date
        Public IsCancellation As Boolean
        Public UpdateQuantity As Integer

        Public Sub New(ByVal _guid As String, ByVal _invoiceNumber As String, ByVal _customerNumber As String, ByVal _licenseKey As String, ByVal _unitPrice As Double, ByVal _quantity As Integer, ByVal _calculationDays As Integer, ByVal _calculationMonth As Date, ByVal _isCancellation As Integer, ByVal _updateQuantity As Integer)
            GUID = _guid
            InvoiceNumber = _invoiceNumber
            CustomerNumber = _customerNumber
            LicenseKey = _licenseKey
            UnitPrice = _unitPrice
            Quantity = _quantity
            CalculationDays = _calculationDays
            CalculationMonth = _calculationMonth
            ' The stored flag is an integer; only the value 1 maps to True, and every other value
            ' maps to False.
            IsCancellation = _isCancellation = 1
            UpdateQuantity = _updateQuantity
        End Sub
    End Class

    ''' <summary>
    ''' Marks a license (invoice, customer number, key) that had a matching request history row in
    ''' the month, so the single-row carry-forward in CalculateThisMonth leaves it alone.
    ''' </summary>
    Friend Class objLicenseRequestFound
        Public InvoiceNumber As String
        Public CustomerNumber As String
        Public LicenseKey As String

        Public Sub New(ByVal _invoiceNumber As String, ByVal _customerNumber As String, ByVal _licenseKey As String)
            InvoiceNumber = _invoiceNumber
            CustomerNumber = _customerNumber
            LicenseKey = _licenseKey
        End Sub
    End Class

    ''' <summary>
    ''' Builds the billing lines of one month. It starts from the previous month's calculation rows
    ''' for the customer and scheme, then applies this month's visible request history in creation
    ''' order: new licenses, cancellations and quantity updates. After that it carries untouched
    ''' licenses forward for a full 30 days and merges licenses that have several rows. It writes
    ''' calculation rows as it goes and returns the lines that WriteCalculation prints, with
    ''' request-driven lines before carried-forward ones.
    ''' </summary>
    Private Function CalculateThisMonth(ByVal customerGUID As String, ByVal schemeGUID As String, ByVal thisMonth As Date, ByVal unitPrice As Double) As List(Of objLicenseRequestCalculation)
        'get the previous month (aka THe one being created just now)
        Dim prevMOnth As String
        prevMOnth = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}' AND CalculationMonth='{2}'", SqlEscape(customerGUID), SqlEscape(schemeGUID), Common.MySqlDate(thisMonth.AddMonths(-1), False))
        Dim dtPrevMonth As DataTable = SQL2.SELECT_FROM_TABLE(dbt_requestCalculation, prevMOnth, "")

        Dim objFound As New List(Of objLicenseRequestCalculation)
        Dim objCalculation As New List(Of objLicenseRequestCalculation)
        Dim objHistory As New List(Of objLicenseRequestHistory)
        Dim objLicenseFound As New List(Of objLicenseRequestFound)

        'get the requests for this month
        Dim w As New Text.StringBuilder
        Dim query As String
        w.AppendFormat("CustomerGUID='{0}'", SqlEscape(customerGUID))
        w.Append(" AND ShowIt=1")
        w.AppendFormat(" AND SchemeGUID='{0}'", SqlEscape(schemeGUID))
        ' The range runs from the first second of the month to one second before the next month
        ' begins, covering the whole month inclusive.
        w.AppendFormat(" AND CreatedDate BETWEEN '{0}' AND '{1}'", Common.MySqlDate(thisMonth, True), Common.MySqlDate(thisMonth.AddMonths(1).AddSeconds(-1), True))
        query = w.ToString()
        ' Rows come back ordered by CreatedDate ascending, so requests for the same license are
        ' applied in the order they were made.
        Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(Me.dbt_requestHistory, "*", "CreatedDate", HelpersObnorelPublic.SQL2.OrderBY.ASC, query, 0)

        For Each rowCalc As DataRow In dtPrevMonth.Rows
            objCalculation.Add(New objLicenseRequestCalculation(rowCalc("GUID"), rowCalc("InvoiceNumber"), rowCalc("CustomerNumber"), rowCalc("LicenseKey"), rowCalc("UnitPrice"), rowCalc("Quantity"), rowCalc("CalculationDays"), rowCalc("CalculationMonth"), rowCalc("IsCancellation"), rowCalc("UpdateQuantity")))
        Next

        For Each rowHist As DataRow In dt.Rows
            objHistory.Add(New objLicenseRequestHistory(rowHist("InvoiceNumber"), rowHist("CustomerNumber"), rowHist("LicenseKey"), rowHist("CreatedDate"), rowHist("Quantity"), rowHist("RequestType")))
        Next

        ' Cancellation rows of the previous month are deleted from the table here. They stay in
        ' objCalculation, however, and still take part in the matching and carry-forward below.
        For Each o As objLicenseRequestCalculation In objCalculation.FindAll(Function(x) x.IsCancellation)
            SQL2.DELETE_FROM_TABLE(dbt_requestCalculation, o.GUID, "GUID")
        Next

        Dim monthHasReduced As Boolean = False
        Dim monthCancellationQuantity As Integer = 0

        For Each o As objLicenseRequestHistory In objHistory
            ' Copied to a local so the lambda captures this iteration's row.
            Dim digits = o
            Dim licRules = objCalculation.FindAll(Function(x) x.InvoiceNumber = digits.InvoiceNumber And x.CustomerNumber = digits.CustomerNumber And x.LicenseKey = digits.LicenseKey)
            ' No previous row for this license means it is new this month, so it is billed from
            ' its creation day to month end, inclusive. A license created on the 10th of a 30-day
            ' month gets 30 - 10 + 1 = 21 days.
            If licRules.Count = 0 Then
                Dim days As Integer = Date.DaysInMonth(digits.CreatedDate.Year, digits.CreatedDate.Month) - digits.CreatedDate.Day + 1
                QUERIES_CalculationSave(customerGUID, schemeGUID, digits.InvoiceNumber, digits.CustomerNumber, digits.LicenseKey, unitPrice, digits.Quantity, days, thisMonth, False, 0)
                objFound.Add(New objLicenseRequestCalculation("", digits.InvoiceNumber, digits.CustomerNumber, digits.LicenseKey, unitPrice, digits.Quantity, days, thisMonth, 0, 0))
            Else
                objLicenseFound.Add(New objLicenseRequestFound(digits.InvoiceNumber, digits.CustomerNumber, digits.LicenseKey))

                Dim quant As Integer = 0
                Dim updateQuantity As Integer = 0
                'sum up all the total quantity of the available preivous month record
                For Each ol As objLicenseRequestCalculation In licRules
                    quant += ol.Quantity
                    If ol.UpdateQuantity > 0 Then
                        updateQuantity = ol.UpdateQuantity
                    End If
                Next

                ' A cancellation writes nothing to the table; it only adds a result line for the
                ' summed quantity over 30 days.
                If digits.RequestType = HelpersAutoprov.Enums.ServiceRequestType.Cancel Then
                    monthHasReduced = True
                    monthCancellationQuantity = updateQuantity

                    objFound.Add(New objLicenseRequestCalculation("", digits.InvoiceNumber, digits.CustomerNumber, digits.LicenseKey, unitPrice, quant, 30, thisMonth, True, 0))

                ElseIf digits.RequestType = HelpersAutoprov.Enums.ServiceRequestType.Update Then
                    'rule of updating a license is, if the "DEBIT" quantity is GREATER than the "CREDIT"
                    'sqlx UPDATE
                    'add a "CREDIT' amount, then after that
                    'sqlx INSERT
                    'add a "DEBIT" amount
                    If digits.Quantity > quant Then
                        ' The raised quantity is billed from the request day to month end in a
                        ' newly saved row, while the first previous row is rewritten at its own
                        ' quantity for a full 30 days. Example: 5 licenses raised to 8 on the 21st
                        ' of a 31-day month give 8 for 11 days plus 5 for 30 days.
                        Dim days As Integer = Date.DaysInMonth(digits.CreatedDate.Year, digits.CreatedDate.Month) - digits.CreatedDate.Day + 1
                        QUERIES_CalculationSave(customerGUID, schemeGUID, digits.InvoiceNumber, digits.CustomerNumber, digits.LicenseKey, unitPrice, digits.Quantity, days, thisMonth, False, 0)
                        QUERIES_CalculationUpdate(licRules(0).GUID, unitPrice, licRules(0).Quantity, 30, thisMonth, False, 0)

                        objFound.Add(New objLicenseRequestCalculation("", digits.InvoiceNumber, digits.CustomerNumber, digits.LicenseKey, unitPrice, digits.Quantity, days, thisMonth, 0, 0))
                        objFound.Add(New objLicenseRequestCalculation("", digits.InvoiceNumber, digits.CustomerNumber, digits.LicenseKey, unitPrice, quant, 30, thisMonth, 0, 0))
                    Else
                        ' For an equal or lower quantity, the first previous row is billed at the
                        ' old summed quantity for 30 days, and the requested quantity is kept in
                        ' UpdateQuantity. A later month's carry-forward can then apply it as the
                        ' new quantity.
                        QUERIES_CalculationUpdate(licRules(0).GUID, unitPrice, quant, 30, thisMonth, False, digits.Quantity)
                        objFound.Add(New objLicenseRequestCalculation("", digits.InvoiceNumber, digits.CustomerNumber, digits.LicenseKey, unitPrice, quant, 30, thisMonth, 0, 0))
                    End If
                End If
            End If
        Next

        'filter out the coming month request that we may have - which will be CANCELLED OR RULE OF UPDATE
        'we want to get a list of CALCULATION records that matches the UPDATE REQUEST that comes in NEXT MONTH
        Dim objCalculationMatchedLater As New List(Of objLicenseRequestCalculation)
        ' Keeps the first previous-month row for each invoice, customer number and key, giving one
        ' entry per license.
        For Each o As objLicenseRequestCalculation In objCalculation
            Dim digits = o
            If Not objCalculationMatchedLater.Exists(Function(x) x.InvoiceNumber = digits.InvoiceNumber And x.CustomerNumber = digits.CustomerNumber And x.LicenseKey = digits.LicenseKey) Then
                objCalculationMatchedLater.Add(digits)
            End If
        Next

        For Each o As objLicenseRequestCalculation In objCalculationMatchedLater
            Dim oDigits = o
            'get all the CALCULATION RULES, that have the same INVOICE + CUSTOMER + LICENSE - so that we can count how many are there
            Dim licByFound As List(Of objLicenseRequestCalculation) = objCalculation.FindAll(Function(x) x.InvoiceNumber = oDigits.InvoiceNumber And x.CustomerNumber = oDigits.CustomerNumber And x.LicenseKey = oDigits.LicenseKey)
            ' With a single previous row, the license is carried forward only if no request
            ' touched it this month.
            If licByFound.Count < 2 Then
                If objLicenseFound.FindAll(Function(x) x.InvoiceNumber = oDigits.InvoiceNumber And x.CustomerNumber = oDigits.CustomerNumber And x.LicenseKey = oDigits.LicenseKey).Count = 0 Then
                    'if there are updates in the future of this month, then HTATS IMPORTANT to save the HISTORY of it.
                    If oDigits.UpdateQuantity > 0 Then
                        QUERIES_CalculationUpdate(oDigits.GUID, unitPrice, oDigits.UpdateQuantity, 30, thisMonth, False, 0)
                    Else
                        QUERIES_CalculationUpdate(oDigits.GUID, 30, thisMonth)
                    End If
                    ' The result line uses the row's earlier Quantity, not the UpdateQuantity just
                    ' written.
                    objFound.Add(New objLicenseRequestCalculation("", oDigits.InvoiceNumber, oDigits.CustomerNumber, oDigits.LicenseKey, unitPrice, oDigits.Quantity, 30, thisMonth, 0, 0))
                End If
            Else
                ' Several previous rows for one license are merged whether or not a request
                ' touched it this month. The quantities are totalled, every row but the first is
                ' deleted, and the first is rewritten with the total for 30 days, so rows of 5 and
                ' 3 become one row of 8.
                Dim total As Integer = 0
                For Each ol As objLicenseRequestCalculation In licByFound
                    total += ol.Quantity
                Next

                For i As Integer = 1 To licByFound.Count - 1
                    SQL2.DELETE_FROM_TABLE(dbt_requestCalculation, licByFound.Item(i).GUID, "GUID")
                Next
                QUERIES_CalculationUpdate(licByFound.Item(0).GUID, unitPrice, total, 30, thisMonth, False, 0)

                objFound.Add(New objLicenseRequestCalculation("", oDigits.InvoiceNumber, oDigits.CustomerNumber, oDigits.LicenseKey, unitPrice, total, 30, thisMonth, 0, 0))
            End If
        Next

        Return objFound
    End Function

    ''' <summary>
    ''' The QUERIES_CalculationUpdate overloads differ in which columns they hand to SQL2.SaveRow
    ''' for the row keyed by theGUID. This one sets the month, the quantity and the cancellation
    ''' flag.
    ''' </summary>
    Private Function QUERIES_CalculationUpdate(ByVal theGUID As String, ByVal calculationMonth As Date, ByVal quantity As Integer, ByVal isCancellation As Boolean) As Boolean
        Dim lsFields As New List(Of SQL2.FieldValue)
        lsFields.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))
        lsFields.Add(New SQL2.FieldValue("Quantity", quantity))
        ' The flag is stored as 1 or 0, the form that objLicenseRequestCalculation reads back.
        lsFields.Add(New SQL2.FieldValue("IsCancellation", IIf(isCancellation, 1, 0)))
        Dim blnReturn As Boolean = SQL2.SaveRow(Me.dbt_requestCalculation, lsFields, "GUID", theGUID, False)
        Return blnReturn
    End Function

    ''' <summary>
    ''' Used for carry-forward when no quantity change is pending: only days and month are written,
    ''' so quantity, price and UpdateQuantity keep their stored values.
    ''' </summary>
    Private Function QUERIES_CalculationUpdate(ByVal theGUID As String, ByVal calculationDays As Integer, ByVal calculationMonth As Date) As Boolean
        Dim lsFields As New List(Of SQL2.FieldValue)
        lsFields.Add(New SQL2.FieldValue("CalculationDays", calculationDays))
        lsFields.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))
        Dim blnReturn As Boolean = SQL2.SaveRow(Me.dbt_requestCalculation, lsFields, "GUID", theGUID, False)
        Return blnReturn
    End Function

    ''' <summary>
    ''' Writes every billing column of the keyed row; passing updateQuantity 0 clears any pending
    ''' quantity change.
    ''' </summary>
    Private Function QUERIES_CalculationUpdate(ByVal theGUID As String, ByVal unitPrice As Double, ByVal quantity As Integer, ByVal calculationDays As Integer, ByVal calculationMonth As Date, ByVal isCancellation As Boolean, ByVal updateQuantity As Integer) As Boolean
        Dim lsFields As New List(Of SQL2.FieldValue)
        lsFields.Add(New SQL2.FieldValue("UnitPrice", unitPrice))
        lsFields.Add(New SQL2.FieldValue("Quantity", quantity))
        lsFields.Add(New SQL2.FieldValue("CalculationDays", calculationDays))
        lsFields.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))
        lsFields.Add(New SQL2.FieldValue("IsCancellation", IIf(isCancellation, 1, 0)))
        lsFields.Add(New SQL2.FieldValue("UpdateQuantity", updateQuantity))
        Dim blnReturn As Boolean = SQL2.SaveRow(Me.dbt_requestCalculation, lsFields, "GUID", theGUID, False)
        Return blnReturn
    End Function

    ''' <summary>
    ''' Unlike the update overloads, this passes an empty key and True to SQL2.SaveRow. It includes
    ''' the customer and scheme GUIDs that the previous-month filter of CalculateThisMonth looks
    ''' for.
    ''' </summary>
    Private Function QUERIES_CalculationSave(ByVal customerGUID As String, ByVal schemeGUID As String, ByVal invoiceNumber As String, ByVal customerNumber As String, ByVal licenseKey As String, ByVal unitPrice As Double, ByVal quantity As Integer, ByVal calculationDays As Integer, ByVal calculationMonth As Date, ByVal isCancellation As Boolean, ByVal updateQuantity As Integer) As Boolean
        Dim lsFields As New List(Of SQL2.FieldValue)
        lsFields.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
        lsFields.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
        lsFields.Add(New SQL2.FieldValue("InvoiceNumber", invoiceNumber))
        lsFields.Add(New SQL2.FieldValue("CustomerNumber", customerNumber))
        lsFields.Add(New SQL2.FieldValue("LicenseKey", licenseKey))
        lsFields.Add(New SQL2.FieldValue("UnitPrice", unitPrice))
        lsFields.Add(New SQL2.FieldValue("Quantity", quantity))
        lsFields.Add(New SQL2.FieldValue("CalculationDays", calculationDays))
        lsFields.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))
        lsFields.Add(New SQL2.FieldValue("IsCancellation", IIf(isCancellation, 1, 0)))
        lsFields.Add(New SQL2.FieldValue("UpdateQuantity", updateQuantity))
        Dim blnReturn As Boolean = SQL2.SaveRow(Me.dbt_requestCalculation, lsFields, "GUID", "", True)
        Return blnReturn
    End Function

    ''' <summary>
    ''' Renders the month's lines to PDF and stores them as that month's hardcopy. The shared PDF
    ''' layout settings are set on every call before PrintPDF, so each document gets its own header
    ''' and content. theGUID is assigned before the row is saved, so the caller receives it whatever
    ''' SaveRow returns.
    ''' </summary>
    Private Function QUERIES_HardcopySave(ByRef theGUID As String, ByVal customerGUID As String, ByVal schemeGUID As String, ByVal calculationMonth As Date, ByVal licenseRequestCalculation As List(Of objLicenseRequestCalculation)) As Boolean
        PDF.Layout.CSS.Content = Me.WriteCSS
        PDF.Layout.Header.Show = True
        PDF.Layout.Header.ShowOnEveryPage = False
        PDF.Layout.Header.Height = 36
        ' The header table reads the current combo selections, so this must run during the
        ' postback that made them.
        PDF.Layout.Header.Content = HTML.RenderControl(Me.WriteDocumentHeader(calculationMonth))
        PDF.Layout.Footer.Show = False
        PDF.Layout.Content.Content = HTML.RenderControl(Me.WriteCalculation(licenseRequestCalculation))
        Dim pdfBytes As Byte() = PDF.PrintPDF
        theGUID = Common.NewGUID(32)
        Dim lsFields As New List(Of SQL2.FieldValue)
        lsFields.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
        lsFields.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
        lsFields.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))
        lsFields.Add(New SQL2.FieldValue("PDF", pdfBytes))
        Dim blnReturn As Boolean = SQL2.SaveRow(Me.dbt_requestCalculationHardcopy, lsFields, "GUID", theGUID, False)
        Return blnReturn
    End Function

    ''' <summary>
    ''' Stylesheet handed to the PDF renderer; docheader and result match the CssClass values of the
    ''' two tables built below.
    ''' </summary>
    Private Function WriteCSS() As String
        Dim sb As New Text.StringBuilder
        sb.Append(" table { font-family:tahoma; font-size:11px; border-collapse:collapse; }")
        sb.Append(" table td { padding-right:16px; }")
        sb.Append(" .empty td { padding-top:8px; padding-bottom:8px; }")
        sb.Append(" .header td, .subheader td, .subtotal td { font-weight:bold; border-bottom:solid 1px gray; padding-top:8px; padding-bottom:8px; }")
        sb.Append(" .result { font-family:'Courier New'; }")
        sb.Append(" .docheader { font-family:'Courier New'; }")
        sb.Append(" .docheader .th1 { font-weight:bold; }")
        sb.Append(" .docheader .td1 { font-weight:bold; }")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Appends one cell. newRow True, or an empty table, starts a new row; otherwise the cell joins
    ''' the last row. The header builder relies on this to put a label and its values on one line.
    ''' </summary>
    Private Sub AddTD(ByVal tbl As Table, ByVal newRow As Boolean, ByVal text As String, ByVal cssClass As String, Optional ByVal colspan As Integer = 1)
        Dim row As TableRow
        If tbl.Rows.Count = 0 Or newRow = True Then
            row = New TableRow
            tbl.Rows.Add(row)
        Else
            row = tbl.Rows(tbl.Rows.Count - 1)
        End If
        Dim td As New TableCell
        row.Cells.Add(td)
        td.ColumnSpan = colspan
        td.Attributes.Add("class", cssClass)
        td.Text = text
    End Sub

    ''' <summary>
    ''' Builds the header table: a title row, a month row spanning two columns, then Partner and
    ''' Profile rows that each hold a label, the visible text and the GUID of the current selection.
    ''' </summary>
    Private Function WriteDocumentHeader(ByVal calculationDate As Date) As Table
        Dim tbl As New Table
        tbl.CssClass = "docheader"
        Me.AddTD(tbl, True, "Abrechnung", "H1", 1)
        Me.AddTD(tbl, True, Format(calculationDate, "MM / yyyy"), "H1", 2)

        Me.AddTD(tbl, True, "Partner:", "th1")
        Me.AddTD(tbl, False, Me.cmb_customers.SelectedItem.Text, "td1")
        Me.AddTD(tbl, False, Me.cmb_customers.SelectedItem.Value, "td1")

        Me.AddTD(tbl, True, "Profile:", "th1")
        Me.AddTD(tbl, False, Me.cmb_schemes.SelectedItem.Text, "td1")
        Me.AddTD(tbl, False, Me.cmb_schemes.SelectedItem.Value, "td1")

        Return tbl
    End Function

    ''' <summary>
    ''' Writes one row per line with invoice, key, two-digit quantity, unit price, two-digit days
    ''' and amount; price and amount are shown with three decimals. Nothing or an empty list gives a
    ''' single "No data to display" cell.
    ''' </summary>
    Private Function WriteCalculation(ByVal licenseRequestCalculation As List(Of objLicenseRequestCalculation)) As Table
        Dim tbl As New Table
        tbl.CssClass = "result"
        If licenseRequestCalculation Is Nothing OrElse licenseRequestCalculation.Count = 0 Then
            Me.AddTD(tbl, True, "No data to display", "")
        Else
            For Each o As objLicenseRequestCalculation In licenseRequestCalculation
                ' Amount = quantity × days × unit price / 30, so 30 days bills a full month.
                ' Example: 8 × 11 × 0.86 / 30 = 2.5227, shown as 2.523.
                Dim subTotal As Double = ((o.Quantity) * (o.CalculationDays)) * (o.UnitPrice) / 30
                Me.AddTD(tbl, True, o.InvoiceNumber, "")
                Me.AddTD(tbl, False, o.LicenseKey, "")
                Me.AddTD(tbl, False, Format(o.Quantity, "00"), "")
                Me.AddTD(tbl, False, FormatCurrency(o.UnitPrice, 3), "")
                Me.AddTD(tbl, False, Format(o.CalculationDays, "00"), "")
                Me.AddTD(tbl, False, FormatCurrency(subTotal, 3), "")
            Next
        End If
        Return tbl
    End Function

End Class
