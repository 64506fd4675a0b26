' Computes monthly license charges per customer and profile, renders them as PDF documents, and
' lists stored PDFs as downloadable month tiles. Choosing a customer fills the profile list from
' that customer's request history, matched against an external scheme definitions file. A query
' string carrying a pdf GUID streams a stored PDF as a download instead. MonthCalculation carries
' last month's stored rows forward and adds this month's new licenses; DBSaves persists rows and
' builds PDF bytes through PDF.Layout; Rendering draws the PDF tables and the tile grid. Every
' Init handler calls _initPage, which a flag limits to once per request. Types and methods marked
' Obsolete form a second calculation path that updates, deletes and inserts rows while it
' computes.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Telerik.Web.UI
Imports HelpersObnorelPublic
Imports System.Text
Imports HelpersAutoprov
Imports AutoprovConsts
Imports AutoprovLibs

Partial Public Class editor_licensing_licenseCalculationTER
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Resolves the physical table names once, when the class is first touched, so every query
    ''' below uses the mapping from DB.GetTableName rather than literal names.
    ''' </summary>
    Private Class DBTables
        Friend Shared licenseCodes As String = DB.GetTableName(AutoprovConsts.dbTables.licenseCodes)
        Friend Shared requestCustomers As String = DB.GetTableName(AutoprovConsts.dbTables.requestCustomers)
        Friend Shared requestHistory As String = DB.GetTableName(AutoprovConsts.dbTables.requestHistory)
        Friend Shared requestCalculation As String = DB.GetTableName(AutoprovConsts.dbTables.requestCalculation)
        Friend Shared requestCalculationHardcopy As String = DB.GetTableName(AutoprovConsts.dbTables.requestCalculationHardcopy)
        Friend Shared requestCalculationUpdates As String = DB.GetTableName(AutoprovConsts.dbTables.requestCalculationUpdates)
        Friend Shared requestCalculationCancellations As String = DB.GetTableName(AutoprovConsts.dbTables.requestCalculationCancellations)
    End Class

    ''' <summary>
    ''' Writes calculation results and PDF copies, and builds the PDF bytes for one month's
    ''' calculations.
    ''' </summary>
    Private Class DBSaves
        ''' <summary>
        ''' Builds one field list per calculation and hands them all to SaveMultiRows in a single
        ''' call. Each row starts with the customer and scheme GUIDs, followed by the calculation's
        ''' own properties.
        ''' </summary>
        Friend Shared Sub SaveCalculations(customerGUID As String, schemeGUID As String, calculations As List(Of DBGenerics.Calculation))
            Dim fieldValues As New List(Of List(Of SQL2.FieldValue))
            For Each calc In calculations
                Dim fVH As New List(Of SQL2.FieldValue)
                fVH.Add( New SQL2.FieldValue("customerGUID", customerGUID) )
                fVH.Add( New SQL2.FieldValue("schemeGUID", schemeGUID) )
                ' Reflection copies every public property of Calculation as a column of the same
                ' name. A property added, renamed (LicenceDate included) or removed there changes
                ' the columns written here, so the table needs a matching column for each.
                For Each pi In GetType(DBGenerics.Calculation).GetProperties.ToList
                    fVH.Add(New SQL2.FieldValue(pi.Name, pi.GetValue(calc)))
                Next
                fieldValues.Add(fVH)
            Next
            ' GUID is passed as the key column with type String. Calculation has no GUID property,
            ' so no key value comes from the rows themselves.
            SQL2.SaveMultiRows(DBTables.requestCalculation, fieldValues, "GUID", GetType(String))
        End Sub

        ''' <summary>
        ''' Saves the HardCopy_DATA object as one row, with its GUID property as the key value.
        ''' </summary>
        Friend Shared Function SaveHardCopy(customerGUID As String, schemeGUID As String, hardCopy As DBGenerics.HardCopy_DATA) As Boolean
            Return SQL2.SaveRow(DBTables.requestCalculationHardcopy, hardCopy, "GUID", hardCopy.GUID, True)
        End Function

        ''' <summary>
        ''' Produces the PDF for one month: the header counts the calculation rows that fall in
        ''' calMonth and sums their quantities, and the body is the calculation table. Rows of other
        ''' months are drawn in the body but not counted. For example, three rows in calMonth with
        ''' quantities 2, 5 and 1 give 3 license keys and 8 licenses.
        ''' </summary>
        Friend Shared Function GeneratePDF(calMonth As Date, calculations As List(Of DBGenerics.Calculation), customerItem As RadComboBoxItem, schemeItem As RadComboBoxItem) As Byte()
            Dim sumLicenseKeys As Integer = calculations.FindAll(Function(x) x.CalculationMonth = calMonth).Count
            Dim sumLicenses As Integer = calculations.FindAll(Function(x) x.CalculationMonth = calMonth).Sum(Function(x) x.Quantity)
            'WRITE PDF CONTENT

            PDF.Layout.CSS.Content = Rendering.WriteCSS
            ' The document is configured piece by piece through PDF.Layout (CSS, header, footer,
            ' content), so every setting must be in place before PrintPDF is called at the end.
            PDF.Layout.Header.Show = True
            PDF.Layout.Header.ShowOnEveryPage = False
            PDF.Layout.Header.Height = 24
            ' The header is a rendered HTML table with a fixed height of 24, shown on the first
            ' page only.
            PDF.Layout.Header.Content = HTML.RenderControl(Rendering.WriteDocumentHeader(calMonth, customerItem, schemeItem, sumLicenseKeys, sumLicenses))
            PDF.Layout.Footer.Show = False

            PDF.Layout.Content.AddBlankPageForDuplex = True
            ' The body is the new-style calculation table rendered to HTML and styled by the CSS
            ' string from WriteCSS.
            PDF.Layout.Content.Content = HTML.RenderControl(Rendering.WriteCalculation(calculations, calMonth))

            Return PDF.PrintPDF()
        End Function

    End Class

    ''' <summary>
    ''' Read-only queries. Each one filters by customer and scheme GUID, escaped with SqlEscape
    ''' because the values sit inside quoted SQL literals, and maps result columns onto DBGenerics
    ''' properties by name.
    ''' </summary>
    Private Class DBData
        ''' <summary>
        ''' Returns every license code row of the customer and scheme, limited to the six columns
        ''' that LicenseKey declares. MonthCalculation looks up license date, deletion date and
        ''' billing flag in this list.
        ''' </summary>
        Friend Shared Function GetLicenseKeys(customerGUID As String, schemeGUID As String) As List(Of DBGenerics.LicenseKey)
            Dim filter As New ArrayList
            filter.Add(String.Format("CustomerGUID='{0}'", SqlEscape(customerGUID)))
            filter.Add(String.Format("SchemeGUID='{0}'", SqlEscape(schemeGUID)))
            Dim fields As String = "InvoiceNumber, CustomerNumber, LicenseKey, LicenseDate, DeletedDate, Billing"

            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.licenseCodes, fields, , , filter)
            Return Data.DataTableToList(Of DBGenerics.LicenseKey)(dt)
        End Function

        Friend Shared Function GetHistory(customerGUID As String, schemeGUID As String, calcMonth As Date) As List(Of DBGenerics.History)
            ' The range runs from calcMonth to one second before the same moment a month later.
            ' With calcMonth at midnight on the 1st, that covers the whole calendar month, ending
            ' at 23:59:59 on its last day; any other day or time in calcMonth shifts the window.
            Dim indate As String = HelpersObnorelPublic.Common.MySqlDate(calcMonth, True)
            Dim outdate As String = HelpersObnorelPublic.Common.MySqlDate(HelpersObnorelPublic.Common.MySqlDate(calcMonth.AddMonths(1).AddSeconds(-1), True), True)

            Dim filter As New ArrayList
            filter.Add(String.Format("CustomerGUID='{0}'", SqlEscape(customerGUID)))
            filter.Add(String.Format("SchemeGUID='{0}'", SqlEscape(schemeGUID)))
            filter.Add(String.Format("CreatedDate BETWEEN '{0}' AND '{1}'", indate, outdate))

            ' Rows come back ordered by CreatedDate ascending, so Find on the result returns the
            ' earliest matching request.
            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestHistory, "*", "CreatedDate", SQL2.OrderBY.ASC, filter)
            Return Data.DataTableToList(Of DBGenerics.History)(dt)
        End Function

        ''' <summary>
        ''' Matches CalculationMonth exactly against the date-only form of calcMonth, so only rows
        ''' stored under that same value are found. MonthCalculation calls this with the previous
        ''' month.
        ''' </summary>
        Friend Shared Function GetCalculation(customerGUID As String, schemeGUID As String, calcMonth As Date) As List(Of DBGenerics.Calculation)
            Dim filter As New ArrayList
            filter.Add(String.Format("CustomerGUID='{0}'", SqlEscape(customerGUID)))
            filter.Add(String.Format("SchemeGUID='{0}'", SqlEscape(schemeGUID)))
            filter.Add(String.Format("CalculationMonth='{0}'", HelpersObnorelPublic.Common.MySqlDate(calcMonth, False)))

            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCalculation, filter)
            Return Data.DataTableToList(Of DBGenerics.Calculation)(dt)
        End Function

        Friend Shared Function GetHardCopies(customerGUID As String, schemeGUID As String) As List(Of DBGenerics.HardCopy_NODATA)
            ' LENGTH(PDF) returns the stored size instead of the blob, so listing copies never
            ' loads the PDF bytes. CustomerGUID and SchemeGUID are not selected and stay unset in
            ' the result.
            Dim fields As String = "GUID, CalculationMonth, LENGTH(PDF) AS DataLength"
            Dim filter As New ArrayList
            filter.Add(String.Format("CustomerGUID='{0}'", SqlEscape(customerGUID)))
            filter.Add(String.Format("SchemeGUID='{0}'", SqlEscape(schemeGUID)))

            Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCalculationHardcopy, fields, , , filter)
            Return Data.DataTableToList(Of DBGenerics.HardCopy_NODATA)(dt)
        End Function
    End Class

    ''' <summary>
    ''' Row shapes used by DataTableToList and by the reflection in SaveCalculations; property names
    ''' must match column names exactly.
    ''' </summary>
    Private Class DBGenerics
        Friend Class LicenseKey
            Property InvoiceNumber As String
            Property CustomerNumber As String
            Property LicenseKey As String
            Property LicenseDate As Date
            Property DeletedDate As Date
            Property Billing As Boolean
        End Class
        ''' <summary>
        ''' One request from the history table. RequestType decides whether MonthCalculation treats
        ''' it as New, Update or Cancel.
        ''' </summary>
        Friend Class History
            Property CustomerGUID As String
            Property SchemeGUID As String
            Property RequestType As HelpersAutoprov.Enums.ServiceRequestType
            Property InvoiceNumber As String
            Property CustomerNumber As String
            Property LicenseKey As String
            Property Quantity As Integer
            Property CreatedDate As Date
        End Class
        ''' <summary>
        ''' One billed line for a month. Its amount is Quantity * CalculationDays * UnitPrice / 30
        ''' when Billing is set. LicenceDate, DeletedDate and Billing are copied from the license
        ''' code row for display.
        ''' </summary>
        Friend Class Calculation
            Property InvoiceNumber As String
            Property CustomerNumber As String
            Property LicenseKey As String
            Property UnitPrice As Double
            Property Quantity As Integer
            Property CalculationDays As Integer
            Property CalculationMonth As Date
            Property LicenceDate As Date
            Property DeletedDate As Date
            Property Billing As Boolean
        End Class
        ''' <summary>
        ''' A stored PDF copy without its bytes; DataLength holds LENGTH(PDF) as read by
        ''' GetHardCopies.
        ''' </summary>
        Friend Class HardCopy_NODATA
            Property GUID As String
            Property CustomerGUID As String
            Property SchemeGUID As String
            Property CalculationMonth As Date
            Property DataLength As Integer
        End Class
        ''' <summary>
        ''' A stored PDF copy including its bytes, in the shape SaveHardCopy writes.
        ''' </summary>
        Friend Class HardCopy_DATA
            Property GUID As String
            Property CustomerGUID As String
            Property SchemeGUID As String
            Property CalculationMonth As Date
            Property PDF() As Byte()
        End Class
    End Class

    ''' <summary>
    ''' Field-based records for the Obsolete calculation path: CalculateThisMonth, GetData,
    ''' Queries.HardcopySave and the one-argument WriteCalculation.
    ''' </summary>
    <Obsolete()>
    Private Class Objects
        Friend Class objLicenseRequestCalculationHardcopy
            ''' <summary>
            ''' DataLength arrives as a String and is converted to Integer on assignment. Year and
            ''' Month are split from CalculationMonth.
            ''' </summary>
            Public Sub New(_guid As String, _calculationMonth As Date, _dataLength As String)
                GUID = _guid
                CalculationMonth = _calculationMonth
                DataLength = _dataLength
                Year = CalculationMonth.Year
                Month = CalculationMonth.Month
            End Sub

            Public GUID As String
            Public CalculationMonth As Date
            Public DataLength As Integer
            Public Month As Integer
            Public Year As Integer
        End Class

        Friend Class objLicenseRequestHistory
            ''' <summary>
            ''' RequestType arrives as the raw Integer from the history row and is stored as the
            ''' ServiceRequestType enum.
            ''' </summary>
            Public Sub New(_invoiceNumber As String, _customerNumber As String, _licenseKey As String, _createdDate As Date, _quantity As Integer, _requestType As Integer)
                InvoiceNumber = _invoiceNumber
                CustomerNumber = _customerNumber
                LicenseKey = _licenseKey
                CreatedDate = _createdDate
                Quantity = _quantity
                RequestType = _requestType
            End Sub

            Public InvoiceNumber As String
            Public CustomerNumber As String
            Public LicenseKey As String
            Public CreatedDate As Date
            Public Quantity As Integer
            Public RequestType As HelpersAutoprov.Enums.ServiceRequestType
        End Class

        Friend Class objLicenseRequestCalculation
            ''' <summary>
            ''' GUID identifies the stored row so that Queries.UpdateCalculation and
            ''' RemoveCalculation can target it. Results built in memory pass an empty GUID.
            ''' </summary>
            Public Sub New(_guid As String, _invoiceNumber As String, _customerNumber As String, _licenseKey As String, _unitPrice As Double, _quantity As Integer, _calculationDays As Integer, _calculationMonth As Date)
                GUID = _guid
                InvoiceNumber = _invoiceNumber
                CustomerNumber = _customerNumber
                LicenseKey = _licenseKey
                UnitPrice = _unitPrice
                Quantity = _quantity
                CalculationDays = _calculationDays
                CalculationMonth = _calculationMonth
            End Sub

            Public GUID As String
            Public InvoiceNumber As String
            Public CustomerNumber As String
            Public LicenseKey As String
            Public UnitPrice As Double
            Public Quantity As Integer
            Public CalculationDays As Integer
            Public CalculationMonth As Date
        End Class

        Friend Class objLicenseRequestCalculationUpdates
            ''' <summary>
            ''' A queued quantity change; GetData loads it when its CalculationMonth equals the
            ''' month being calculated.
            ''' </summary>
            Public Sub New(_invoiceNumber As String, _customerNumber As String, _licenseKey As String, _quantity As Integer, _calculationMonth As Date)
                InvoiceNumber = _invoiceNumber
                CustomerNumber = _customerNumber
                LicenseKey = _licenseKey
                Quantity = _quantity
                CalculationMonth = _calculationMonth
            End Sub

            Public InvoiceNumber As String
            Public CustomerNumber As String
            Public LicenseKey As String
            Public Quantity As Integer
            Public CalculationMonth As Date
        End Class

        Friend Class objLicenseRequestCalculationCancellations
            ''' <summary>
            ''' A queued cancellation; CalculateThisMonth deletes the matching previous row once
            ''' this CalculationMonth is reached.
            ''' </summary>
            Public Sub New(_invoiceNumber As String, _customerNumber As String, _licenseKey As String, _calculationMonth As Date)
                InvoiceNumber = _invoiceNumber
                CustomerNumber = _customerNumber
                LicenseKey = _licenseKey
                CalculationMonth = _calculationMonth
            End Sub

            Public InvoiceNumber As String
            Public CustomerNumber As String
            Public LicenseKey As String
            Public CalculationMonth As Date
        End Class
    End Class

    Private Class Rendering
        ''' <summary>
        ''' Adds one tile per stored PDF to tbl_pdfResults, with one table row per year. A new row
        ''' starts only when the table is empty or the last row has a different data-year, so copies
        ''' must arrive sorted by year. For example, calls for years Y, Y, Y+1, Y give three rows,
        ''' and the last row holds a second Y tile.
        ''' </summary>
        Friend Shared Sub DrawPDFtIcon(tbl_pdfResults As Table, hardcopyGUID As String, year As Integer, month As Integer, customerDesc As String, schemeDesc As String)
            tbl_pdfResults.CssClass = "tbl_PdfResults"
            'EACH MONTH LINK
            If tbl_pdfResults.Rows.Count = 0 OrElse tbl_pdfResults.Rows(tbl_pdfResults.Rows.Count - 1).Attributes("data-year") <> CStr(year) Then
                'ADD ROW
                Dim row As New TableRow
                ' Attributes hold strings, which is why the year check above compares against
                ' CStr(year).
                row.Attributes.Add("data-year", year)
                tbl_pdfResults.Rows.Add(row)
            End If
            Dim cell As New TableCell
            tbl_pdfResults.Rows(tbl_pdfResults.Rows.Count - 1).Cells.Add(cell)
            cell.HorizontalAlign = HorizontalAlign.Center
            Dim div_month As New HtmlGenericControl("div")
            cell.Controls.Add(div_month)
            div_month.Attributes.Add("class", "div_month")
            Dim div_remove As New HtmlGenericControl("div")
            div_month.Controls.Add(div_remove)
            ' The client click handler from LoadJS reads the pCss_remove class and the guid, month
            ' and year attributes. It uses them to call the remove handler and to word its console
            ' message. Month is padded to two digits, so 3 becomes 03.
            div_remove.Attributes.Add("class", pCss_remove)
            div_remove.Attributes.Add("guid", hardcopyGUID)
            div_remove.Attributes.Add("month", Format(month, "00"))
            div_remove.Attributes.Add("year", year)
            Dim img_remove As New Image
            div_remove.Controls.Add(img_remove)
            img_remove.ImageUrl = Consts.URLs.Images.Icons.x16.delete
            Dim hl_pdf As New HyperLink
            div_month.Controls.Add(hl_pdf)
            ' Links back to this page: Page_Init sees the pdf parameter and streams the stored
            ' copy, building the file name from y, m, cus and sch. The descriptions are
            ' URL-encoded so that spaces or & in them survive the query string.
            hl_pdf.NavigateUrl = String.Format("?pdf={0}&y={1}&m={2}&cus={3}&sch={4}", hardcopyGUID, year, month, System.Web.HttpUtility.UrlEncode(customerDesc), System.Web.HttpUtility.UrlEncode(schemeDesc))
            hl_pdf.Target = "_blank"
            'CREATES CONTAINER TO DRAW COMPONENTS VIA CSS
            Dim div_icon As New HtmlGenericControl("div")
            hl_pdf.Controls.Add(div_icon)
            'CREATES LINK TO DOWNLOAD FILE IN ANOTHER PAGE
            Dim img_pdf As New Image
            div_icon.Controls.Add(img_pdf)
            img_pdf.ImageUrl = Consts.URLs.Images.Icons.x48.pdf
            Dim div_text As New HtmlGenericControl("div")
            hl_pdf.Controls.Add(div_text)
            Dim before_text As New Literal
            div_text.Controls.Add(before_text)
            ' Caption is the two-digit month, a slash and the year; month 3 shows as 03/ followed
            ' by the year.
            before_text.Text = String.Format("{0:00}/{1}", month, year)
        End Sub

        ''' <summary>
        ''' Style sheet for the PDF only. Its class names (docheader, docheadervalue, comment,
        ''' result, nodata, overheader, header, right, red) are the ones AddTD assigns in
        ''' WriteDocumentHeader and WriteCalculation, so renaming one means changing both places.
        ''' </summary>
        Friend Shared Function WriteCSS() As String
            Dim sbCSS As New StringBuilder
            sbCSS.Append(" table          { width:100%; border-collapse:collapse; }")
            sbCSS.Append(" .docheader     { font-size:10pt; font-family:'consolas'; color:gray; }")
            sbCSS.Append(" .docheader td  { padding-right:10pt; }")
            sbCSS.Append(" .docheadervalue { font-weight:bold; color:black; }")
            sbCSS.Append(" .comment       { font-style:italic; font-size:66%; }")
            ' The comment class wraps its text in square brackets through :before and :after, so
            ' the GUIDs in the header print as [value].
            sbCSS.Append(" .comment:before { content:""[""; }")
            sbCSS.Append(" .comment:after { content:']'; }")
            sbCSS.Append(" .result        { font-size:8pt; font-family:'consolas'; }")
            sbCSS.Append(" .result td     { padding:3pt 6pt; }")
            sbCSS.Append(" .nodata        { font-weight:bold; font-size:125%; color:gray; font-style:italic; }")
            sbCSS.Append(" .overheader    { font-weight:bold; font-size:150%; border-bottom:solid 1px gray; padding-top:6pt; padding-bottom:6pt; }")
            sbCSS.Append(" .header        { font-weight:bold; font-size:125%; border-bottom:solid 1px gray; padding-top:6pt; padding-bottom:6pt; }")
            sbCSS.Append(" .right         { text-align:right; }")
            sbCSS.Append(" .red           { color:red; }")

            Return sbCSS.ToString
        End Function

        ''' <summary>
        ''' Appends a cell to the last row, or to a new row when newRow is set or the table has
        ''' none. A table is therefore built by passing True for the first cell of each row and
        ''' False for the rest. Text is written unencoded, which is why markup such as &amp;nbsp; in
        ''' labels renders.
        ''' </summary>
        Friend Shared Sub AddTD(tbl As Table, newRow As Boolean, text As String, Optional cssClass As String = "", Optional colspan As Integer = 1)
            Dim row As TableRow
            If tbl.Rows.Count = 0 Or newRow Then
                row = New TableRow
                tbl.Rows.Add(row)
            Else
                row = tbl.Rows(tbl.Rows.Count - 1)
            End If
            Dim cell As New TableCell
            row.Cells.Add(cell)
            cell.ColumnSpan = colspan
            cell.Attributes.Add("class", cssClass)
            cell.Text = text
        End Sub

        ''' <summary>
        ''' Builds a grid of five rows with five cells each: label, bold value, bracketed GUID or
        ''' blank, and padding. Today's short date goes in the last cell of the first row. Keeping
        ''' five cells per row keeps the columns aligned in the PDF.
        ''' </summary>
        Friend Shared Function WriteDocumentHeader(calculationDate As Date, _
                                                   customerItem As RadComboBoxItem, _
                                                   schemeItem As RadComboBoxItem, _
                                                   sumLicenseKeys As Integer, sumLicenses As Integer) As System.Web.UI.WebControls.Table
            Dim tbl As New Table
            tbl.CssClass = "docheader"

            AddTD(tbl, True, "Calculation&nbsp;for:")
            ' Format "y" gives the culture's year-month pattern, so only the month and year of
            ' calculationDate appear.
            AddTD(tbl, False, calculationDate.ToString("y"), "docheadervalue")
            AddTD(tbl, False, "")
            AddTD(tbl, False, "")
            AddTD(tbl, False, Today.ToString("d"))

            AddTD(tbl, True, "Partner:")
            AddTD(tbl, False, customerItem.Text, "docheadervalue")
            ' Text is the visible name; Value is the GUID, shown in the bracketed comment style.
            AddTD(tbl, False, customerItem.Value, "comment")
            AddTD(tbl, False, "")
            AddTD(tbl, False, "")

            AddTD(tbl, True, "Profile:")
            AddTD(tbl, False, schemeItem.Text, "docheadervalue")
            AddTD(tbl, False, schemeItem.Value, "comment")
            AddTD(tbl, False, "")
            AddTD(tbl, False, "")

            AddTD(tbl, True, "Sum License Keys:")
            ' The integer counts are converted implicitly to the String parameter of AddTD.
            AddTD(tbl, False, sumLicenseKeys, "docheadervalue")
            AddTD(tbl, False, "")
            AddTD(tbl, False, "")
            AddTD(tbl, False, "")
            AddTD(tbl, True, "Sum Licenses:")
            AddTD(tbl, False, sumLicenses, "docheadervalue")
            AddTD(tbl, False, "")
            AddTD(tbl, False, "")
            AddTD(tbl, False, "")

            Return tbl
        End Function

        ''' <summary>
        ''' Six-column table for the Obsolete path. Every row is charged Quantity * CalculationDays
        ''' * UnitPrice / 30 with no billing check; for example, 2 * 15 * 9 / 30 = 9. The first
        ''' row's second cell starts empty and receives the grand total after the loop.
        ''' </summary>
        <Obsolete()>
        Friend Shared Function WriteCalculation(licenseRequestCalculation As List(Of Objects.objLicenseRequestCalculation)) As System.Web.UI.WebControls.Table
            Dim tbl As New Table
            tbl.CssClass = "result"

            If licenseRequestCalculation Is Nothing OrElse licenseRequestCalculation.Count = 0 Then
                AddTD(tbl, True, "No data to display", "nodata")
            Else
                ' Colspans of 4 and 2 together cover the six columns below.
                AddTD(tbl, True, "Total amount for this month", "overheader", 4)
                AddTD(tbl, False, "", "overheader right red", 2)

                AddTD(tbl, True, "Invoice number", "header")
                AddTD(tbl, False, "License key", "header")
                AddTD(tbl, False, "Quantity", "header right")
                AddTD(tbl, False, "Unit price", "header right")
                AddTD(tbl, False, "Calculation days", "header right")
                AddTD(tbl, False, "Total amount", "header right")
                Dim sum As Double = 0
                For Each l In licenseRequestCalculation
                    Dim calculatedAmount As Double = l.Quantity * l.CalculationDays * l.UnitPrice / 30
                    sum += calculatedAmount
                    AddTD(tbl, True, l.InvoiceNumber)
                    AddTD(tbl, False, l.LicenseKey)
                    AddTD(tbl, False, Format(l.Quantity, "00"), "right")
                    AddTD(tbl, False, FormatCurrency(l.UnitPrice, 3), "right")
                    AddTD(tbl, False, Format(l.CalculationDays, "00"), "right")
                    AddTD(tbl, False, FormatCurrency(calculatedAmount, 3), "right")
                Next
                tbl.Rows(0).Cells(1).Text = FormatCurrency(sum, 3)
            End If
            Return tbl
        End Function

        ''' <summary>
        ''' Ten-column table of one month's calculations, with the grand total in the first row.
        ''' Amounts are prorated against a fixed 30-day month and count only for rows with Billing
        ''' set. Unbilled rows still appear, with amount 0 and the text not billed.
        ''' </summary>
        Friend Shared Function WriteCalculation(calculations As List(Of DBGenerics.Calculation), calcMonth As Date) As System.Web.UI.WebControls.Table
            Dim tbl As New Table
            tbl.CssClass = "result"

            If calculations Is Nothing OrElse calculations.Count = 0 Then
                AddTD(tbl, True, "No data to display", "nodata")
            Else
                ' Colspans of 7 and 3 equal the ten header columns; the empty right cell is filled
                ' with the total at the end.
                AddTD(tbl, True, "Total amount for this month", "overheader", 7)
                AddTD(tbl, False, "", "overheader right red", 3)

                AddTD(tbl, True, "INV", "header")
                AddTD(tbl, False, "Cx", "header")
                AddTD(tbl, False, "Lic", "header")
                AddTD(tbl, False, "QTY", "header right")
                AddTD(tbl, False, "PPU", "header right")
                AddTD(tbl, False, "Lic Date", "header right")
                AddTD(tbl, False, "Canceled", "header right red")
                AddTD(tbl, False, "Billing until", "header right red")
                AddTD(tbl, False, "Days", "header right")
                AddTD(tbl, False, "Total", "header right")
                Dim sum As Double = 0
                For Each calc As DBGenerics.Calculation In calculations
                    Dim calculatedAmount As Double = 0
                    ' Example: Quantity 3, 30 days and UnitPrice 2.5 give 3 * 30 * 2.5 / 30 = 7.5;
                    ' with 15 days the amount is 3.75.
                    If calc.Billing Then calculatedAmount = calc.Quantity * calc.CalculationDays * calc.UnitPrice / 30
                    sum += calculatedAmount
                    Dim deletedDate As Date = calc.DeletedDate
                    Dim deletedDateText As String = ""
                    Dim billingUntilText As String = ""
                    If Not calc.Billing Then
                        billingUntilText = "not billed"
                    ElseIf deletedDate.Year > 1899 Then
                        ' Cancel dates appear from the deletion month onward. Billing runs to the
                        ' last day of the month after deletion. A deletion on the 17th of month M
                        ' gives the first of M, plus two months, minus one day: the last day of
                        ' M+1. The amount is not reduced here.
                        Dim billingUntil As New Date(calc.DeletedDate.Year, calc.DeletedDate.Month, 1)
                        If calcMonth >= billingUntil Then
                            deletedDateText = Format(calc.DeletedDate, "dd.MM.yyyy")
                            billingUntilText = Format(billingUntil.AddMonths(2).AddDays(-1), "dd.MM.yyyy")
                        End If
                    End If
                    AddTD(tbl, True, calc.InvoiceNumber)
                    AddTD(tbl, False, calc.CustomerNumber)
                    AddTD(tbl, False, calc.LicenseKey)
                    AddTD(tbl, False, Format(calc.Quantity, "00"), "right")
                    AddTD(tbl, False, FormatCurrency(calc.UnitPrice, 3), "right")
                    AddTD(tbl, False, Format(calc.LicenceDate, "dd.MM.yyyy"), "right")
                    AddTD(tbl, False, deletedDateText, "right red")
                    AddTD(tbl, False, billingUntilText, "right red")
                    AddTD(tbl, False, Format(calc.CalculationDays, "00"), "right")
                    AddTD(tbl, False, FormatCurrency(calculatedAmount, 3), "right")
                Next
                ' Replaces the empty summary cell in the first row with the sum; FormatCurrency
                ' uses the current culture with three decimals.
                tbl.Rows(0).Cells(1).Text = FormatCurrency(sum, 3)
            End If
            Return tbl
        End Function
    End Class

    ''' <summary>
    ''' Database writes for the Obsolete path: store a PDF copy, insert, rewrite or delete
    ''' calculation rows, and queue updates and cancellations for a later month.
    ''' </summary>
    Private Class Queries
        ''' <summary>
        ''' Renders the PDF the same way as DBSaves.GeneratePDF but from Objects records, then
        ''' stores it under a key from NewGUID(32). theGUID is ByRef so the caller receives the new
        ''' key even though only a Boolean is returned.
        ''' </summary>
        Friend Shared Function HardcopySave(ByRef theGUID As String, _
                                            customerGUID As String, schemeGUID As String, _
                                            calculationMonth As Date, _
                                            licenseRequestCalculation As List(Of Objects.objLicenseRequestCalculation), _
                                            customerItem As RadComboBoxItem, schemeItem As RadComboBoxItem) As Boolean
            Dim sumLicenseKeys As Integer = licenseRequestCalculation.FindAll(Function(x) x.CalculationMonth = calculationMonth).Count
            Dim sumLicenses As Integer = licenseRequestCalculation.FindAll(Function(x) x.CalculationMonth = calculationMonth).Sum(Function(x) x.Quantity)
            'WRITE PDF CONTENT

            PDF.Layout.CSS.Content = Rendering.WriteCSS
            PDF.Layout.Header.Show = True
            PDF.Layout.Header.ShowOnEveryPage = False
            PDF.Layout.Header.Height = 24
            PDF.Layout.Header.Content = HTML.RenderControl(Rendering.WriteDocumentHeader(calculationMonth, customerItem, schemeItem, sumLicenseKeys, sumLicenses))
            PDF.Layout.Footer.Show = False

            PDF.Layout.Content.AddBlankPageForDuplex = True
            PDF.Layout.Content.Content = HTML.RenderControl(Rendering.WriteCalculation(licenseRequestCalculation))

            Dim pdfBYTE As Byte() = PDF.PrintPDF()

            ' The key is created only after PrintPDF returns, so a failure while rendering leaves
            ' theGUID as it was.
            theGUID = HelpersObnorelPublic.Common.NewGUID(32)

            Dim fieldValues As New List(Of SQL2.FieldValue)
            fieldValues.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
            fieldValues.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))
            fieldValues.Add(New SQL2.FieldValue("PDF", pdfBYTE))

            Dim Saved As Boolean = SQL2.SaveRow(DBTables.requestCalculationHardcopy, fieldValues, "GUID", theGUID, False)
            Return Saved
        End Function

        ''' <summary>
        ''' Inserts one calculation row. It passes an empty key value with the final flag True,
        ''' while the updates below pass an existing GUID with False.
        ''' </summary>
        Friend Shared Function SaveCalculation(customerGUID As String, schemeGUID As String, invoiceNumber As String, customerNumber As String, licenseKey As String, unitPrice As Double, quantity As Integer, calculationDays As Integer, calculationMonth As Date) As Boolean
            Dim fieldValues As New List(Of SQL2.FieldValue)
            fieldValues.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
            fieldValues.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New SQL2.FieldValue("InvoiceNumber", invoiceNumber))
            fieldValues.Add(New SQL2.FieldValue("CustomerNumber", customerNumber))
            fieldValues.Add(New SQL2.FieldValue("LicenseKey", licenseKey))
            fieldValues.Add(New SQL2.FieldValue("UnitPrice", unitPrice))
            fieldValues.Add(New SQL2.FieldValue("Quantity", quantity))
            fieldValues.Add(New SQL2.FieldValue("CalculationDays", calculationDays))
            fieldValues.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))

            Dim Saved As Boolean = SQL2.SaveRow(DBTables.requestCalculation, fieldValues, "GUID", "", True)
            Return Saved
        End Function
        ''' <summary>
        ''' Rewrites price, quantity, days and CalculationMonth of an existing row in place.
        ''' CalculateThisMonth uses this to move last month's row to the new month, so no copy
        ''' remains under the old month.
        ''' </summary>
        Friend Shared Function UpdateCalculation(theGUID As String, unitPrice As Double, quantity As Integer, calculationDays As Integer, calculationMonth As Date) As Boolean
            Dim fieldValues As New List(Of SQL2.FieldValue)
            fieldValues.Add(New SQL2.FieldValue("UnitPrice", unitPrice))
            fieldValues.Add(New SQL2.FieldValue("Quantity", quantity))
            fieldValues.Add(New SQL2.FieldValue("CalculationDays", calculationDays))
            fieldValues.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))

            Dim Saved As Boolean = SQL2.SaveRow(DBTables.requestCalculation, fieldValues, "GUID", theGUID, False)
            Return Saved
        End Function
        ''' <summary>
        ''' Deletes one calculation row by its GUID.
        ''' </summary>
        Friend Shared Function RemoveCalculation(theGUID As String) As Boolean
            Return SQL2.DELETE_FROM_TABLE(DBTables.requestCalculation, theGUID, "GUID")
        End Function

        ''' <summary>
        ''' Queues a quantity change for a later month. CalculateThisMonth passes thisMonth plus one
        ''' or two months, and GetData reads the entry back once that month is calculated.
        ''' </summary>
        Friend Shared Function SaveCalculationUpdate(customerGUID As String, schemeGUID As String, invoiceNumber As String, customerNumber As String, licenseKey As String, quantity As Integer, calculationMonth As Date) As Boolean
            Dim fieldValues As New List(Of SQL2.FieldValue)
            fieldValues.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
            fieldValues.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New SQL2.FieldValue("InvoiceNumber", invoiceNumber))
            fieldValues.Add(New SQL2.FieldValue("CustomerNumber", customerNumber))
            fieldValues.Add(New SQL2.FieldValue("LicenseKey", licenseKey))
            fieldValues.Add(New SQL2.FieldValue("Quantity", quantity))
            fieldValues.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))

            Dim Saved As Boolean = SQL2.SaveRow(DBTables.requestCalculationUpdates, fieldValues, "GUID", "", True)
            Return Saved
        End Function
        ''' <summary>
        ''' Queues a cancellation. CalculateThisMonth always passes thisMonth plus two months, so
        ''' the license is still carried in the next month's run and dropped in the one after.
        ''' </summary>
        Friend Shared Function SaveCalculationCancellation(customerGUID As String, schemeGUID As String, invoiceNumber As String, customerNumber As String, licenseKey As String, calculationMonth As Date) As Boolean
            Dim fieldValues As New List(Of SQL2.FieldValue)
            fieldValues.Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
            fieldValues.Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
            fieldValues.Add(New SQL2.FieldValue("InvoiceNumber", invoiceNumber))
            fieldValues.Add(New SQL2.FieldValue("CustomerNumber", customerNumber))
            fieldValues.Add(New SQL2.FieldValue("LicenseKey", licenseKey))
            fieldValues.Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))

            Dim Saved As Boolean = SQL2.SaveRow(DBTables.requestCalculationCancellations, fieldValues, "GUID", "", True)
            Return Saved
        End Function

        ''' <summary>
        ''' Deletes queued updates and cancellations whose CalculationMonth lies strictly before
        ''' calculationMonth, keeping those due this month or later. The same WHERE text serves both
        ''' tables, and True is returned whatever the deletes report.
        ''' </summary>
        Friend Shared Function RemoveCalculationUpdatesAndCancellations(customerGUID As String, schemeGUID As String, calculationMonth As Date) As Boolean
            Dim deleteStr As New StringBuilder
            deleteStr.AppendFormat("CustomerGUID='{0}'", SqlEscape(customerGUID))
            deleteStr.AppendFormat(" AND SchemeGUID='{0}'", SqlEscape(schemeGUID))
            deleteStr.AppendFormat(" AND CalculationMonth<'{0}'", HelpersObnorelPublic.Common.MySqlDate(calculationMonth, True))

            SQL2.DELETE_FROM_TABLE(DBTables.requestCalculationUpdates, deleteStr)
            SQL2.DELETE_FROM_TABLE(DBTables.requestCalculationCancellations, deleteStr)
            Return True
        End Function
    End Class

    '# ASPX REFS =======
    Protected WithEvents cmb_customers As RadComboBox
    Protected WithEvents cmb_schemes As RadComboBox
    Protected WithEvents btn_get As WebControls.Button
    ''' <summary>
    ''' Grid of stored PDF tiles that Rendering.DrawPDFtIcon fills.
    ''' </summary>
    Protected WithEvents tbl_pdfResults As System.Web.UI.WebControls.Table
    Protected WithEvents div_results As System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Target of appendToCosole in the client script; messages are prepended, so the newest appears
    ''' on top.
    ''' </summary>
    Protected WithEvents div_licenseCalculation_console As System.Web.UI.HtmlControls.HtmlGenericControl
    '# VBS CLASSES =====
    Protected vars As SessionVars
    '# VBS VARS =======
    Private _pageInitialized As Boolean = False
    ''' <summary>
    ''' pRightShow and pRightEdit combine the license's Licensing.Enabled flag with the agent's page
    ''' rights; both are set in _initPage.
    ''' </summary>
    Private pRightShow As Boolean = False
    Private pRightEdit As Boolean = False
    ''' <summary>
    ''' Application-wide license object, read from application state in _initPage.
    ''' </summary>
    Private _license As XLicense.Lic
    Private _IsWwwMyProvisioningSuperAdmin As Boolean = False
    '# CONSTS =========
    Private Const pCss_remove As String = "css_licenseCalculation_remove"

    ''' <summary>
    ''' Doubles backslashes and single quotes so a value stays inside a single-quoted SQL literal:
    ''' it's becomes it''s, and a\b becomes a\\b. Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function SqlEscape(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' One-time setup shared by all Init handlers. ASP.NET raises child controls' Init before the
    ''' page's, so whichever handler runs first does the work, and the flag makes later calls return
    ''' at once. Session and rights checks come before the scripts and styles are registered.
    ''' </summary>
    Private Sub _initPage()
        If _pageInitialized Then Exit Sub
        _pageInitialized = True

        vars = CType(Session("SessionVariables"), SessionVars)
        ' Without session variables or an agent GUID, the request is sent to the error page.
        ' Response.Redirect ends the response by default, so the rest of the setup does not run
        ' then.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then
            Response.Redirect("../../editor/builder/error.aspx")
        End If

        _license = CType(Application("AppVarName_License"), XLicense.Lic)
        ' Both rights require licensing to be enabled; HasPageRights then handles an agent lacking
        ' them, using the given message.
        pRightShow = _license.Licensing.Enabled And PageRights.HasRight(vars.agent, 131)
        pRightEdit = _license.Licensing.Enabled And PageRights.HasRight(vars.agent, 132)
        PageRights.HasPageRights(vars.agent, pRightShow, pRightEdit, "You are not allowed to see this page!")

        _IsWwwMyProvisioningSuperAdmin = HelpersAutoprov.Common.IsGlobalIpTelSuperAdmin(_license.customerGUID, vars.agent.AgentType)
        LoadJS()
        LoadCSS()
    End Sub

    ''' <summary>
    ''' When the query string carries a pdf GUID, as the tile links from DrawPDFtIcon do, loads that
    ''' copy's bytes and sends them as a download.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        _initPage()
        Dim pdfGUID As String = Request.QueryString("pdf")
        ' VB string comparison treats a missing parameter (Nothing) as empty, so this test is
        ' false when pdf is absent or blank.
        If pdfGUID > "" Then
            Dim pdfBYTE As Byte() = CType(SQL2.SELECT_SCALAR_FROM_TABLE(DBTables.requestCalculationHardcopy, "PDF", String.Format("GUID='{0}'", SqlEscape(pdfGUID)), GetType(Byte)), Byte())
            Dim y As String = Request.QueryString("y")
            Dim m As String = Request.QueryString("m")
            Dim cus As String = Request.QueryString("cus")
            Dim sch As String = Request.QueryString("sch")
            ' The file name is year_month_customer_scheme.pdf, built from the link's parameters
            ' with characters not allowed in file names replaced.
            Dim fileName As String = RemoveInvalidFileNameChars(String.Format("{0}_{1}_{2}_{3}.pdf", y, m, cus, sch))
            HTTP.ResponseBYTE(pdfBYTE, fileName, HTTP.ResponseType.DOWNLOAD, Nothing, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Replaces every character the platform forbids in file names with _.
    ''' </summary>
    Private Function RemoveInvalidFileNameChars(fileName As String) As String
        ' For example, a scheme description containing / has that character turned into _.
        For Each ic In IO.Path.GetInvalidFileNameChars
            fileName = fileName.Replace(ic, "_")
        Next
        Return fileName
    End Function

    ' # LOADS JS VARS AND SCRIPTS TEXTS
    Private Sub LoadJS()
        ' Builds the client script: input check, console logger, AJAX removal and click binding.
        ' The controls' ClientIDs are embedded, so the script follows the names the controls
        ' actually render with.
        Dim sJS As New StringBuilder
        Dim nl As String = Environment.NewLine
        ' checkInputs shows an info box and returns false when either combo has an empty value
        ' (the blank first item). Otherwise it disables btn_get, so a second click cannot submit
        ' again, and returns true.
        sJS.Append(nl & "function checkInputs() {")
        ' In AppendFormat, {{ and }} emit literal braces; $find returns the Telerik client object
        ' of the combo.
        sJS.AppendFormat(nl & "  if ($find('{0}').get_value() == '') {{", cmb_customers.ClientID)
        sJS.Append(nl & "            showInfobox('Select a customer for calculation!', 1, 5000);")
        sJS.Append(nl & "            return false;")
        sJS.Append(nl & "        }")
        sJS.AppendFormat(nl & "  if ($find('{0}').get_value() == '') {{", cmb_schemes.ClientID)
        sJS.Append(nl & "            showInfobox('Select a profile for calculation!', 1, 5000);")
        sJS.Append(nl & "            return false;")
        sJS.Append(nl & "        }")
        sJS.AppendFormat(nl & "  $('#{0}').prop('disabled', true);", btn_get.ClientID)
        sJS.Append(nl & "        return true;")
        sJS.Append(nl & "}")

        ' Logs a message into the console div, newest on top: red when isWarning is true, green
        ' otherwise.
        sJS.Append(nl & "function appendToCosole(html, isWarning) {")
        sJS.AppendFormat(nl & "  $('#{0}').prepend( $('<div>').html(html).css({{ color:(isWarning)?'red':'green' }}) );", div_licenseCalculation_console.ClientID)
        sJS.Append(nl & "}")

        Dim url As String = ResolveUrl("../../handlers/removeCalculation.ashx")
        Dim errorFunction As String = "appendToCosole('Handler request error: ' + xhr.statusText, true);"
        ' Sends removeCalculation's guid argument as the request parameter named guid.
        Dim param As String = "guid:guid"
        'On success
        Dim successFunction As New StringBuilder
        ' Success is an answer that parses to 1: the tile's table cell fades out and is removed.
        ' Any other answer keeps the tile and logs a warning. $month and $year are globals that
        ' the click handler below sets before the request starts.
        successFunction.Append("if (parseInt(data)==1) {")
        successFunction.Append("    caller.closest('td').fadeOut('slow', function(){")
        successFunction.Append("            $(this).remove();")
        successFunction.Append("            appendToCosole('Calculation for month {0}/{1} removed successfuly'.format($month, $year), false);")
        successFunction.Append("        });")
        successFunction.Append("} else {")
        successFunction.Append("    appendToCosole('Could not remove calculation for month {0}/{1}'.format($month, $year), true)")
        successFunction.Append("}")

        sJS.Append(nl & "function removeCalculation(guid, caller) {")
        ' The request built by jQueryAjax is wrapped in removeCalculation, whose caller argument
        ' lets the success code find the tile's cell.
        sJS.Append(jQuery.jQueryAjax(url, 5, param, successFunction.ToString, errorFunction, ""))
        sJS.Append(nl & "}")

        sJS.Append(nl & "$(function(){")
        ' On document ready, binds every remove box; guid, month and year come from the attributes
        ' written in DrawPDFtIcon.
        sJS.AppendFormat(nl & "$('.{0}').click(function(){{", pCss_remove)
        sJS.Append(nl & "        $month = $(this).attr('month');")
        sJS.Append(nl & "        $year = $(this).attr('year');")
        sJS.Append(nl & "        removeCalculation($(this).attr('guid'), $(this));")
        sJS.Append(nl & "    });")
        sJS.Append(nl & "});")

        Scripts.RegisterBlockHeader(sJS.ToString, "js_editor_licensing_licenseCalculation")
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, "js_editor_licensing_licenseCalculation", sJS.ToString, True)
    End Sub

    ''' <summary>
    ''' Page styles for the header table and the PDF tile grid; tbl_PdfResults and div_month are the
    ''' classes DrawPDFtIcon assigns.
    ''' </summary>
    Private Sub LoadCSS()
        Dim sCSS As New StringBuilder
        sCSS.Append(".tbl_header {border-collapse:collapse;}")
        sCSS.Append(".tbl_header td {white-space:nowrap; padding-right:16px;}")

        sCSS.Append(".tbl_PdfResults {margin-top:24px; border-collapse:collapse; font: bold 12px tahoma}")
        sCSS.Append(".tbl_PdfResults td .div_month { border:solid 1px gray; width:64px; padding:8px; margin:0px; position:relative; }")
        sCSS.Append(".tbl_PdfResults td .div_month:hover { background:silver; }")
        sCSS.Append(".tbl_PdfResults td .div_month a { width:64px; height:100%; }")

        Styles.RegisterStyleBlock(sCSS, "css_editor_licensing_calculation")
    End Sub

    ''' <summary>
    ''' Fills the customer list on every request from the request-customers table, with GUID as
    ''' value and Company as text. The blank item is inserted after DataBind, so index 0 is an empty
    ''' selection that checkInputs rejects. AutoPostBack makes a change post back and run
    ''' SelectedIndexChanged.
    ''' </summary>
    Protected Sub cmb_customers_Init(sender As Object, e As EventArgs) Handles cmb_customers.Init
        _initPage()
        Dim dt As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCustomers)
        With cmb_customers
            .Width = Unit.Pixel(220)
            .DataSource = dt
            .DataValueField = "GUID"
            .DataTextField = "Company"
            .DataBind()
            .Items.Insert(0, New RadComboBoxItem)
            .AutoPostBack = True
        End With
    End Sub
    ''' <summary>
    ''' Refills the profile list with the schemes this customer has requests for, labelled with
    ''' their descriptions from extern_scheme_definitions.xml.
    ''' </summary>
    Protected Sub cmb_customers_SelectedIndexChanged(sender As Object, e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) _
                    Handles cmb_customers.SelectedIndexChanged
        Dim customerGUID As String = cmb_customers.SelectedItem.Value
        'GET ALL SCHEMES USED BY CUSTOMERS
        Dim sb As New StringBuilder
        ' DISTINCT yields each scheme GUID once; the items are added in this query's result order.
        sb.AppendFormat("SELECT DISTINCT(SchemeGUID) FROM {0} WHERE CustomerGUID='{1}'", DBTables.requestHistory, SqlEscape(customerGUID))
        Dim al As ArrayList = SQL2.GetArrayList(sb)
        'GET ALL EXTERN SCHEMES ORDERED BY NAME
        Dim IsExPropertiesCSV_Missing As Exception = Nothing
        ' A read error is returned through IsExPropertiesCSV_Missing rather than thrown.
        Dim extDefStr As String = InOut.ReadTextData(IO.Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, "extern_scheme_definitions.xml"), IsExPropertiesCSV_Missing)
        Dim extDef As AutoprovLibs.v2.Structures.ExternSchemesDefinition = Data.XMLtoGeneric(Of v2.Structures.ExternSchemesDefinition)(extDefStr, "extern_schemes")
        cmb_schemes.Items.Clear()
        ' Each scheme GUID is looked up under every customer entry in the definitions. A GUID
        ' missing from the file adds no item, and one listed under several entries is added once
        ' per entry.
        For Each schemeGUID As String In al
            For Each c As v2.Structures.ExternSchemesDefinition.Customer In extDef.Customers
                Dim extSchemeDef As v2.Structures.ExternSchemesDefinition.Customer.ExternScheme = c.ExternSchemes.Find(Function(s) s.SchemeGUID = schemeGUID)
                If Not extSchemeDef Is Nothing Then
                    cmb_schemes.Items.Add(New RadComboBoxItem(extSchemeDef.Description, schemeGUID))
                End If
            Next
        Next
        ' A blank first item again makes no selection the default, as checkInputs expects.
        cmb_schemes.Items.Insert(0, New RadComboBoxItem)
    End Sub

    ''' <summary>
    ''' Sets only the width and the blank item; real profiles are added when a customer is chosen.
    ''' </summary>
    Protected Sub cmb_schemes_Init(sender As Object, e As EventArgs) Handles cmb_schemes.Init
        _initPage()
        With cmb_schemes
            .Width = Unit.Pixel(280)
            .Items.Insert(0, New RadComboBoxItem)
        End With
    End Sub

    Protected Sub btn_get_Click(sender As Object, e As EventArgs) Handles btn_get.Click
        DoCalculation()
    End Sub

#Region "CALCULATION"
    ''' <summary>
    ''' Obsolete calculation that changes the database as it runs: previous rows are deleted or
    ''' moved to thisMonth, new licenses are inserted, and cancellations and decreases are queued
    ''' for two months later. It relies on GetData first clearing queued entries older than
    ''' thisMonth and loading those due now. Changes are matched on invoice number, customer number
    ''' and license key together.
    ''' </summary>
    <Obsolete()>
    Private Function CalculateThisMonth(customerGUID As String, schemeGUID As String, thisMonth As Date, unitPrice As Double) As List(Of Objects.objLicenseRequestCalculation)
        Dim License_History As New List(Of Objects.objLicenseRequestHistory)
        Dim LastMonthCalculations As New List(Of Objects.objLicenseRequestCalculation)
        Dim results_Invoices As New List(Of Objects.objLicenseRequestCalculation)
        Dim calculationUpdates As New List(Of Objects.objLicenseRequestCalculationUpdates)
        Dim calculationCancellations As New List(Of Objects.objLicenseRequestCalculationCancellations)
        GetData(customerGUID, schemeGUID, thisMonth, unitPrice, LastMonthCalculations, calculationUpdates, calculationCancellations, License_History)

        'LOOK FOR CANCELLATIONS ON PREVIOUS MONTH CALCULATION
        '   IF CANCELLED YES SO REMOVE THAT LICENSE - as it is canceled it is not going to be calculated
        '   IF CANCELLED NO THEN
        '       IF UPDATED YES SO GO ON AND INFORM PREVIOUS STATE PLUS NEXT STATE
        '       IF UPDATED NO THEN
        '           IF IT IS A NEW THEN GO ON AND INSERT INFO
        For Each prevInvoice In LastMonthCalculations
            ' A cancellation takes precedence over an update for the same license.
            Dim c As Objects.objLicenseRequestCalculationCancellations = _
                calculationCancellations.Find(Function(x) x.InvoiceNumber = prevInvoice.InvoiceNumber And _
                                              x.CustomerNumber = prevInvoice.CustomerNumber And _
                                              x.LicenseKey = prevInvoice.LicenseKey)
            Dim u As Objects.objLicenseRequestCalculationUpdates = _
                calculationUpdates.Find(Function(x) x.InvoiceNumber = prevInvoice.InvoiceNumber And _
                                              x.CustomerNumber = prevInvoice.CustomerNumber And _
                                              x.LicenseKey = prevInvoice.LicenseKey)
            Dim calculationGUID As String = prevInvoice.GUID
            Dim invoiceNumber As String = prevInvoice.InvoiceNumber
            Dim customerNumber As String = prevInvoice.CustomerNumber
            Dim licenseKey As String = prevInvoice.LicenseKey
            Dim quantity As Integer = prevInvoice.Quantity
            ' Carried licenses are always charged a full 30-day month.
            Dim calculationDays As Integer = 30 'this calculation is for one month time
            If Not c Is Nothing Then
                Queries.RemoveCalculation(calculationGUID)
            ElseIf Not u Is Nothing Then
                ' The queued quantity replaces the previous one for this month and later months,
                ' because the stored row itself is rewritten.
                Queries.UpdateCalculation(calculationGUID, unitPrice, u.Quantity, calculationDays, thisMonth)
                results_Invoices.Add( New Objects.objLicenseRequestCalculation("", invoiceNumber, customerNumber, licenseKey, unitPrice, u.Quantity, calculationDays, thisMonth) )
            Else
                Queries.UpdateCalculation(calculationGUID, unitPrice, quantity, calculationDays, thisMonth)
                results_Invoices.Add( New Objects.objLicenseRequestCalculation("", invoiceNumber, customerNumber, licenseKey, unitPrice, quantity, calculationDays, thisMonth) )
            End If

        Next

        For Each prevInvoice In License_History
            Dim c As Objects.objLicenseRequestCalculationCancellations = _
                calculationCancellations.Find(Function(x) x.InvoiceNumber = prevInvoice.InvoiceNumber And _
                                              x.CustomerNumber = prevInvoice.CustomerNumber And _
                                              x.LicenseKey = prevInvoice.LicenseKey)
            Dim u As Objects.objLicenseRequestCalculationUpdates = _
                calculationUpdates.Find(Function(x) x.InvoiceNumber = prevInvoice.InvoiceNumber And _
                                              x.CustomerNumber = prevInvoice.CustomerNumber And _
                                              x.LicenseKey = prevInvoice.LicenseKey)
            Dim invoiceNumber As String = prevInvoice.InvoiceNumber
            Dim customerNumber As String = prevInvoice.CustomerNumber
            Dim licenseKey As String = prevInvoice.LicenseKey
            Dim quantity As String = prevInvoice.Quantity
            ' New requests are prorated from the creation day to month end inclusive, with no
            ' 30-day cap. Created on the 10th of a 31-day month gives 31 - 10 + 1 = 22 days;
            ' created on the 1st gives 31.
            If prevInvoice.RequestType = HelpersAutoprov.Enums.ServiceRequestType.[New] Then
                Dim calculationDays As Integer = ((Date.DaysInMonth(prevInvoice.CreatedDate.Year, prevInvoice.CreatedDate.Month) - prevInvoice.CreatedDate.Day + 1))
                Queries.SaveCalculation(customerGUID, schemeGUID, invoiceNumber, customerNumber, licenseKey, unitPrice, quantity, calculationDays, thisMonth)
                results_Invoices.Add(New Objects.objLicenseRequestCalculation("", invoiceNumber, customerNumber, licenseKey, unitPrice, quantity, calculationDays, thisMonth))
            ElseIf prevInvoice.RequestType = HelpersAutoprov.Enums.ServiceRequestType.Cancel Then
                ' The cancellation is queued for thisMonth plus two months, so the license is
                ' still carried next month and removed in the run after that.
                Queries.SaveCalculationCancellation(customerGUID, schemeGUID, invoiceNumber, customerNumber, licenseKey, calculationMonth:=thisMonth.AddMonths(2))
            ElseIf prevInvoice.RequestType = HelpersAutoprov.Enums.ServiceRequestType.Update Then
                ' lastCalc is last month's row for the same invoice, customer number and key.
                Dim lastCalc As Objects.objLicenseRequestCalculation = LastMonthCalculations.Find(Function(x) x.InvoiceNumber = invoiceNumber And _
                                                                          x.CustomerNumber = customerNumber And _
                                                                          x.LicenseKey = licenseKey)
                ' A decrease is queued two months ahead. An increase is queued for next month, and
                ' the added units are billed now, prorated from the request day. They appear as an
                ' extra line whose invoice, customer number and key carry a * suffix. Going from 5
                ' to 8 on the 21st of a 30-day month bills 3 units for 30 - 21 + 1 = 10 days.
                If quantity < lastCalc.Quantity Then
                    Queries.SaveCalculationUpdate(customerGUID, schemeGUID, invoiceNumber, customerNumber, licenseKey, prevInvoice.Quantity, calculationMonth:=thisMonth.AddMonths(2))
                Else
                    Queries.SaveCalculationUpdate(customerGUID, schemeGUID, invoiceNumber, customerNumber, licenseKey, prevInvoice.Quantity, calculationMonth:=thisMonth.AddMonths(1))
                    Dim calculationDays As Integer = (Date.DaysInMonth(prevInvoice.CreatedDate.Year, prevInvoice.CreatedDate.Month) - prevInvoice.CreatedDate.Day + 1)
                    quantity = quantity - lastCalc.Quantity
                    results_Invoices.Add(New Objects.objLicenseRequestCalculation("", String.Concat(invoiceNumber, "*"), String.Concat(customerNumber, "*"), String.Concat(licenseKey, "*"), unitPrice, quantity, calculationDays, thisMonth))
                End If
            End If
        Next

        Return results_Invoices
    End Function

    ''' <summary>
    ''' Computes one month's lines in memory without writing anything. Each row stored for the
    ''' previous month is carried forward at 30 days unless cancelled, and each New request of this
    ''' month is added prorated. Cancels and updates are read from the previous month's history, so
    ''' a change made in month M first shows in month M+1. All lines share unitPrice; dates and
    ''' billing come from LicenseKeys.
    ''' </summary>
    Private Function MonthCalculation(customerGUID As String, schemeGUID As String, calcMonth As Date, unitPrice As Double, LicenseKeys As List(Of DBGenerics.LicenseKey)) As List(Of DBGenerics.Calculation)
        Dim results As New List(Of DBGenerics.Calculation)
        ' Carrying forward depends on each month's results being stored under the same
        ' CalculationMonth value that GetCalculation matches; otherwise the next month finds
        ' nothing to carry.
        Dim lastMonthCalculations As List(Of DBGenerics.Calculation) = DBData.GetCalculation(customerGUID, schemeGUID, calcMonth.AddMonths(-1))
        Dim thisMonthHistory As List(Of DBGenerics.History) = DBData.GetHistory(customerGUID, schemeGUID, calcMonth)
        Dim lastMonthHistory As List(Of DBGenerics.History) = DBData.GetHistory(customerGUID, schemeGUID, calcMonth.AddMonths(-1))

        'CARRY ON THE CALCULATIONS OF LAST MONTH
        For Each prevCalc As DBGenerics.Calculation In lastMonthCalculations
            ' Cancel and update are matched by license key alone, since customer and scheme are
            ' already fixed by the query. History is ordered by CreatedDate, so Find returns the
            ' earliest match, and with several updates the first one's quantity wins.
            Dim cancellation As DBGenerics.History = lastMonthHistory.Find(Function(x) x.CustomerGUID = customerGUID And _
                                                                                 x.SchemeGUID = schemeGUID And _
                                                                                 x.LicenseKey = prevCalc.LicenseKey And _
                                                                                 x.RequestType = HelpersAutoprov.Enums.ServiceRequestType.Cancel)
            Dim update As DBGenerics.History = lastMonthHistory.Find(Function(x) x.CustomerGUID = customerGUID And _
                                                                           x.SchemeGUID = schemeGUID And _
                                                                           x.LicenseKey = prevCalc.LicenseKey And _
                                                                           x.RequestType = HelpersAutoprov.Enums.ServiceRequestType.Update)
            ' Prefers the license row matching key, invoice and customer number, falling back to
            ' the first row with the same key.
            Dim licKey As DBGenerics.LicenseKey = LicenseKeys.Find(Function(x) x.LicenseKey = prevCalc.LicenseKey And _
                                                                         x.InvoiceNumber = prevCalc.InvoiceNumber And _
                                                                         x.CustomerNumber = prevCalc.CustomerNumber)
            If licKey Is Nothing Then
                licKey = LicenseKeys.Find(Function(x) x.LicenseKey = prevCalc.LicenseKey)
            End If
            ' Without a license row, both dates default to a day in 1899 and billing to True, so
            ' the line is billed and WriteCalculation shows no cancel dates.
            Dim licenseDate As Date = New Date(1899, 12, 31)
            Dim deletedDate As Date = New Date(1899, 12, 31)
            Dim billing As Boolean = True
            If licKey IsNot Nothing Then
                licenseDate = licKey.LicenseDate
                deletedDate = licKey.DeletedDate
                billing = licKey.Billing
            End If
            ' Cancellation is checked first, so a license both updated and cancelled in the
            ' previous month is dropped.
            If cancellation IsNot Nothing Then
                'canceled licenses are not calculated
            ElseIf update IsNot Nothing Then
                results.Add(New DBGenerics.Calculation With {.InvoiceNumber = prevCalc.InvoiceNumber,
                                                             .CustomerNumber = prevCalc.CustomerNumber,
                                                             .LicenseKey = prevCalc.LicenseKey,
                                                             .UnitPrice = unitPrice,
                                                             .Quantity = update.Quantity,
                                                             .CalculationDays = 30,
                                                             .CalculationMonth = calcMonth,
                                                             .LicenceDate = licenseDate,
                                                             .DeletedDate = deletedDate,
                                                             .Billing = billing})
            Else
                results.Add(New DBGenerics.Calculation With {.InvoiceNumber = prevCalc.InvoiceNumber,
                                                             .CustomerNumber = prevCalc.CustomerNumber,
                                                             .LicenseKey = prevCalc.LicenseKey,
                                                             .UnitPrice = unitPrice,
                                                             .Quantity = prevCalc.Quantity,
                                                             .CalculationDays = 30,
                                                             .CalculationMonth = calcMonth,
                                                             .LicenceDate = licenseDate,
                                                             .DeletedDate = deletedDate,
                                                             .Billing = billing})
            End If
        Next

        'ADD THE NEW LICENSES OF THIS MONTH
        For Each hist As DBGenerics.History In thisMonthHistory
            Dim licKey As DBGenerics.LicenseKey = LicenseKeys.Find(Function(x) x.LicenseKey = hist.LicenseKey And _
                                                                         x.InvoiceNumber = hist.InvoiceNumber And _
                                                                         x.CustomerNumber = hist.CustomerNumber)
            If licKey Is Nothing Then
                licKey = LicenseKeys.Find(Function(x) x.LicenseKey = hist.LicenseKey)
            End If
            ' Unlike carried rows, a missing license row leaves the request's creation date as the
            ' license date.
            Dim licenseDate As Date = hist.CreatedDate
            Dim deletedDate As Date = New Date(1899, 12, 31)
            Dim billing As Boolean = True
            If licKey IsNot Nothing Then
                licenseDate = licKey.LicenseDate
                deletedDate = licKey.DeletedDate
                billing = licKey.Billing
            End If
            ' Only New requests add lines here; this month's Update and Cancel requests take
            ' effect in next month's run.
            If hist.RequestType = HelpersAutoprov.Enums.ServiceRequestType.[New] Then
                ' Counts days from the creation day to month end inclusive, capped at 30. Created
                ' on the 1st of a 31-day month gives 31, capped to 30; on the 16th it gives 16; on
                ' the 1st of a 28-day month it gives 28.
                Dim calculationDays As Integer = Date.DaysInMonth(hist.CreatedDate.Year, hist.CreatedDate.Month) - hist.CreatedDate.Day + 1
                calculationDays = Math.Min(calculationDays, 30)
                results.Add(New DBGenerics.Calculation With {.InvoiceNumber = hist.InvoiceNumber,
                                                             .CustomerNumber = hist.CustomerNumber,
                                                             .LicenseKey = hist.LicenseKey,
                                                             .UnitPrice = unitPrice,
                                                             .Quantity = hist.Quantity,
                                                             .CalculationDays = calculationDays,
                                                             .CalculationMonth = calcMonth,
                                                             .LicenceDate = licenseDate,
                                                             .DeletedDate = deletedDate,
                                                             .Billing = billing})
            End If
        Next

        Return results
    End Function

    ''' <summary>
    ''' Obsolete loader for CalculateThisMonth. It first deletes queued updates and cancellations
    ''' older than thisMonth. It then fills the caller's four lists with last month's calculation
    ''' rows, the updates and cancellations due in thisMonth, and this month's history ordered by
    ''' CreatedDate. Because of the delete, calling it changes the database even when nothing is
    ''' calculated afterwards.
    ''' </summary>
    <Obsolete()>
    Private Sub GetData(customerGUID As String, schemeGUID As String, _
                        thisMonth As Date, unitPrice As Double, _
                        ByRef lastMonthCalculations As List(Of Objects.objLicenseRequestCalculation), _
                        ByRef calculationUpdates As List(Of Objects.objLicenseRequestCalculationUpdates), _
                        ByRef calculationCancellations As List(Of Objects.objLicenseRequestCalculationCancellations), _
                        ByRef thisMonthHistory As List(Of Objects.objLicenseRequestHistory) _
                        )


        '* REMOVE PREVIOUSELY STORED UPDATES AND CANCEL
        Queries.RemoveCalculationUpdatesAndCancellations(customerGUID, schemeGUID, thisMonth)

        '* CALCULATION: LOAD DATA OF LAST MONTH AND THIS MONTH
        'GET DATA FROM LAST MONTH
        Dim filter As String = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}' AND CalculationMonth='{2}'", _
                                             SqlEscape(customerGUID), SqlEscape(schemeGUID), HelpersObnorelPublic.Common.MySqlDate(thisMonth.AddMonths(-1)))
        'GET DATA FROM THIS MONTH
        Dim filterLast As String = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}' AND CalculationMonth='{2}'", _
                             SqlEscape(customerGUID), SqlEscape(schemeGUID), HelpersObnorelPublic.Common.MySqlDate(thisMonth))

        ' filter selects calculation rows of the previous month; filterLast selects queued entries
        ' due in thisMonth.
        Dim dtLastCalculation As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCalculation, filter)
        Dim dtUpdates As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCalculationUpdates, filterLast)
        Dim dtCancellations As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCalculationCancellations, filterLast)

        ' Column values are converted implicitly to the constructor's parameter types.
        For Each dr As DataRow In dtLastCalculation.Rows
            lastMonthCalculations.Add( New Objects.objLicenseRequestCalculation(dr("GUID"), _
                                                                                dr("InvoiceNumber"), _
                                                                                dr("CustomerNumber"), _
                                                                                dr("LicenseKey"), _
                                                                                dr("UnitPrice"), _
                                                                                dr("Quantity"), _
                                                                                dr("CalculationDays"), _
                                                                                dr("CalculationMonth")) )
        Next
        For Each dr As DataRow In dtUpdates.Rows
            calculationUpdates.Add( New Objects.objLicenseRequestCalculationUpdates(dr("InvoiceNumber"), dr("CustomerNumber"), dr("LicenseKey"), dr("Quantity"), dr("CalculationMonth")) )
        Next
        For Each dr As DataRow In dtCancellations.Rows
            calculationCancellations.Add( New Objects.objLicenseRequestCalculationCancellations(dr("InvoiceNumber"), dr("CustomerNumber"), dr("LicenseKey"), dr("CalculationMonth")) )
        Next

        '* LOAD HISTORY DATA OF THIS MONTH
        Dim filterHistory As New StringBuilder
        filterHistory.AppendFormat("CustomerGUID='{0}'", SqlEscape(customerGUID))
        filterHistory.AppendFormat(" AND SchemeGUID='{0}'", SqlEscape(schemeGUID))
        ' The same month window as DBData.GetHistory: from thisMonth to one second before the same
        ' moment a month later.
        filterHistory.AppendFormat(" AND CreatedDate BETWEEN '{0}' AND '{1}'", HelpersObnorelPublic.Common.MySqlDate(thisMonth, True), HelpersObnorelPublic.Common.MySqlDate(thisMonth.AddMonths(1).AddSeconds(-1), True))
        Dim dtThisMonth As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestHistory, "*", "CreatedDate", SQL2.OrderBY.ASC, filterHistory.ToString)

        For Each dr As DataRow In dtThisMonth.Rows
            thisMonthHistory.Add( New Objects.objLicenseRequestHistory(dr("InvoiceNumber"), dr("CustomerNumber"), dr("LicenseKey"), dr("CreatedDate"), dr("Quantity"), dr("RequestType")) )
        Next
    End Sub
#End Region

End Class
