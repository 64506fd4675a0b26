Imports HelpersObnorelPublic
Imports Telerik.Web.UI

Partial Public Class editor_licensing_licenseCalculationTER

    ''' <summary>
    ''' Bills the selected customer's scheme month by month, from the month of its first request up to last
    ''' month. A month that has a hard copy keeps it. Any other month takes its stored calculation rows, or, when
    ''' it has none, is calculated from the month before (MonthCalculation) at the newest price that starts in or
    ''' before it, and its rows are saved; its PDF is then stored as the month's hard copy. Each month with a
    ''' hard copy gets a PDF icon; a month without a price is reported in the console.
    ''' </summary>
    Private Sub DoCalculation()
        tbl_pdfResults.Rows.Clear()
        Dim customerItem As RadComboBoxItem = cmb_customers.SelectedItem
        Dim schemeItem As RadComboBoxItem = cmb_schemes.SelectedItem
        If customerItem Is Nothing OrElse customerItem.Value = "" OrElse schemeItem Is Nothing OrElse schemeItem.Value = "" Then
            WriteConsole("Select a customer and a profile for calculation!")
            Return
        End If
        Dim customerGUID As String = customerItem.Value
        Dim schemeGUID As String = schemeItem.Value

        Dim first As DataTable = SQL2.SELECT_WITH_PARAMS(String.Format("SELECT MIN(CreatedDate) FROM {0} WHERE CustomerGUID=@p0 AND SchemeGUID=@p1", DBTables.requestHistory), customerGUID, schemeGUID)
        If first.Rows.Count = 0 OrElse IsDBNull(first.Rows(0)(0)) Then
            WriteConsole("No data found for this customer/profile combination!")
            Return
        End If
        Dim firstRequest As Date = CDate(first.Rows(0)(0))
        Dim lastMonth As Date = New Date(Today.Year, Today.Month, 1).AddMonths(-1)

        Dim hardCopies As List(Of DBGenerics.HardCopy_NODATA) = DBData.GetHardCopies(customerGUID, schemeGUID)
        Dim pricing As List(Of AutoprovLibs.v2.Structures.LicensePricing) = Queries2.Licensing.GetLicensePricing(schemeGUID)
        Dim licenseKeys As List(Of DBGenerics.LicenseKey) = DBData.GetLicenseKeys(customerGUID, schemeGUID)

        Dim month As Date = New Date(firstRequest.Year, firstRequest.Month, 1)
        Do While month <= lastMonth
            Dim thisMonth As Date = month
            Dim hardCopyGUID As String = ""
            Dim hardCopy As DBGenerics.HardCopy_NODATA = hardCopies.Find(Function(h) h.CalculationMonth.Year = thisMonth.Year AndAlso h.CalculationMonth.Month = thisMonth.Month)
            If hardCopy IsNot Nothing Then
                hardCopyGUID = hardCopy.GUID
            Else
                Dim price As AutoprovLibs.v2.Structures.LicensePricing = pricing.Where(Function(p) p.CalculationStart <= thisMonth).OrderByDescending(Function(p) p.CalculationStart).FirstOrDefault
                If price Is Nothing Then
                    WriteConsole(String.Format("Could not generate calculation for month: {0:00}/{1}. No pricing found this month.", thisMonth.Month, thisMonth.Year))
                Else
                    Dim calculations As List(Of DBGenerics.Calculation) = DBData.GetCalculation(customerGUID, schemeGUID, thisMonth)
                    If calculations.Count = 0 Then
                        calculations = MonthCalculation(customerGUID, schemeGUID, thisMonth, price.UnitPrice, licenseKeys)
                        DBSaves.SaveCalculations(customerGUID, schemeGUID, calculations)
                    End If
                    calculations.Sort(Function(a, b) String.Compare(a.InvoiceNumber, b.InvoiceNumber, StringComparison.Ordinal))
                    Dim data As New DBGenerics.HardCopy_DATA With {.GUID = Common.NewGUID(32), .CustomerGUID = customerGUID, .SchemeGUID = schemeGUID,
                                                                   .CalculationMonth = thisMonth, .PDF = DBSaves.GeneratePDF(thisMonth, calculations, customerItem, schemeItem)}
                    If DBSaves.SaveHardCopy(customerGUID, schemeGUID, data) Then hardCopyGUID = data.GUID
                End If
            End If
            If hardCopyGUID > "" Then Rendering.DrawPDFtIcon(tbl_pdfResults, hardCopyGUID, thisMonth.Year, thisMonth.Month, customerItem.Text, schemeItem.Text)
            month = month.AddMonths(1)
        Loop
    End Sub

    Private Sub WriteConsole(text As String)
        Dim div As New HtmlControls.HtmlGenericControl("div")
        div.InnerText = text
        div_licenseCalculation_console.Controls.AddAt(0, div)
    End Sub

End Class
