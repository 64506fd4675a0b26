Imports HelpersAutoprov
Imports HelpersObnorelPublic
Imports HelpersObnorelPublic.Notification
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Telerik.Web.UI

Partial Class editor_licensing_licenseCalculation
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Table names are resolved once through DB.GetTableName when this nested class is first used.
    ''' The Shared fields then serve every request in the application, so the Queries and page
    ''' methods never rebuild them.
    ''' </summary>
    Private Class DBTables
        Friend Shared requestCustomers As String = DB.GetTableName(AutoprovConsts.dbTables.requestCustomers)
        Friend Shared requestHistory As String = DB.GetTableName(AutoprovConsts.dbTables.requestHistory)
        Friend Shared requestCalculation As String = DB.GetTableName(AutoprovConsts.dbTables.requestCalculation)
        Friend Shared requestCalculationHardcopy As String = DB.GetTableName(AutoprovConsts.dbTables.requestCalculationHardcopy)
        Friend Shared requestCalculationUpdates As String = DB.GetTableName(AutoprovConsts.dbTables.requestCalculationUpdates)
        Friend Shared requestCalculationCancellations As String = DB.GetTableName(AutoprovConsts.dbTables.requestCalculationCancellations)
    End Class

    Private Class Objects
        ''' <summary>
        ''' Holds one saved PDF row read in DoCalculation. Year and Month are split out of
        ''' CalculationMonth so the month loop can find an existing hardcopy by year and month,
        ''' ignoring the day and time.
        ''' </summary>
        Friend Class objLicenseRequestCalculationHardcopy
            Public GUID As String
            Public CalculationMonth As DateTime
            Public DataLength As Integer
            Public Month As Integer
            Public Year As Integer

            Sub New(ByVal _guid As String, ByVal _calculationMonth As DateTime, ByVal _dataLength As String)
                GUID = _guid
                CalculationMonth = _calculationMonth
                ' The length column reaches the constructor as a String and is converted with
                ' CInt, so a value that is not numeric throws here rather than later.
                DataLength = CInt(_dataLength)
                Year = CalculationMonth.Year
                Month = CalculationMonth.Month
            End Sub
        End Class


        ''' <summary>
        ''' Holds one row of requestHistory for the month being calculated. CalculateThisMonth
        ''' branches on RequestType, which is cast from the integer column to the enum without range
        ''' checking.
        ''' </summary>
        Friend Class objLicenseRequestHistory
            Public InvoiceNumber As String
            Public CustomerNumber As String
            Public LicenseKey As String
            Public CreatedDate As DateTime
            Public Quantity As Integer
            Public RequestType As HelpersAutoprov.Enums.ServiceRequestType

            Sub New(ByVal _invoiceNumber As String, ByVal _customerNumber As String, ByVal _licenseKey As String, ByVal _createdDate As DateTime, ByVal _quantity As Integer, ByVal _requestType As Integer)
                InvoiceNumber = _invoiceNumber
                CustomerNumber = _customerNumber
                LicenseKey = _licenseKey
                CreatedDate = _createdDate
                Quantity = _quantity
                RequestType = CType(_requestType, HelpersAutoprov.Enums.ServiceRequestType)
            End Sub
        End Class

        ''' <summary>
        ''' Holds one billable line. Rows loaded from requestCalculation carry their table GUID so
        ''' they can later be updated or deleted. Lines built in memory for the PDF pass an empty
        ''' GUID. Its amount is Quantity × CalculationDays × UnitPrice / 30, as computed in
        ''' WriteCalculation.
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

            Sub New(ByVal _guid As String, ByVal _invoiceNumber As String, ByVal _customerNumber As String, ByVal _licenseKey As String, ByVal _unitPrice As Double, ByVal _quantity As Integer, ByVal _calculationDays As Integer, ByVal _calculationMonth As Date)
                GUID = _guid
                InvoiceNumber = _invoiceNumber
                CustomerNumber = _customerNumber
                LicenseKey = _licenseKey
                UnitPrice = _unitPrice
                Quantity = _quantity
                CalculationDays = _calculationDays
                CalculationMonth = _calculationMonth
            End Sub
        End Class


        ''' <summary>
        ''' Holds a quantity change that is scheduled for a later month. CalculateThisMonth matches
        ''' it to a carried line by the triple of invoice number, customer number and license key.
        ''' </summary>
        Friend Class objLicenseRequestCalculationUpdates
            Public InvoiceNumber As String
            Public CustomerNumber As String
            Public LicenseKey As String
            Public Quantity As Integer
            Public CalculationMonth As Date

            Sub New(ByVal _invoiceNumber As String, ByVal _customerNumber As String, ByVal _licenseKey As String, ByVal _quantity As Integer, ByVal _calculationMonth As Date)
                InvoiceNumber = _invoiceNumber
                CustomerNumber = _customerNumber
                LicenseKey = _licenseKey
                Quantity = _quantity
                CalculationMonth = _calculationMonth
            End Sub
        End Class

        ''' <summary>
        ''' Holds a scheduled cancellation, keyed by the same triple as an update. When it matches a
        ''' carried line in its month, that line's row is deleted instead of being billed again.
        ''' </summary>
        Friend Class objLicenseRequestCalculationCancellations
            Public InvoiceNumber As String
            Public CustomerNumber As String
            Public LicenseKey As String
            Public CalculationMonth As Date

            Sub New(ByVal _invoiceNumber As String, ByVal _customerNumber As String, ByVal _licenseKey As String, ByVal _calculationMonth As Date)
                InvoiceNumber = _invoiceNumber
                CustomerNumber = _customerNumber
                LicenseKey = _licenseKey
                CalculationMonth = _calculationMonth
            End Sub
        End Class
    End Class

    Private Class Rendering
        ''' <summary>
        ''' Appends one month cell to the results table and groups cells into one row per year
        ''' through a data-year attribute on the row. A new row starts when the table is empty or
        ''' the last row belongs to another year. DoCalculation calls this in ascending month order,
        ''' so months 11 and 12 of one year followed by month 1 of the next give two rows.
        ''' </summary>
        Friend Shared Sub DrawPDFtIcon(ByVal tbl_pdfResults As WebControls.Table, ByVal hardcopyGUID As String, ByVal year As Integer, ByVal month As Integer, ByVal customerDesc As String, schemeDesc As String)
            tbl_pdfResults.CssClass = "tbl_PdfResults"
            ' The stored attribute is a string, so the year is compared as CStr(year). If the
            ' table is empty, OrElse skips the index lookup.
            If tbl_pdfResults.Rows.Count = 0 OrElse tbl_pdfResults.Rows(tbl_pdfResults.Rows.Count - 1).Attributes("data-year") <> CStr(year) Then
                Dim trRow As New WebControls.TableRow
                trRow.Attributes.Add("data-year", year)
                tbl_pdfResults.Rows.Add(trRow)
            End If

            Dim tdMonth As New WebControls.TableCell
            tbl_pdfResults.Rows(tbl_pdfResults.Rows.Count - 1).Cells.Add(tdMonth)
            tdMonth.HorizontalAlign = WebControls.HorizontalAlign.Center

            Dim divMonth As New HtmlControls.HtmlGenericControl("div")
            tdMonth.Controls.Add(divMonth)
            divMonth.Attributes.Add("class", "div_month")
            Dim divRemove As New HtmlControls.HtmlGenericControl("div")
            divMonth.Controls.Add(divRemove)
            ' The remove div carries the hardcopy guid, a zero-padded month and the year as
            ' attributes. The client click handler in LoadJS selects it by the pCss_remove class
            ' and reads those attributes to post the removal and word the console message.
            divRemove.Attributes.Add("class", pCss_remove)
            divRemove.Attributes.Add("guid", hardcopyGUID)
            divRemove.Attributes.Add("month", Format(month, "00"))
            divRemove.Attributes.Add("year", year)
            Dim imgRemove As New WebControls.Image
            divRemove.Controls.Add(imgRemove)
            imgRemove.ImageUrl = Consts.URLs.Images.Icons.x16.delete
            Dim hlnk As New WebControls.HyperLink
            divMonth.Controls.Add(hlnk)
            ' The link points back to this same page with a pdf parameter. Page_Init sees that
            ' parameter and streams the stored bytes instead of building the page. The y, m, cus
            ' and sch values only shape the download file name, which is why both descriptions are
            ' URL-encoded.
            hlnk.NavigateUrl = String.Format("?pdf={0}&y={1}&m={2}&cus={3}&sch={4}", hardcopyGUID, year, month, System.Web.HttpUtility.UrlEncode(customerDesc), System.Web.HttpUtility.UrlEncode(schemeDesc))
            hlnk.Target = "_blank"

            Dim divIcon As New HtmlControls.HtmlGenericControl("div")
            hlnk.Controls.Add(divIcon)
            Dim imgIcon As New WebControls.Image
            divIcon.Controls.Add(imgIcon)
            imgIcon.ImageUrl = Consts.URLs.Images.Icons.x48.pdf

            Dim divTitle As New HtmlControls.HtmlGenericControl("div")
            hlnk.Controls.Add(divTitle)
            Dim ltlMonth As New WebControls.Literal
            divTitle.Controls.Add(ltlMonth)
            ' The caption pads the month to two digits, for example month 3 with its year becomes
            ' "03/" followed by the year.
            ltlMonth.Text = String.Format("{0:00}/{1}", month, year)
        End Sub
        ''' <summary>
        ''' Returns the stylesheet that HardcopySave gives to the PDF layout. Its class names
        ''' (docheader, docheadervalue, comment, result, nodata, overheader, header, right, red) are
        ''' exactly those passed as cssClass in WriteDocumentHeader and WriteCalculation, so a
        ''' renamed class must change in both places.
        ''' </summary>
        Friend Shared Function WriteCSS() As String
            With New Text.StringBuilder
                .Append(" table          { width:100%; border-collapse:collapse; }")
                .Append(" .docheader     { font-size:10pt; font-family:'consolas'; color:gray; }")
                .Append(" .docheader td  { padding-right:10pt; }")
                .Append(" .docheadervalue { font-weight:bold; color:black; }")
                .Append(" .comment       { font-style:italic; font-size:66%; }")
                ' The doubled quotes inside the VB string produce literal quote characters, so the
                ' CSS content becomes a bracket in quotes. The matching :after rule uses single
                ' quotes instead.
                .Append(" .comment:before { content:""[""; }")
                .Append(" .comment:after { content:']'; }")
                .Append(" .result        { font-size:8pt; font-family:'consolas'; }")
                .Append(" .result td     { padding:3pt 6pt; }")
                .Append(" .nodata        { font-weight:bold; font-size:125%; color:gray; font-style:italic; }")
                .Append(" .overheader    { font-weight:bold; font-size:150%; border-bottom:solid 1px gray; padding-top:6pt; padding-bottom:6pt; }")
                .Append(" .header        { font-weight:bold; font-size:125%; border-bottom:solid 1px gray; padding-top:6pt; padding-bottom:6pt; }")
                .Append(" .right         { text-align:right; }")
                .Append(" .red           { color:red; }")

                Return .ToString
            End With
        End Function
        ''' <summary>
        ''' Adds one cell either to a new row or to the last row. An empty table always gets a new
        ''' row, even when newRow is False, so the first call can never fail on Rows(-1). The text
        ''' goes into Text unencoded, so entities such as &amp;nbsp; reach the output as markup.
        ''' </summary>
        Friend Shared Sub AddTD(ByVal tbl As WebControls.Table, ByVal newRow As Boolean, ByVal text As String, Optional ByVal cssClass As String = "", Optional ByVal colspan As Integer = 1)
            Dim tr As WebControls.TableRow
            If tbl.Rows.Count = 0 Or newRow Then
                tr = New WebControls.TableRow
                tbl.Rows.Add(tr)
            Else
                tr = tbl.Rows(tbl.Rows.Count - 1)
            End If

            Dim td As New WebControls.TableCell
            tr.Cells.Add(td)
            td.ColumnSpan = colspan
            td.Attributes.Add("class", cssClass)
            td.Text = text
        End Sub
        ''' <summary>
        ''' Builds the PDF page header as five rows of five cells each. The label and value sit in
        ''' the first two cells, and empty cells pad every row to the same width so the columns line
        ''' up. The calculation month is shown in the culture's year-month pattern, and the
        ''' generation date appears in short form in the last cell of the first row.
        ''' </summary>
        Friend Shared Function WriteDocumentHeader(ByVal calculationDate As DateTime, ByVal customerItem As RadComboBoxItem, ByVal schemeItem As RadComboBoxItem, ByVal sumLicenseKeys As Integer, sumLicenses As Integer) As WebControls.Table
            Dim docTable As New WebControls.Table
            With docTable
                .CssClass = "docheader"
                AddTD(tbl:=docTable, newRow:=True, text:="Calculation&nbsp;for:")
                AddTD(tbl:=docTable, newRow:=False, text:=calculationDate.ToString("y"), cssClass:="docheadervalue")
                AddTD(tbl:=docTable, newRow:=False, text:="")
                AddTD(tbl:=docTable, newRow:=False, text:="")
                AddTD(tbl:=docTable, newRow:=False, text:=Today.ToString("d"))

                AddTD(tbl:=docTable, newRow:=True, text:="Partner:")
                AddTD(tbl:=docTable, newRow:=False, text:=customerItem.Text, cssClass:="docheadervalue")
                ' The combo item's Value (its GUID) is shown next to the name in the bracketed,
                ' italic comment style.
                AddTD(tbl:=docTable, newRow:=False, text:=customerItem.Value, cssClass:="comment")
                AddTD(tbl:=docTable, newRow:=False, text:="")
                AddTD(tbl:=docTable, newRow:=False, text:="")

                AddTD(tbl:=docTable, newRow:=True, text:="Profile:")
                AddTD(tbl:=docTable, newRow:=False, text:=schemeItem.Text, cssClass:="docheadervalue")
                AddTD(tbl:=docTable, newRow:=False, text:=schemeItem.Value, cssClass:="comment")
                AddTD(tbl:=docTable, newRow:=False, text:="")
                AddTD(tbl:=docTable, newRow:=False, text:="")

                AddTD(tbl:=docTable, newRow:=True, text:="Sum License Keys:")
                ' The integer sums are passed to the String text parameter and converted
                ' implicitly.
                AddTD(tbl:=docTable, newRow:=False, text:=sumLicenseKeys, cssClass:="docheadervalue")
                AddTD(tbl:=docTable, newRow:=False, text:="")
                AddTD(tbl:=docTable, newRow:=False, text:="")
                AddTD(tbl:=docTable, newRow:=False, text:="")

                AddTD(tbl:=docTable, newRow:=True, text:="Sum Licenses:")
                AddTD(tbl:=docTable, newRow:=False, text:=sumLicenses, cssClass:="docheadervalue")
                AddTD(tbl:=docTable, newRow:=False, text:="")
                AddTD(tbl:=docTable, newRow:=False, text:="")
                AddTD(tbl:=docTable, newRow:=False, text:="")

                Return docTable
            End With
        End Function
        ''' <summary>
        ''' Renders the calculation lines as the PDF body. A Nothing or empty list yields a single
        ''' "No data to display" cell. Otherwise row 0 is a total row whose second cell is left
        ''' empty and filled only after the loop has summed every line.
        ''' </summary>
        Friend Shared Function WriteCalculation(licenseRequestCalculation As List(Of Objects.objLicenseRequestCalculation)) As WebControls.Table
            Dim resultTable As New WebControls.Table
            With resultTable
                .CssClass = "result"

                If licenseRequestCalculation Is Nothing OrElse licenseRequestCalculation.Count = 0 Then
                    AddTD(tbl:=resultTable, newRow:=True, text:="No data to display", cssClass:="nodata")
                    Return resultTable
                End If

                ' The total row spans 4 + 2 columns, matching the six header columns that follow.
                AddTD(tbl:=resultTable, newRow:=True, text:="Total amount for this month", colspan:=4, cssClass:="overheader")
                AddTD(tbl:=resultTable, newRow:=False, text:="", colspan:=2, cssClass:="overheader right red")

                AddTD(tbl:=resultTable, newRow:=True, text:="Invoice number", cssClass:="header")
                AddTD(tbl:=resultTable, newRow:=False, text:="License key", cssClass:="header")
                AddTD(tbl:=resultTable, newRow:=False, text:="Quantity", cssClass:="header right")
                AddTD(tbl:=resultTable, newRow:=False, text:="Unit price", cssClass:="header right")
                AddTD(tbl:=resultTable, newRow:=False, text:="Calculation days", cssClass:="header right")
                AddTD(tbl:=resultTable, newRow:=False, text:="Total amount", cssClass:="header right")
                Dim totalAmount As Double = 0
                For Each item In licenseRequestCalculation
                    ' Each line is priced on a 30-day basis. For example, quantity 3, 15 days and
                    ' unit price 10 give 3 × 15 × 10 / 30 = 15. A carried line gets 30 days, so it
                    ' costs exactly quantity × unit price. Quantity × days is multiplied as
                    ' Integer before CDbl is applied.
                    Dim ta As Double = CDbl(item.Quantity * item.CalculationDays) * item.UnitPrice / 30
                    totalAmount += ta
                    AddTD(tbl:=resultTable, newRow:=True, text:=item.InvoiceNumber)
                    AddTD(tbl:=resultTable, newRow:=False, text:=item.LicenseKey)
                    ' The "00" format pads to at least two digits, so 5 shows as "05" while 120
                    ' stays "120".
                    AddTD(tbl:=resultTable, newRow:=False, text:=Format(item.Quantity, "00"), cssClass:="right")
                    ' FormatCurrency with 3 fractional digits uses the current culture's currency
                    ' symbol and separators.
                    AddTD(tbl:=resultTable, newRow:=False, text:=FormatCurrency(item.UnitPrice, 3), cssClass:="right")
                    AddTD(tbl:=resultTable, newRow:=False, text:=Format(item.CalculationDays, "00"), cssClass:="right")
                    AddTD(tbl:=resultTable, newRow:=False, text:=FormatCurrency(ta, 3), cssClass:="right")
                Next
                ' Rows(0).Cells(1) is the empty red cell added for the total row, so it now
                ' receives the sum of all line amounts.
                resultTable.Rows(0).Cells(1).Text = FormatCurrency(totalAmount, 3)

                Return resultTable
            End With
        End Function
    End Class

    Private Class Queries
        ''' <summary>
        ''' Renders one month's calculation to PDF bytes and stores them as a hardcopy row. The new
        ''' key is handed back through the ByRef theGUID, and DoCalculation draws a month icon only
        ''' when that key is non-empty. Because the key is assigned before SaveRow runs, the caller
        ''' receives it whatever SaveRow returns.
        ''' </summary>
        Friend Shared Function HardcopySave(ByRef theGUID As String, ByVal customerGUID As String, ByVal schemeGUID As String, ByVal calculationMonth As DateTime, ByVal licenseRequestCalculation As List(Of Objects.objLicenseRequestCalculation), ByVal customerItem As RadComboBoxItem, ByVal schemeItem As RadComboBoxItem) As Boolean
            ' Both header sums only count lines whose CalculationMonth equals the given month.
            ' CalculateThisMonth stamps every returned line with that month, so the key count
            ' equals the list length. For example, lines with quantities 3 and 5 give 2 keys and 8
            ' licenses, with starred delta lines included.
            Dim sumLicenseKeys As Integer = licenseRequestCalculation.FindAll(Function(x As Objects.objLicenseRequestCalculation) (x.CalculationMonth = calculationMonth)).Count
            Dim sumLicense As Integer = (From item In licenseRequestCalculation Where item.CalculationMonth = calculationMonth Select item.Quantity).Sum

            ' Every layout property this document relies on (CSS, header, footer, content) is set
            ' here before PrintPDF. Each month generated in DoCalculation's loop therefore goes
            ' through the same settings.
            PDF.Layout.CSS.Content = Rendering.WriteCSS

            PDF.Layout.Header.Show = True
            PDF.Layout.Header.ShowOnEveryPage = False
            PDF.Layout.Header.Height = 24
            ' The header is the rendered HTML of WriteDocumentHeader, shown once on the first page
            ' rather than on every page.
            PDF.Layout.Header.Content = HTML.RenderControl(Rendering.WriteDocumentHeader(calculationDate:=calculationMonth, customerItem:=customerItem, schemeItem:=schemeItem, sumLicenseKeys:=sumLicenseKeys, sumLicenses:=sumLicense))

            PDF.Layout.Footer.Show = False

            PDF.Layout.Content.AddBlankPageForDuplex = True
            PDF.Layout.Content.Content = HTML.RenderControl(Rendering.WriteCalculation(licenseRequestCalculation))

            ' PrintPDF is called only after both the CSS and the content have been assigned,
            ' because it renders from the layout settings above.
            Dim pdfBytes As Byte() = PDF.PrintPDF()

            ' A fresh key is generated for every hardcopy, so each save writes its own row keyed
            ' by GUID.
            theGUID = HelpersObnorelPublic.Common.NewGUID(32)
            Dim fieldValues As New List(Of SQL2.FieldValue)
            With fieldValues
                .Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
                .Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
                .Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))
                .Add(New SQL2.FieldValue("PDF", pdfBytes))

                Dim RES As Boolean = SQL2.SaveRow(DBTables.requestCalculationHardcopy, fieldValues, "GUID", theGUID, False)
                Return RES
            End With
        End Function
        ''' <summary>
        ''' Stores a new calculation line for the month; the key passed is empty. When GetData runs
        ''' for the following month, it reads these rows back as that month's previous-month lines.
        ''' </summary>
        Friend Shared Function SaveCalculation(ByVal customerGUID As String, ByVal schemeGUID As String, ByVal invoiceNumber As String, ByVal customerNumber As String, ByVal licenseKey As String, unitPrice As Double, ByVal quantity As Integer, ByVal calculationDays As Integer, ByVal calculationMonth As DateTime) As Boolean
            Dim fieldValues As New List(Of SQL2.FieldValue)
            With fieldValues
                .Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
                .Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
                .Add(New SQL2.FieldValue("InvoiceNumber", invoiceNumber))
                .Add(New SQL2.FieldValue("CustomerNumber", customerNumber))
                .Add(New SQL2.FieldValue("LicenseKey", licenseKey))
                .Add(New SQL2.FieldValue("UnitPrice", unitPrice))
                .Add(New SQL2.FieldValue("Quantity", quantity))
                .Add(New SQL2.FieldValue("CalculationDays", calculationDays))
                .Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))

                ' The empty key with True differs from UpdateCalculation, which passes an existing
                ' GUID with False.
                Dim RES As Boolean = SQL2.SaveRow(DBTables.requestCalculation, fieldValues, "GUID", "", True)
                Return RES
            End With
        End Function
        ''' <summary>
        ''' Rewrites price, quantity, days and month on an existing row in place. Setting
        ''' CalculationMonth to the month being calculated moves the row forward rather than copying
        ''' it. That is how the next month's GetData finds it again as "last month".
        ''' </summary>
        Friend Shared Function UpdateCalculation(ByVal theGUID As String, ByVal unitPrice As Double, ByVal quantity As Integer, ByVal calculationDays As Integer, ByVal calculationMonth As DateTime) As Boolean
            Dim fieldValues As New List(Of SQL2.FieldValue)
            With fieldValues
                .Add(New SQL2.FieldValue("UnitPrice", unitPrice))
                .Add(New SQL2.FieldValue("Quantity", quantity))
                .Add(New SQL2.FieldValue("CalculationDays", calculationDays))
                .Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))

                Dim RES As Boolean = SQL2.SaveRow(DBTables.requestCalculation, fieldValues, "GUID", theGUID, False)
                Return RES
            End With
        End Function
        ''' <summary>
        ''' Deletes a calculation row by its GUID. Once deleted, the line is neither carried into
        ''' later months nor billed again.
        ''' </summary>
        Friend Shared Function RemoveCalculation(ByVal theGUID As String) As Boolean
            Dim RES As Boolean = SQL2.DELETE_FROM_TABLE(DBTables.requestCalculation, theGUID, "GUID")
            Return RES
        End Function
        ''' <summary>
        ''' Records a quantity change that becomes effective in the given CalculationMonth. GetData
        ''' loads only update rows dated exactly the month being calculated.
        ''' </summary>
        Friend Shared Function SaveCalculationUpdate(ByVal customerGUID As String, ByVal schemeGUID As String, ByVal invoiceNumber As String, ByVal customerNumber As String, ByVal licenseKey As String, ByVal quantity As Integer, ByVal calculationMonth As DateTime) As Boolean
            Dim fieldValues As New List(Of SQL2.FieldValue)
            With fieldValues
                .Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
                .Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
                .Add(New SQL2.FieldValue("InvoiceNumber", invoiceNumber))
                .Add(New SQL2.FieldValue("CustomerNumber", customerNumber))
                .Add(New SQL2.FieldValue("LicenseKey", licenseKey))
                .Add(New SQL2.FieldValue("Quantity", quantity))
                .Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))

                Dim RES As Boolean = SQL2.SaveRow(DBTables.requestCalculationUpdates, fieldValues, "GUID", "", True)
                Return RES
            End With
        End Function
        ''' <summary>
        ''' Records a cancellation that becomes effective in the given CalculationMonth. Like
        ''' updates, it is read back only when GetData runs for exactly that month.
        ''' </summary>
        Friend Shared Function SaveCalculationCancellation(ByVal customerGUID As String, ByVal schemeGUID As String, ByVal invoiceNumber As String, ByVal customerNumber As String, ByVal licenseKey As String, ByVal calculationMonth As DateTime) As Boolean
            Dim fieldValues As New List(Of SQL2.FieldValue)
            With fieldValues
                .Add(New SQL2.FieldValue("CustomerGUID", customerGUID))
                .Add(New SQL2.FieldValue("SchemeGUID", schemeGUID))
                .Add(New SQL2.FieldValue("InvoiceNumber", invoiceNumber))
                .Add(New SQL2.FieldValue("CustomerNumber", customerNumber))
                .Add(New SQL2.FieldValue("LicenseKey", licenseKey))
                .Add(New SQL2.FieldValue("CalculationMonth", calculationMonth))

                Dim RES As Boolean = SQL2.SaveRow(DBTables.requestCalculationCancellations, fieldValues, "GUID", "", True)
                Return RES
            End With
        End Function
        ''' <summary>
        ''' Deletes every pending update and cancellation for this customer and scheme dated before
        ''' calculationMonth, while entries dated exactly that month stay for GetData to read. For
        ''' example, calculating month M drops entries for M-1 and earlier that were never consumed.
        ''' The result is always True, whatever the deletes do.
        ''' </summary>
        Friend Shared Function RemoveCalculationUpdatesAndCancellations(ByVal customerGUID As String, ByVal schemeGUID As String, ByVal calculationMonth As DateTime) As Boolean
            Dim where As New System.Text.StringBuilder
            With where
                .AppendFormat("CustomerGUID='{0}'", SqlText(customerGUID))
                .AppendFormat(" AND SchemeGUID='{0}'", SqlText(schemeGUID))
                ' The strict less-than comparison is what keeps entries dated exactly
                ' calculationMonth.
                .AppendFormat(" AND CalculationMonth<'{0}'", HelpersObnorelPublic.Common.MySqlDate(calculationMonth, True))

                ' The same where clause is applied to both tables, because updates and
                ' cancellations share the customer, scheme and month columns.
                SQL2.DELETE_FROM_TABLE(DBTables.requestCalculationUpdates, where)
                SQL2.DELETE_FROM_TABLE(DBTables.requestCalculationCancellations, where)

                Dim RES As Boolean = True
                Return RES
            End With
        End Function
    End Class

    ''' <summary>
    ''' These fields are filled by _initPage and read by the event handlers. The two right flags
    ''' each combine the license's Licensing.Enabled with the agent's page right.
    ''' </summary>
    Protected vars As SessionVars
    Private _pageInitialized As Boolean = False
    Private _rAjaxManager As RadAjaxManager
    Private _rAjaxLoadPanel As RadAjaxLoadingPanel
    Private _rAjaxLoadPanelSmall As RadAjaxLoadingPanel
    Private _rightShow As Boolean = False
    Private _rightEdit As Boolean = False
    Private _license As XLicense.Lic
    Private _IsWwwMyProvisioningSuperAdmin As Boolean = False
    ''' <summary>
    ''' This class name is shared between DrawPDFtIcon, which marks the remove divs on the server,
    ''' and the jQuery selector built in LoadJS. Both must use the same value.
    ''' </summary>
    Private Const pCss_remove As String = "css_licenseCalculation_remove"

    ''' <summary>
    ''' Escapes a value for use inside a single-quoted SQL literal by doubling backslashes and
    ''' single quotes. For example, it's becomes it''s and a\b becomes a\\b. A Nothing value is
    ''' returned unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    Private Sub _initPage()
        Response.Redirect("licenseCalculationTER.aspx")
        ' _initPage is called from Page_Init and from both combo Init handlers. The flag makes its
        ' setup run only once per request.
        If _pageInitialized Then Exit Sub
        _pageInitialized = True

        vars = CType(Session("SessionVariables"), SessionVars)
        ' A missing session object or an agent with an empty GUID sends the user to the error
        ' page. OrElse keeps vars.agent from being read when vars is Nothing.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then
            Response.Redirect("../../editor/builder/error.aspx") 'session expired
        End If

        _license = CType(Application("AppVarName_License"), XLicense.Lic)
        With vars.agent
            ' Viewing and editing each require both the license's Licensing.Enabled flag and the
            ' matching agent right.
            _rightShow = _license.Licensing.Enabled And PageRights.HasRight(vars.agent, AutoprovConsts.AgentRights.LicenseCalculation.show)
            _rightEdit = _license.Licensing.Enabled And PageRights.HasRight(vars.agent, AutoprovConsts.AgentRights.LicenseCalculation.edit)
            PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")

            _IsWwwMyProvisioningSuperAdmin = HelpersAutoprov.Common.IsMelvaRexSuperAdmin(_license.customerGUID, vars.agent.AgentType)
        End With

        LoadJS()
        LoadCSS()

        ' The Ajax manager and the two loading panels live on the master page, so they are found
        ' by ID there.
        _rAjaxManager = DirectCast(Master.FindControl("rAjaxManager"), RadAjaxManager)
        _rAjaxLoadPanel = DirectCast(Master.FindControl("rAjaxLoadPanel"), RadAjaxLoadingPanel)
        _rAjaxLoadPanelSmall = DirectCast(Master.FindControl("rAjaxLoadPanelSmall"), RadAjaxLoadingPanel)
    End Sub

    ''' <summary>
    ''' Page_Init runs in two modes. With a pdf parameter it serves a stored hardcopy as an
    ''' attachment and skips all page setup. Without one it performs the normal initialization. The
    ''' y, m, cus and sch parameters come from links built in DrawPDFtIcon.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        Dim thepdf As String = Request.QueryString("pdf")
        ' VB string comparison treats Nothing as an empty string. A missing pdf parameter
        ' therefore fails this test and falls through to normal page initialization.
        If thepdf > "" Then
            Dim custDesc, year, month As String
            ' Only the PDF column of the hardcopy row whose GUID matches is read, with the
            ' parameter escaped by SqlText.
            Dim pdf() As Byte = SQL2.SELECT_SCALAR_FROM_TABLE(DBTables.requestCalculationHardcopy, "PDF", String.Format("GUID='{0}'", SqlText(thepdf)), GetType(Byte))
            Dim filename As String
            Dim schvalue As String
            year = Request.QueryString("y")
            month = Request.QueryString("m")
            custDesc = Request.QueryString("cus")
            schvalue = Request.QueryString("sch")
            ' The file name takes the form calculation_<y>_<m>_<cus>_<sch>.pdf, built from the raw
            ' query values before invalid characters are replaced.
            filename = String.Format("calculation_{0}_{1}_{2}_{3}.pdf", year, month, custDesc, schvalue)
            filename = RemoveInvalidFileNameChars(filename)
            HTTP.ResponseBYTE(pdf, filename, HTTP.ResponseType.attachment, Nothing, False, True)
        Else
            _initPage()

            LoadObjects()
        End If
    End Sub

    ''' <summary>
    ''' Ajax settings are registered again on every load, since they are not kept between requests.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadAjax()
    End Sub

    ''' <summary>
    ''' Replaces each character that the platform does not allow in file names with "*".
    ''' </summary>
    Private Function RemoveInvalidFileNameChars(fileName As String) As String
        For Each invalidChar As Char In IO.Path.GetInvalidFileNameChars()
            fileName = fileName.Replace(invalidChar, "*")
        Next
        Return fileName
    End Function
    ''' <summary>
    ''' Wires the partial updates. A customer change refreshes the scheme combo (with the small
    ''' loading panel) and the button. A button click refreshes the icon table (with the large
    ''' panel) and the message console.
    ''' </summary>
    Private Sub LoadAjax()
        _rAjaxManager = DirectCast(Master.FindControl("rAjaxManager"), RadAjaxManager)
        _rAjaxLoadPanel = DirectCast(Master.FindControl("rAjaxLoadPanel"), RadAjaxLoadingPanel)
        _rAjaxLoadPanelSmall = DirectCast(Master.FindControl("rAjaxLoadPanelSmall"), RadAjaxLoadingPanel)

        _rAjaxManager.AjaxSettings.AddAjaxSetting(cmb_customers, cmb_schemes, _rAjaxLoadPanelSmall)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(cmb_customers, btn_get, Nothing)

        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_get, tbl_pdfResults, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_get, div_licenseCalculation_console, Nothing)
    End Sub
    Private Sub LoadObjects()

    End Sub
    ''' <summary>
    ''' Builds the client script for the page. checkInputs requires both combos to have a value and
    ''' then disables the button. appendToCosole adds a colored message at the top of the console.
    ''' removeCalculation posts a hardcopy guid to the handler. A document-ready hook binds the
    ''' remove divs to that call.
    ''' </summary>
    Private Sub LoadJS()
        With New Text.StringBuilder
            Dim nl As String = Environment.NewLine

            '**********make sure we have stuff selected
            .Append(nl & "function checkInputs() {")
            ' The doubled braces in AppendFormat produce literal JavaScript braces. Only {0} is
            ' replaced, here by the combo's client ID.
            .AppendFormat(nl & "  if ($find('{0}').get_value() == '') {{", cmb_customers.ClientID)
            .Append(nl & "            showInfobox('Select a customer for calculation!', 1, 5000);")
            .Append(nl & "            return false;")
            .Append(nl & "        }")
            .AppendFormat(nl & "  if ($find('{0}').get_value() == '') {{", cmb_schemes.ClientID)
            .Append(nl & "            showInfobox('Select a profile for calculation!', 1, 5000);")
            .Append(nl & "            return false;")
            .Append(nl & "        }")
            .AppendFormat(nl & "  $('#{0}').prop('disabled', true);", btn_get.ClientID)
            .Append(nl & "        return true;")
            .Append(nl & "}")

            .Append(nl & "function appendToCosole(html, isWarning) {")
            ' Prepending keeps the newest message at the top, the same order DoCalculation uses on
            ' the server with Controls.AddAt(0). Warnings are shown in red and successes in green.
            .AppendFormat(nl & "  $('#{0}').prepend( $('<div>').html(html).css({{ color:(isWarning)?'red':'green' }}) );", div_licenseCalculation_console.ClientID)
            .Append(nl & "}")
            Dim urlRemoveCalculation As String = ResolveUrl("../../handlers/removeCalculation.ashx")
            Dim errRemoveCalculation As String = "appendToCosole('Handler request error: ' + xhr.statusText, true);"
            ' This fragment is placed into the request data built by jQuery.jQueryAjax and sends
            ' the function's guid argument under the name guid.
            Dim params As String = "guid:guid"
            Dim callback As String
            With New Text.StringBuilder
                ' The callback reads the handler's reply as an integer. A value of 1 fades out and
                ' removes the clicked icon's table cell; any other value logs a red failure
                ' message. It uses the $month and $year values that the click handler sets just
                ' before the call.
                .Append("if (parseInt(data)==1) {")
                .Append("    caller.closest('td').fadeOut('slow', function(){")
                .Append("            $(this).remove();")
                .Append("            appendToCosole('Calculation for month {0}/{1} removed successfuly'.format($month, $year), false);")
                .Append("        });")
                .Append("} else {")
                .Append("    appendToCosole('Could not remove calculation for month {0}/{1}'.format($month, $year), true)")
                .Append("}")
                callback = .ToString
            End With
            .Append(nl & "function removeCalculation(guid, caller) {")
            .Append(jQuery.jQueryAjax(urlRemoveCalculation, Scripts.Ajax.reqType.post, params, callback, errRemoveCalculation, ""))
            .Append(nl & "}")
            .Append(nl & "$(function(){")
            ' The click handler is bound once the DOM is ready. It stores the month and year from
            ' the clicked div's attributes, then passes the guid and the div itself as the caller.
            .AppendFormat(nl & "$('.{0}').click(function(){{", pCss_remove)
            .Append(nl & "        $month = $(this).attr('month');")
            .Append(nl & "        $year = $(this).attr('year');")
            .Append(nl & "        removeCalculation($(this).attr('guid'), $(this));")
            .Append(nl & "    });")
            .Append(nl & "});")

            Scripts.RegisterBlockHeader(.ToString, "js_editor_licensing_licenseCalculation")

            ' The same block is also registered through ScriptManager under the same key, which
            ' also delivers it during asynchronous postbacks.
            ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, "js_editor_licensing_licenseCalculation", .ToString, True)
        End With
    End Sub
    ''' <summary>
    ''' Styles the month grid. tbl_PdfResults is the class that DrawPDFtIcon sets on the table, and
    ''' div_month is the cell box it creates.
    ''' </summary>
    Private Sub LoadCSS()
        Dim css As New Text.StringBuilder
        With css
            .Append(".tbl_header {border-collapse:collapse;}")
            .Append(".tbl_header td {white-space:nowrap; padding-right:16px;}")

            .Append(".tbl_PdfResults {margin-top:24px; border-collapse:collapse; font: bold 12px tahoma}")
            .Append(".tbl_PdfResults td .div_month { border:solid 1px gray; width:64px; padding:8px; margin:0px; position:relative; }")
            .Append(".tbl_PdfResults td .div_month:hover { background:silver; }")
            .Append(".tbl_PdfResults td .div_month a { width:64px; height:100%; }")

            Styles.RegisterStyleBlock(css, "css_editor_licensing_calculation")
        End With
    End Sub

    ''' <summary>
    ''' A control's Init runs before the page's Init, so _initPage is called here to have the
    ''' session and rights in place first. A blank item is inserted at index 0, so with no choice
    ''' made the selected Value is the empty string that DoCalculation checks. AutoPostBack makes a
    ''' new selection refill the scheme combo.
    ''' </summary>
    Protected Sub cmb_customers_Init(sender As Object, e As EventArgs) Handles cmb_customers.Init
        _initPage()
        Dim customers As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCustomers, "", "")
        With cmb_customers
            .Width = WebControls.Unit.Pixel(220)
            .DataSource = customers
            .DataValueField = "GUID"
            .DataTextField = "Company"
            .DataBind()
            .Items.Insert(0, New RadComboBoxItem)
            .AutoPostBack = True
        End With
    End Sub
    ''' <summary>
    ''' Fills the scheme combo with the distinct scheme GUIDs that appear in this customer's request
    ''' history. Only schemes that also appear in the extern scheme definitions file are shown, each
    ''' under its description. A GUID listed under several customers in that file is added once per
    ''' match. A blank item is put first again.
    ''' </summary>
    Protected Sub cmb_customers_SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs) Handles cmb_customers.SelectedIndexChanged
        '********** fill schemes
        Dim customerGUID As String = cmb_customers.SelectedItem.Value

        '********** get schemeGUIDs from requestHistory
        Dim query As New Text.StringBuilder
        ' The customer GUID is escaped with SqlText before it is placed in the quoted literal.
        query.AppendFormat("SELECT DISTINCT(SchemeGUID) FROM {0} WHERE CustomerGUID='{1}'", DBTables.requestHistory, SqlText(customerGUID))
        Dim schemes As ArrayList = SQL2.GetArrayList(query)

        Dim errExtern As Exception = Nothing
        Dim inOutExtern As String = InOut.ReadTextData(System.IO.Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, "extern_scheme_definitions.xml"), errExtern)
        Dim errXml As Exception = Nothing
        ' The XML text read from the app data folder is deserialized into the definitions
        ' structure from its extern_schemes element.
        Dim externSchemes As AutoprovLibs.v2.Structures.ExternSchemesDefinition = HelpersObnorelPublic.Data.XMLtoGeneric(Of AutoprovLibs.v2.Structures.ExternSchemesDefinition)(inOutExtern, "extern_schemes", errXml)

        With cmb_schemes
            .Items.Clear()
            For Each schGUID As String In schemes
                For Each cust As AutoprovLibs.v2.Structures.ExternSchemesDefinition.Customer In externSchemes.Customers
                    Dim externScheme As AutoprovLibs.v2.Structures.ExternSchemesDefinition.Customer.ExternScheme = cust.ExternSchemes.Find(Function(x As AutoprovLibs.v2.Structures.ExternSchemesDefinition.Customer.ExternScheme) x.SchemeGUID = schGUID)
                    If externScheme IsNot Nothing Then
                        cmb_schemes.Items.Add(New RadComboBoxItem(externScheme.Description, schGUID))
                    End If
                Next
            Next
            .Items.Insert(0, New RadComboBoxItem)
        End With
    End Sub
    ''' <summary>
    ''' Calls _initPage for the same reason as the customer combo's Init. Only the blank item is
    ''' added here; the real entries are filled when a customer is selected.
    ''' </summary>
    Protected Sub cmb_schemes_Init(sender As Object, e As EventArgs) Handles cmb_schemes.Init
        _initPage()
        With cmb_schemes
            .Width = WebControls.Unit.Pixel(280)
            .Items.Insert(0, New RadComboBoxItem)
        End With
    End Sub

    ''' <summary>
    ''' Any exception from DoCalculation is thrown again as a new Exception that carries only the
    ''' message.
    ''' </summary>
    Protected Sub btn_get_Click(sender As Object, e As EventArgs) Handles btn_get.Click
        Try
            DoCalculation()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Produces or reuses one PDF hardcopy per month, from the customer and scheme's first request
    ''' up to the end of last month, and draws a clickable icon for each. Months must run in
    ''' ascending order: each calculation reads the rows that the previous month's run moved
    ''' forward. A month that already has a hardcopy is never recalculated.
    ''' </summary>
    Private Sub DoCalculation()
        Dim customerGUID As String = cmb_customers.SelectedItem.Value
        Dim schemeGUID As String = cmb_schemes.SelectedItem.Value
        ' Icons from any earlier click are cleared first, so every run redraws the whole grid.
        tbl_pdfResults.Rows.Clear()

        ' The blank first item of each combo has the empty Value, so these checks catch "nothing
        ' selected".
        If customerGUID = "" Then DialogBox.ShowDialogBox("Select a customer first!", False, 5) : Exit Sub
        If schemeGUID = "" Then DialogBox.ShowDialogBox("Select a profile first!", False, 5) : Exit Sub

        Dim startdate_first_licenseKeyInvoice As DateTime
        Dim wherecriteria As String

        '********** When? (firstcalculation starts)
        wherecriteria = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}' ORDER BY CreatedDate ASC LIMIT 1", SqlText(customerGUID), SqlText(schemeGUID))
        ' ORDER BY ... LIMIT 1 is appended to the where text, so the scalar is the earliest
        ' CreatedDate for the pair.
        startdate_first_licenseKeyInvoice = SQL2.SELECT_SCALAR_FROM_TABLE(DBTables.requestHistory, "CreatedDate", wherecriteria, GetType(DateTime))

        ' The first day of the current month minus one second is the last second of the previous
        ' month. The current, unfinished month is therefore never calculated.
        Dim calculationTill As DateTime = New DateTime(DateAndTime.Today.Year, DateAndTime.Today.Month, 1).AddSeconds(-1) 'till end of last month

        Dim custDsc As RadComboBoxItem = cmb_customers.SelectedItem()
        Dim schDsc As RadComboBoxItem = cmb_schemes.SelectedItem()

        ' A start date in year 1899 is taken as "no history row found", and the run stops with a
        ' message before any month is processed.
        If startdate_first_licenseKeyInvoice.Year = 1899 Then DialogBox.ShowDialogBox("No data found for this customer/profile combination!", False, 5) : Exit Sub

        '********** Gather hardcopies from requestCalculationHardcopy
        Dim lcalcHardcopies As New List(Of Objects.objLicenseRequestCalculationHardcopy)
        wherecriteria = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}'", SqlText(customerGUID), SqlText(schemeGUID))
        ' Only the key, the month and the PDF's length are selected, which avoids loading each
        ' stored PDF blob.
        Dim dialogOdate As String = "GUID, CalculationMonth, LENGTH(PDF) AS DataLength"
        With SQL2.SELECT_FROM_TABLE(DBTables.requestCalculationHardcopy, dialogOdate, "", SQL2.OrderBY.None, wherecriteria, 0)
            For Each dr As DataRow In .Rows
                lcalcHardcopies.Add(New Objects.objLicenseRequestCalculationHardcopy(_guid:=CType(dr.Item("GUID"), String), _calculationMonth:=CType(dr.Item("CalculationMonth"), Date), _dataLength:=CType(dr.Item("DataLength"), String)))
            Next
        End With

        '********** Gather pricing information for this scheme
        Dim calculationPricing As List(Of AutoprovLibs.v2.Structures.LicensePricing) = Queries2.Licensing.GetLicensePricing(schemeGUID)

        '********** calculate for each month
        '********** Do this for all months from our beginning to end
        For calcYear As Integer = startdate_first_licenseKeyInvoice.Year To calculationTill.Year
            ' The first year starts at the month of the first request and every later year starts
            ' at January. The last year ends at calculationTill's month and every earlier year
            ' ends at December. For example, a start in month 11 of year Y and an end in month 2
            ' of Y+1 gives months 11-12 of Y and 1-2 of Y+1. A first request in the current month
            ' gives no months at all.
            Dim calcMonthFrom As Integer = IIf(calcYear = startdate_first_licenseKeyInvoice.Year, startdate_first_licenseKeyInvoice.Month, 1) '********** first year of calculation
            Dim calcMonthTo As Integer = IIf(calcYear = calculationTill.Year, calculationTill.Month, 12) '********** last year of calculation

            '********** for each month we have a pricing
            For calcMonth As Integer = calcMonthFrom To calcMonthTo
                Dim hardcopy As String = "" '********** Do we have an hardcopy saved?
                ' A saved hardcopy for this year and month short-circuits the calculation, and its
                ' GUID is simply reused for the icon.
                Dim objLicenseRequestCalculationHardcopy As Objects.objLicenseRequestCalculationHardcopy = lcalcHardcopies.Find(Function(x As Objects.objLicenseRequestCalculationHardcopy) (x.Year = calcYear And x.Month = calcMonth))
                If objLicenseRequestCalculationHardcopy Is Nothing Then
                    '********** Hardcopy does not exists, do we have a price for this month?
                    Dim lPriceCandidate As AutoprovLibs.v2.Structures.LicensePricing = calculationPricing.Find(Function(x As AutoprovLibs.v2.Structures.LicensePricing) (x.CalculationStart <= New DateTime(calcYear, calcMonth, 1)))
                    If lPriceCandidate Is Nothing Then
                        Dim div As New HtmlGenericControl("div")
                        ' A month without a price gets a console message and no hardcopy, so no
                        ' icon is drawn for it.
                        div.InnerHtml = String.Format("Could not generate calculation for month: {0:00}/{1}. No pricing found this month.", calcMonth, calcYear)
                        div_licenseCalculation_console.Controls.AddAt(0, div)
                    Else
                        Dim unitPrice As Double = lPriceCandidate.UnitPrice
                        '********** Calculate an hardcopy for this month
                        '********** Compute calculation for thisMonth
                        Dim lastMonthCalculations As New List(Of Objects.objLicenseRequestCalculation)
                        Dim forMonth As New DateTime(calcYear, calcMonth, 1)

                        ' Building the month also writes to the database (new, moved and deleted
                        ' calculation rows, plus scheduled updates and cancellations), so it must
                        ' run only once per month.
                        lastMonthCalculations = CalculateThisMonth(customerGUID, schemeGUID, forMonth, unitPrice)

                        ' The lines are sorted by invoice number for the PDF. A starred delta line
                        ' such as "X*" sorts right after its base invoice "X".
                        lastMonthCalculations.Sort(Function(x As Objects.objLicenseRequestCalculation, y As Objects.objLicenseRequestCalculation) (x.InvoiceNumber.CompareTo(y.InvoiceNumber)))

                        ' hardcopy receives the new GUID through HardcopySave's ByRef parameter,
                        ' which triggers drawing the icon below.
                        Queries.HardcopySave(hardcopy, customerGUID, schemeGUID, forMonth, lastMonthCalculations, custDsc, schDsc)
                    End If
                Else
                    hardcopy = objLicenseRequestCalculationHardcopy.GUID
                End If
                If hardcopy > "" Then
                    ' The customer's display text and the scheme's Value are passed as the
                    ' descriptions that end up in the download file name.
                    Rendering.DrawPDFtIcon(tbl_pdfResults, hardcopy, calcYear, calcMonth, cmb_customers.SelectedItem.Text, cmb_schemes.SelectedItem.Value)
                End If
            Next
        Next
        '********** Make sure we have at least 12 columns (for the right with of the icon cell)
        If tbl_pdfResults.Rows.Count > 1 Then
            For i As Integer = tbl_pdfResults.Rows(0).Cells.Count + 1 To 12
                tbl_pdfResults.Rows(0).Cells.AddAt(0, New WebControls.TableCell)
            Next
            For i As Integer = tbl_pdfResults.Rows(tbl_pdfResults.Rows.Count - 1).Cells.Count + 1 To 12
                tbl_pdfResults.Rows(tbl_pdfResults.Rows.Count - 1).Cells.Add(New WebControls.TableCell)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds one month's billable lines in two passes and returns them for the PDF, updating the
    ''' database along the way. The first pass carries last month's lines forward, dropping
    ''' cancelled ones and applying updates. The second pass applies this month's add, cancel and
    ''' update requests in creation order.
    ''' </summary>
    Private Function CalculateThisMonth(ByVal customerGUID As String, ByVal schemeGUID As String, ByVal thisMonth As DateTime, ByVal unitPrice As Double) As List(Of Objects.objLicenseRequestCalculation)
        Dim thisMonthCalculated As New List(Of Objects.objLicenseRequestCalculation)
        Dim lastMonthCalculations As New List(Of Objects.objLicenseRequestCalculation)
        Dim calculationUpdates As New List(Of Objects.objLicenseRequestCalculationUpdates)
        Dim calculationCancellations As New List(Of Objects.objLicenseRequestCalculationCancellations)
        Dim thisMonthHistory As New List(Of Objects.objLicenseRequestHistory)

        GetData(customerGUID, schemeGUID, thisMonth, unitPrice, lastMonthCalculations, calculationUpdates, calculationCancellations, thisMonthHistory)

        For Each item In lastMonthCalculations
            '********** is the last month calculation cancelled?
            Dim lcalcCancellation As Objects.objLicenseRequestCalculationCancellations = calculationCancellations.Find(Function(x As Objects.objLicenseRequestCalculationCancellations) (x.InvoiceNumber = item.InvoiceNumber And x.CustomerNumber = item.CustomerNumber And x.LicenseKey = item.LicenseKey))
            '********** is the last month calculation updated?
            Dim lUpdate As Objects.objLicenseRequestCalculationUpdates = calculationUpdates.Find(Function(x As Objects.objLicenseRequestCalculationUpdates) (x.InvoiceNumber = item.InvoiceNumber And x.CustomerNumber = item.CustomerNumber And x.LicenseKey = item.LicenseKey))

            ' Despite its name, this variable holds the row's GUID, which is the key used by
            ' RemoveCalculation and UpdateCalculation.
            Dim calculationMonth As String = item.GUID
            Dim invoiceNumber As String = item.InvoiceNumber
            Dim customerNumber As String = item.CustomerNumber
            Dim licenseKey As String = item.LicenseKey
            Dim quantity As Integer = item.Quantity
            ' Carried lines are always billed for 30 days. Combined with the /30 in
            ' WriteCalculation, each one costs quantity × unit price for the month.
            Dim calculationDays As Integer = 30

            ' When both a cancellation and an update match the same line, the cancellation wins.
            ' The row is deleted and the line is left out of this month.
            If lcalcCancellation IsNot Nothing Then
                '********** calculation cancelled
                Queries.RemoveCalculation(calculationMonth)
            ElseIf lUpdate IsNot Nothing Then
                '********** calculation updated
                Queries.UpdateCalculation(calculationMonth, unitPrice, lUpdate.Quantity, calculationDays, thisMonth)
                thisMonthCalculated.Add(New Objects.objLicenseRequestCalculation(_guid:="", _invoiceNumber:=invoiceNumber, _customerNumber:=customerNumber, _licenseKey:=licenseKey, _unitPrice:=unitPrice, _quantity:=lUpdate.Quantity, _calculationDays:=calculationDays, _calculationMonth:=thisMonth))
            Else
                '********** calculation the same
                Queries.UpdateCalculation(calculationMonth, unitPrice, quantity, calculationDays, thisMonth)
                thisMonthCalculated.Add(New Objects.objLicenseRequestCalculation(_guid:="", _invoiceNumber:=invoiceNumber, _customerNumber:=customerNumber, _licenseKey:=licenseKey, _unitPrice:=unitPrice, _quantity:=quantity, _calculationDays:=calculationDays, _calculationMonth:=thisMonth))
            End If
        Next


        ' History rows arrive ordered by CreatedDate, so requests from the same month are applied
        ' in the order they were made.
        For Each item In thisMonthHistory
            '********** is this month history cancelled?
            Dim lcalcCancellation As Objects.objLicenseRequestCalculationCancellations = calculationCancellations.Find(Function(x As Objects.objLicenseRequestCalculationCancellations) (x.InvoiceNumber = item.InvoiceNumber And x.CustomerNumber = item.CustomerNumber And x.LicenseKey = item.LicenseKey))
            '********** is this month history updated?
            Dim lUpdate As Objects.objLicenseRequestCalculationUpdates = calculationUpdates.Find(Function(x As Objects.objLicenseRequestCalculationUpdates) (x.InvoiceNumber = item.InvoiceNumber And x.CustomerNumber = item.CustomerNumber And x.LicenseKey = item.LicenseKey))

            Dim invoiceNumber As String = item.InvoiceNumber
            Dim customerNumber As String = item.CustomerNumber
            Dim licenseKey As String = item.LicenseKey
            ' Quantity is held as a String here. It is converted back to a number when passed to
            ' the quantity parameters and in the comparison and subtraction below.
            Dim quantity As String = item.Quantity

            '********** ************* **********
            '********** LicenseAdd.aspx
            '********** ************* **********
            If item.RequestType = HelpersAutoprov.Enums.ServiceRequestType.LicenseAdd Then
                '********** what days is license active?
                Dim calculationDays As Integer = DateTime.DaysInMonth(item.CreatedDate.Year, item.CreatedDate.Month) - item.CreatedDate.Day + 1

                ' The new line is stored under thisMonth, so the next month's run picks it up as a
                ' carried line and bills it a full 30 days.
                Queries.SaveCalculation(customerGUID:=customerGUID, schemeGUID:=schemeGUID, invoiceNumber:=invoiceNumber, customerNumber:=customerNumber, licenseKey:=licenseKey, unitPrice:=unitPrice, quantity:=quantity, calculationDays:=calculationDays, calculationMonth:=thisMonth)
                thisMonthCalculated.Add(New Objects.objLicenseRequestCalculation(_guid:="", _invoiceNumber:=invoiceNumber, _customerNumber:=customerNumber, _licenseKey:=licenseKey, _unitPrice:=unitPrice, _quantity:=quantity, _calculationDays:=calculationDays, _calculationMonth:=thisMonth))

                '********** ************* **********
                '********** LicenseCancel.aspx
                '********** ************* **********
            ElseIf item.RequestType = HelpersAutoprov.Enums.ServiceRequestType.LicenseCancel Then
                ' The cancellation is scheduled for two months ahead. A cancel in month M leaves
                ' the line carried in full through M+1 and deletes it when M+2 is calculated.
                Queries.SaveCalculationCancellation(customerGUID, schemeGUID, invoiceNumber, customerNumber, licenseKey, thisMonth.AddMonths(2))

                '********** ************* **********
                '********** LicenseUpdate.aspx
                '********** ************* **********
            ElseIf item.RequestType = HelpersAutoprov.Enums.ServiceRequestType.LicenseUpdate Then
                '********** get number of licences before change
                Dim beforeChange As Objects.objLicenseRequestCalculation = lastMonthCalculations.Find(Function(x As Objects.objLicenseRequestCalculation) (x.InvoiceNumber = invoiceNumber And x.CustomerNumber = customerNumber And x.LicenseKey = licenseKey))
                '********** delete from calculation, goes into calculation next month

                If quantity < beforeChange.Quantity Then
                    ' A decrease is scheduled two months ahead and adds nothing to this month, so
                    ' the higher quantity is still carried through the next month.
                    Queries.SaveCalculationUpdate(customerGUID, schemeGUID, invoiceNumber, customerNumber, licenseKey, item.Quantity, thisMonth.AddMonths(2))
                Else
                    ' An increase, or an equal quantity, is scheduled for next month. The
                    ' difference is also billed pro rata for the rest of this month. For example,
                    ' 3 rising to 5 on day 21 of a 30-day month gives a line for 2 licenses over
                    ' 10 days. An equal quantity yields a line for 0.
                    Queries.SaveCalculationUpdate(customerGUID, schemeGUID, invoiceNumber, customerNumber, licenseKey, item.Quantity, thisMonth.AddMonths(1))

                    Dim calculationDays As Integer = DateTime.DaysInMonth(item.CreatedDate.Year, item.CreatedDate.Month) - item.CreatedDate.Day + 1
                    quantity -= beforeChange.Quantity
                    ' The "*" suffixes mark the delta line in the PDF. The line is only returned
                    ' for the hardcopy and never saved to requestCalculation.
                    thisMonthCalculated.Add(New Objects.objLicenseRequestCalculation(_guid:="", _invoiceNumber:=invoiceNumber & "*", _customerNumber:=customerNumber & "*", _licenseKey:=licenseKey & "*", _unitPrice:=unitPrice, _quantity:=quantity, _calculationDays:=calculationDays, _calculationMonth:=thisMonth))
                End If
            End If
        Next
        Return thisMonthCalculated
    End Function

    ''' <summary>
    ''' Fills the four lists that the caller passes in empty, appending to them. Stale updates and
    ''' cancellations dated before thisMonth are removed first, so only entries dated exactly
    ''' thisMonth are loaded. It then reads last month's calculation rows, this month's updates and
    ''' cancellations, and this month's history ordered by CreatedDate.
    ''' </summary>
    Private Sub GetData(ByVal customerGUID As String, ByVal schemeGUID As String, ByVal thisMonth As DateTime, ByVal unitPrice As Double, ByRef lastMonthCalculations As List(Of Objects.objLicenseRequestCalculation), ByRef calculationUpdates As List(Of Objects.objLicenseRequestCalculationUpdates), ByRef calculationCancellations As List(Of Objects.objLicenseRequestCalculationCancellations), ByRef thisMonthHistory As List(Of Objects.objLicenseRequestHistory))
        Dim wherecriteria As String

        '********** make sure we did not cancel a license update from this month
        Queries.RemoveCalculationUpdatesAndCancellations(customerGUID:=customerGUID, schemeGUID:=schemeGUID, calculationMonth:=thisMonth)

        '********** Invoices calculated last month
        wherecriteria = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}' AND CalculationMonth='{2}'", SqlText(customerGUID), SqlText(schemeGUID), HelpersObnorelPublic.Common.MySqlDate(thisMonth.AddMonths(-1), False))
        Dim dt_lastMonthInvoices As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCalculation, wherecriteria, "")
        For Each dr As DataRow In dt_lastMonthInvoices.Rows
            lastMonthCalculations.Add(New Objects.objLicenseRequestCalculation(_guid:=CType(dr.Item("GUID"), String), _invoiceNumber:=CType(dr.Item("InvoiceNumber"), String), _customerNumber:=CType(dr.Item("CustomerNumber"), String), _licenseKey:=CType(dr.Item("LicenseKey"), String), _unitPrice:=CType(dr.Item("UnitPrice"), Double), _quantity:=CType(dr.Item("Quantity"), Integer), _calculationDays:=CType(dr.Item("CalculationDays"), Integer), _calculationMonth:=CType(dr.Item("CalculationMonth"), Date)))
        Next

        '********** updated invoices this month
        wherecriteria = String.Format("CustomerGUID='{0}' AND SchemeGUID='{1}' AND CalculationMonth='{2}'", SqlText(customerGUID), SqlText(schemeGUID), HelpersObnorelPublic.Common.MySqlDate(thisMonth, False))
        Dim dt_updates As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCalculationUpdates, wherecriteria, "")
        For Each dr As DataRow In dt_updates.Rows
            calculationUpdates.Add(New Objects.objLicenseRequestCalculationUpdates(_invoiceNumber:=CType(dr.Item("InvoiceNumber"), String), _customerNumber:=CType(dr.Item("CustomerNumber"), String), _licenseKey:=CType(dr.Item("LicenseKey"), String), _quantity:=CType(dr.Item("Quantity"), Integer), _calculationMonth:=CType(dr.Item("CalculationMonth"), Date)))
        Next

        '********** cancelled updates this months
        Dim dt_cancellations As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestCalculationCancellations, wherecriteria, "")
        For Each dr As DataRow In dt_cancellations.Rows
            calculationCancellations.Add(New Objects.objLicenseRequestCalculationCancellations(_invoiceNumber:=CType(dr.Item("InvoiceNumber"), String), _customerNumber:=CType(dr.Item("CustomerNumber"), String), _licenseKey:=CType(dr.Item("LicenseKey"), String), _calculationMonth:=CType(dr.Item("CalculationMonth"), Date)))
        Next

        '********** get all history from this month
        Dim wherestring As New Text.StringBuilder
        wherestring.AppendFormat("CustomerGUID='{0}'", SqlText(customerGUID))
        wherestring.AppendFormat(" AND SchemeGUID='{0}'", SqlText(schemeGUID))
        ' The range runs from the first moment of the month to its last second, thisMonth plus one
        ' month minus one second. BETWEEN includes both ends, so every request created within the
        ' month is taken.
        wherestring.AppendFormat(" AND CreatedDate BETWEEN '{0}' AND '{1}'", HelpersObnorelPublic.Common.MySqlDate(thisMonth, True), HelpersObnorelPublic.Common.MySqlDate(thisMonth.AddMonths(1).AddSeconds(-1), True))
        ' Ascending CreatedDate order is what makes the second pass of CalculateThisMonth apply
        ' requests in the order they happened.
        Dim dt_thisMonthHistory As DataTable = SQL2.SELECT_FROM_TABLE(DBTables.requestHistory, "*", "CreatedDate", SQL2.OrderBY.ASC, wherestring.ToString, 0)
        For Each dr As DataRow In dt_thisMonthHistory.Rows
            thisMonthHistory.Add(New Objects.objLicenseRequestHistory(_invoiceNumber:=CType(dr.Item("InvoiceNumber"), String), _customerNumber:=CType(dr.Item("CustomerNumber"), String), _licenseKey:=CType(dr.Item("LicenseKey"), String), _createdDate:=CType(dr.Item("CreatedDate"), DateTime), _quantity:=CType(dr.Item("Quantity"), Integer), _requestType:=CType(dr.Item("RequestType"), Integer)))
        Next
    End Sub

End Class
