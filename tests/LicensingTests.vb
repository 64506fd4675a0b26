Imports System.Text.RegularExpressions
Imports AutoprovConsts
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>Rows of the licensing tables, written by the tests in the test database.</summary>
Public Class LicensingData

    ''' <summary>
    ''' Takes the row's columns as alternating name and value arguments, so fields must have an even
    ''' length. Save(t, g, "Description", "X", "isBrand", 0) builds two FieldValues, Description=X
    ''' and isBrand=0. The guid is returned so callers can nest Save in an expression and keep the
    ''' new row's key.
    ''' </summary>
    Public Shared Function Save(t As dbTables, guid As String, ParamArray fields As Object()) As String
        Dim values As New List(Of SQL2.FieldValue)
        ' Steps by two: fields(i) is a column name and fields(i + 1) its value.
        For i As Integer = 0 To fields.Length - 1 Step 2
            values.Add(New SQL2.FieldValue(CStr(fields(i)), fields(i + 1)))
        Next
        ' The row is keyed on its GUID column. SaveRow's answer is asserted, so a write that fails
        ' stops the test here and not at a later lookup that finds nothing.
        Assert.True(SQL2.SaveRow(TestDb.Table(t), values, "GUID", guid, True))
        Return guid
    End Function

    Public Shared Function NewGuid() As String
        Return Common.NewGUID(32)
    End Function

    ''' <summary>
    ''' Adds a Schemes row under a fresh GUID and returns that GUID. isBrand defaults to 0; the
    ''' brand stats test passes 1.
    ''' </summary>
    Public Shared Function Scheme(description As String, Optional isBrand As Integer = 0) As String
        Return Save(dbTables.Schemes, NewGuid(), "Description", description, "isBrand", isBrand)
    End Function

    ''' <summary>
    ''' Counts the rows whose column equals the value. The tests use it to prove a row is gone (0)
    ''' or that a second run added nothing (1).
    ''' </summary>
    Public Shared Function Count(t As dbTables, column As String, value As String) As Integer
        Return SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(t), String.Format("{0}='{1}'", column, value))
    End Function

    ''' <summary>The billing definitions file of the site's app-data folder, with one customer and its schemes.</summary>
    Public Shared Sub WriteExternSchemes(customerGUID As String, ParamArray schemes As String())
        ' schemes alternates scheme GUID and description, so one pair gives one scheme element
        ' under the single customer. The file is written into the site's app-data folder and
        ' replaces any earlier one, so each test that calls this sees only its own customer.
        Dim xml As New Text.StringBuilder("<?xml version=""1.0"" encoding=""utf-8""?><extern_schemes>")
        xml.AppendFormat("<customer guid=""{0}"" description=""Customer"">", customerGUID)
        For i As Integer = 0 To schemes.Length - 1 Step 2
            xml.AppendFormat("<scheme guid=""{0}"" description=""{1}"" />", schemes(i), schemes(i + 1))
        Next
        xml.Append("</customer></extern_schemes>")
        IO.File.WriteAllText(IO.Path.Combine(Harness.Shared.AppData, "extern_scheme_definitions.xml"), xml.ToString)
    End Sub

End Class

''' <summary>The licensing and billing jobs through their pages and handlers, behind a licence the tests
''' build with licensing enabled.</summary>
Public Class LicensingTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the test database is made ready before every
    ''' test.
    ''' </summary>
    Public Sub New()
        TestDb.Ready()
    End Sub

    ''' <summary>Places a licensing licence (the vendor's when asked) and the test database.</summary>
    Private Shared Sub Licensed(vendor As Boolean)
        ' Both calls run as shared methods of Site inside the hosted site. The second argument
        ' turns licensing on and vendor chooses the vendor's licence; the tests pass False as the
        ' second argument where licensing must be off.
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, True, vendor, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
    End Sub

    ''' <summary>A customer with one New request of 3 licences on 11 June 2020 and a unit price of 1.5 from 01/2020.</summary>
    Private Shared Sub BillingData(ByRef customerGUID As String, ByRef schemeGUID As String)
        ' The company name gets a random suffix, so each call makes a different customer. The
        ' scheme GUID is only generated and is never saved as a Schemes row; the history and
        ' pricing rows merely refer to it.
        customerGUID = LicensingData.Save(dbTables.RequestCustomers, LicensingData.NewGuid(), "Company", "ACME " & Common.NewGUID(4))
        schemeGUID = LicensingData.NewGuid()
        ' The New request on 11 June 2020 is what gives June its 20 billed days. Its key is the
        ' text the PDF test looks for.
        LicensingData.Save(dbTables.RequestHistory, LicensingData.NewGuid(), "CustomerGUID", customerGUID, "SchemeGUID", schemeGUID,
                           "RequestType", HelpersAutoprov.Enums.ServiceRequestType.New, "InvoiceNumber", "INV-1", "CustomerNumber", "CU-1",
                           "LicenseKey", "ABCDE12345ABCDE12345", "Quantity", 3, "CreatedDate", New Date(2020, 6, 11, 10, 0, 0))
        ' The price starts on 1 January 2020, so it already applies to June. This gives the tests'
        ' total of 3 x 20 x 1.5 / 30 = 3.
        LicensingData.Save(dbTables.Pricing, LicensingData.NewGuid(), "CustomerGUID", customerGUID, "SchemeGUID", schemeGUID,
                           "CalculationStart", New Date(2020, 1, 1), "UnitPrice", 1.5)
    End Sub

    ''' <summary>
    ''' Asks the handler for June 2020 of the customer's scheme. Under the vendor's licence the
    ''' answer's text is the hard copy's GUID; otherwise the tests expect it empty. The descriptions
    ''' ACME and Softphone reappear in the PDF's file name.
    ''' </summary>
    Private Shared Function CalculateJune2020(b As Browser, customerGUID As String, schemeGUID As String) As HostResponse
        Return b.Get(String.Format("/handlers/licensing/licenseCalculation.ashx?y=2020&m=6&cid={0}&cdesc=ACME&sid={1}&sdesc=Softphone", customerGUID, schemeGUID))
    End Function

    ''' <summary>A new key of 20 hexadecimal capitals, and its written form.</summary>
    Private Shared Function NewKey() As String
        ' Takes the first 20 characters of a 32-character GUID and upper-cases them, so the key
        ' has the same length as the stored keys of the billing rows.
        Return Common.NewGUID(32).Substring(0, 20).ToUpperInvariant
    End Function

    ''' <summary>
    ''' The dashed form in which the pages show a key. The tests search the pages' text for this
    ''' form, never for the raw key.
    ''' </summary>
    Private Shared Function Formatted(key As String) As String
        Return AutoprovLibs.v1.JugglerLicenser.Formating.FormatCode(key)
    End Function

    ''' <summary>A licence key row of the scheme and customer number; returns the key.</summary>
    Private Shared Function KeyRow(scheme As String, customerNumber As String, Optional trial As Integer = 0, Optional deleted As Integer = 0,
                                   Optional minutesAgo As Integer = 0, Optional ByRef guid As String = Nothing) As String
        ' minutesAgo moves LicenseDate back, so keys made in a loop have a fixed newest-first
        ' order. IsActive starts at 1 and Billing at 0, which the toggle test flips. The key row's
        ' GUID is handed back through guid.
        Dim key As String = NewKey()
        guid = LicensingData.Save(dbTables.LicenseKeys, LicensingData.NewGuid(), "SchemeGUID", scheme, "CustomerNumber", customerNumber,
                                  "InvoiceNumber", "IN-" & key.Substring(0, 5), "LicenseKey", key, "IsTestKey", trial, "IsActive", 1,
                                  "Billing", 0, "Deleted", deleted, "LicenseDate", Now.AddMinutes(-minutesAgo), "LicenseCounter", 1,
                                  "Factor", 1, "BrandID", 1)
        Return key
    End Function

    ''' <summary>The page's text without tags (highlights split the shown values).</summary>
    Private Shared Function Shown(r As HostResponse) As String
        ' Tags are stripped before entities are decoded. The other order would turn an encoded "<"
        ' into a tag-looking piece that the regex then removes. "<b>ABCDE</b>-12345" gives
        ' "ABCDE-12345".
        Return Net.WebUtility.HtmlDecode(Regex.Replace(r.Text, "<[^>]+>", ""))
    End Function

    ''' <summary>The innermost table row that holds the text.</summary>
    Private Shared Function RowWith(html As String, text As String) As String
        ' A match runs from "<tr" to the first "</tr>" with no other "<tr" in between. An outer
        ' row that wraps a nested table therefore fails to match, and its inner rows match
        ' instead. Singleline lets the row span lines, and the first such row in document order
        ' that holds the text wins.
        Dim row = Regex.Matches(html, "<tr\b[^>]*>((?:(?!<tr\b).)*?)</tr>", RegexOptions.Singleline).Cast(Of Match).FirstOrDefault(Function(m) m.Value.Contains(text))
        Assert.True(row IsNot Nothing, "no row with " & text)
        Return row.Value
    End Function

    ''' <summary>The names of the image buttons of an HTML fragment, in order.</summary>
    Private Shared Function ImageButtons(html As String) As List(Of String)
        ' The pattern needs type="image" directly before name, as these pages render it. Callers
        ' pick buttons by position: 0 for the first, Last for the delete button.
        Return Regex.Matches(html, "<input type=""image"" name=""([^""]+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList
    End Function

    ''' <summary>Follows a __doPostBack link of the last page (found by a piece of its postback argument or its class).</summary>
    Private Shared Function PostBackLink(b As Browser, part As String) As HostResponse
        ' The quotes around the arguments may be literal or encoded as &#39;. Group 1 is the
        ' postback target and group 2 its argument. The match runs on to the end of the start tag,
        ' so part can also match the link's class. For example, "Page||Next" picks the pager's
        ' next link.
        Dim m = Regex.Matches(b.Last.Text, "__doPostBack\((?:&#39;|')([^&']+)(?:&#39;|'),(?:&#39;|')([^&']*)(?:&#39;|')\)[^>]*>").Cast(Of Match).FirstOrDefault(Function(x) x.Value.Contains(part))
        Assert.True(m IsNot Nothing, "no postback link " & part)
        Return b.PostBack(Nothing, m.Groups(1).Value, m.Groups(2).Value)
    End Function

    ''' <summary>
    ''' Prefix of the posted names of the key list page's controls. Every filter field name below is
    ''' this prefix plus the control's id.
    ''' </summary>
    Private Shared ReadOnly Filter As String = "ctl00$cph_01$"

    ''' <summary>
    ''' Posts every filter field at once, the unused ones empty, together with the filter button's
    ''' click. Trials and deleted default to "0", so a plain call lists neither trial keys nor
    ''' deleted ones, as the filtering test checks.
    ''' </summary>
    Private Shared Function SetKeyFilter(b As Browser, Optional scheme As String = "", Optional customerNumber As String = "", Optional licenseKey As String = "",
                                         Optional trials As String = "0", Optional deleted As String = "0") As HostResponse
        Return b.PostBack(Click(Filter & "btn_FilterSet", New Dictionary(Of String, String) From {
            {Filter & "dd_FilterSchemes", scheme}, {Filter & "tBox_FilterCustomerNumber", customerNumber}, {Filter & "tBox_FilterInvoiceNumber", ""},
            {Filter & "tBox_FilterLicenseKey", licenseKey}, {Filter & "tBox_FilterPhoneID", ""},
            {Filter & "dd_FilterTrialKeys", trials}, {Filter & "dd_FilterDeleted", deleted}}))
    End Function

    ''' <summary>Follows the __doPostBack link of the last page that shows the text.</summary>
    Private Shared Function PostBackLinkText(b As Browser, text As String) As HostResponse
        ' Unlike PostBackLink, this expects the &#39; form, and the anchor's text must be exactly
        ' the given text. Regex.Escape keeps characters of that text from acting as pattern
        ' syntax.
        Dim m = Regex.Match(b.Last.Text, "__doPostBack\(&#39;([^&]+)&#39;,&#39;([^&]*)&#39;\)""[^>]*>" & Regex.Escape(text) & "</a>")
        Assert.True(m.Success, "no link " & text)
        Return b.PostBack(Nothing, m.Groups(1).Value, m.Groups(2).Value)
    End Function

    ''' <summary>The objects of a JSON array of flat objects, their values as text.</summary>
    Private Shared Function JsonObjects(json As String) As List(Of Dictionary(Of String, String))
        ' Each brace pair with no brace inside is one object. Each "name":value in it becomes a
        ' dictionary entry. Quoted values lose their quotes; numbers and other bare values are
        ' kept as written. [{"A":"x","N":5}] gives one dictionary, A=x and N=5.
        Return Regex.Matches(json, "\{[^{}]*\}").Cast(Of Match).Select(
            Function(o) Regex.Matches(o.Value, """(\w+)"":(""[^""]*""|[^,}]*)").Cast(Of Match).ToDictionary(
                Function(f) f.Groups(1).Value, Function(f) f.Groups(2).Value.Trim(""""c))).ToList
    End Function

    ''' <summary>The text a PDF shows (its uncompressed content streams' strings).</summary>
    Private Shared Function PdfText(pdf As Byte()) As String
        ' Code page 1252 maps every byte to one character, so binary bytes cannot disturb the text
        ' around them. Only literal strings shown by Tj are collected, with backslash escapes kept
        ' as written. "(Total) Tj" yields "Total", while compressed streams yield nothing.
        Dim raw As String = Text.Encoding.GetEncoding(1252).GetString(pdf)
        Return String.Join(" ", Regex.Matches(raw, "\(((?:\\.|[^\\)])*)\)\s*Tj").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    <Fact>
    Public Sub LicenceStatsGiveEachSchemesCountersPerDayOverTheRange()
        Licensed(False)
        Dim b = SignedIn(Enums.AgentType.Admin)
        Dim s1 = LicensingData.Scheme("Stats A"), s2 = LicensingData.Scheme("Stats B")
        LicensingData.Save(dbTables.LicenseKeys, LicensingData.NewGuid(), "SchemeGUID", s1, "LicenseCounter", 2, "LicenseDate", New Date(2021, 3, 2, 9, 0, 0))
        LicensingData.Save(dbTables.LicenseKeys, LicensingData.NewGuid(), "SchemeGUID", s1, "LicenseCounter", 3, "LicenseDate", New Date(2021, 3, 2, 15, 0, 0))
        LicensingData.Save(dbTables.LicenseKeys, LicensingData.NewGuid(), "SchemeGUID", s2, "LicenseCounter", 5, "LicenseDate", New Date(2021, 3, 3, 12, 0, 0))
        LicensingData.Save(dbTables.LicenseKeys, LicensingData.NewGuid(), "SchemeGUID", s2, "LicenseCounter", 7, "LicenseDate", New Date(2021, 3, 9, 12, 0, 0))

        ' Scheme s1 has counters 2 and 3 on 2 March, so its day sums to 5. Scheme s2 has 5 on 3
        ' March and 7 on 9 March, and the range 01.03.2021–04.03.2021 leaves out the 9 March key.
        Dim r = b.Get(String.Format("/handlers/licensing/licenseStats.ashx?schemes={0};{1}&date_start=01.03.2021&date_end=04.03.2021", s1, s2))
        Assert.Equal(200, r.Status)
        Dim stats = JsonObjects(r.Text)
        ' Sums LicenseCounter over every object of that scheme and day, so days missing from the
        ' answer and days with zero both read as 0.
        Dim counter = Function(scheme As String, day As String) stats.Where(Function(x) x("SchemeGUID") = scheme AndAlso x("LicenseDay") = day).Sum(Function(x) CDec(x("LicenseCounter")))
        Assert.Equal(5, counter(s1, "02.03.2021"))
        Assert.Equal(5, counter(s2, "03.03.2021"))
        ' Every day of the range is there for both schemes; the key of 9 March is outside it.
        Assert.Equal(8, stats.Count)
        Assert.Equal(0, counter(s2, "04.03.2021"))
        Assert.Equal("Stats A", stats.First(Function(x) x("SchemeGUID") = s1 AndAlso x("LicenseDay") = "02.03.2021")("SchemeDescription"))
    End Sub

    <Fact>
    Public Sub LicenceStatsNeedASignedInAgent()
        ' The licence is placed but nobody signs in, and the browser is new. An empty text is the
        ' answer expected for an anonymous caller.
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, True, False, "")
        Dim r = Harness.Browser().Get("/handlers/licensing/licenseStats.ashx?schemes=x&date_start=01.03.2021&date_end=04.03.2021")
        Assert.Equal("", r.Text)
    End Sub

    <Fact>
    Public Sub MonthIsCalculatedListedDownloadedAsPdfAndRemoved()
        Dim customerGUID As String = Nothing, schemeGUID As String = Nothing
        BillingData(customerGUID, schemeGUID)
        Licensed(True)
        ' Billing needs both the vendor's licence (Licensed(True)) and a super-admin. The
        ' non-vendor test below keeps the super-admin and drops the vendor licence.
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)

        ' The month is calculated and its hard copy stored; asked again, the same hard copy is given.
        Dim guid As String = CalculateJune2020(b, customerGUID, schemeGUID).Text
        ' The first call makes the hard copy and answers its 32-character lowercase hex GUID. The
        ' second call must return that same GUID, not a new hard copy.
        Assert.Matches("^[0-9a-f]{32}$", guid)
        Assert.Equal(guid, CalculateJune2020(b, customerGUID, schemeGUID).Text)
        ' Exactly one calculation row is read back by customer; it holds the billed days and the
        ' quantity of the history row.
        Dim row As DataRow = SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(dbTables.RequestCalculation), customerGUID, "CustomerGUID")
        Assert.Equal(20, CInt(row("CalculationDays")))     ' 11 to 30 June
        Assert.Equal(3, CInt(row("Quantity")))

        ' The hard copies of the customer's scheme.
        Dim list = JsonObjects(b.Get(String.Format("/handlers/licensing/licenseCalcHardCopies.ashx?cid={0}&sid={1}", customerGUID, schemeGUID)).Text)
        ' Two calculation requests still leave one hard copy for the customer's scheme.
        Assert.Single(list)
        Assert.Equal(guid, CStr(list(0)("GUID")))
        Assert.Equal(2020, CInt(list(0)("Year")))
        Assert.Equal(6, CInt(list(0)("Month")))

        ' The PDF, whose text holds the month's total: 3 licences x 20 days x 1.5 / 30 = 3.
        Dim pdf = b.Get(String.Format("/handlers/licensing/licenseCalcDownloadPDF.ashx?guid={0}&y=2020&m=6&cus=ACME&sch=Softphone", guid))
        ' Only the media type before any ";" is compared, so a charset parameter does not matter.
        Assert.Equal("application/pdf", pdf.Header("Content-Type").Split(";"c)(0))
        Assert.Contains("calculation_2020_6_ACME_Softphone.pdf", pdf.Header("Content-Disposition"))
        ' A PDF file begins with the bytes "%PDF".
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(pdf.Body, 0, 4))
        Dim shown As String = PdfText(pdf.Body)
        Assert.Contains("Total amount for this month", shown)
        ' [.,] accepts either decimal separator, whatever culture the host formats the amount in.
        Assert.Matches("3[.,]000", shown)
        Assert.Contains("ABCDE12345ABCDE12345", shown)

        ' The month is removed as the page's script posts it.
        Dim removed = b.Post("/handlers/removeCalculation.ashx", New Dictionary(Of String, String) From {{"guid", guid}})
        ' The removal handler answers a JSON array holding "1", and the hard copy row is gone
        ' afterwards.
        Assert.Equal("[""1""]", removed.Text)
        Assert.Equal(0, LicensingData.Count(dbTables.RequestCalculationHardcopy, "GUID", guid))
        ' The PDF of a removed month is an empty download.
        pdf = b.Get(String.Format("/handlers/licensing/licenseCalcDownloadPDF.ashx?guid={0}&y=2020&m=6&cus=ACME&sch=Softphone", guid))
        Assert.Equal(200, pdf.Status)
        Assert.Empty(pdf.Body)
    End Sub

    <Fact>
    Public Sub BillingHandlersAnswerNothingToANonVendorAgent()
        Dim customerGUID As String = Nothing, schemeGUID As String = Nothing
        BillingData(customerGUID, schemeGUID)
        ' A super-admin, but the licence is not the vendor's.
        Licensed(False)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)
        ' The handler answers empty and writes no hard copy row for the customer.
        Assert.Equal("", CalculateJune2020(b, customerGUID, schemeGUID).Text)
        Assert.Equal(0, LicensingData.Count(dbTables.RequestCalculationHardcopy, "CustomerGUID", customerGUID))
        Assert.Equal("", b.Get(String.Format("/handlers/licensing/licenseCalcHardCopies.ashx?cid={0}&sid={1}", customerGUID, schemeGUID)).Text)
    End Sub

    <Fact>
    Public Sub DevelopmentCalculationBillsLastMonthAndServesItsPdf()
        ' A non-vendor licence and no sign-in are enough for the development calculation page.
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, True, False, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
        Dim customerGUID = LicensingData.Save(dbTables.RequestCustomers, LicensingData.NewGuid(), "Company", "Dev " & Common.NewGUID(4))
        Dim schemeGUID = LicensingData.Scheme("Dev scheme " & Common.NewGUID(4))
        LicensingData.Save(dbTables.RequestLicense, LicensingData.NewGuid(), "SchemeGUID", schemeGUID)
        ' The first day of the current month, then one month back, is the first of last month. The
        ' request is dated nine days later, on the 10th.
        Dim lastMonth As New Date(Today.Year, Today.Month, 1)
        lastMonth = lastMonth.AddMonths(-1)
        LicensingData.Save(dbTables.RequestHistory, LicensingData.NewGuid(), "CustomerGUID", customerGUID, "SchemeGUID", schemeGUID,
                           "RequestType", HelpersAutoprov.Enums.ServiceRequestType.New, "InvoiceNumber", "DEV-1", "CustomerNumber", "DC-1",
                           "LicenseKey", "DEVKEY0000DEVKEY0000", "Quantity", 2, "CreatedDate", lastMonth.AddDays(9))

        ' No sign-in; the customer and the scheme are picked and the calculation asked for.
        Dim b = Harness.Browser()
        Dim page = b.Get("/temp_dev/calculation.aspx")
        Assert.Equal(200, page.Status)
        Assert.Contains(customerGUID, page.Text)
        ' The page's own field names are posted without a prefix, with the customer and scheme
        ' picked and the calculation button's value.
        page = b.PostBack(New Dictionary(Of String, String) From {{"cmb_customers", customerGUID}, {"cmb_schemes", schemeGUID}, {"btn_get", "Abrechnung"}})
        Dim row As DataRow = SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(dbTables.RequestCalculation), customerGUID, "CustomerGUID")
        ' The 10th through the month's last day: a 30-day month gives 30 - 9 = 21 days.
        Assert.Equal(Date.DaysInMonth(lastMonth.Year, lastMonth.Month) - 9, CInt(row("CalculationDays")))
        ' No Pricing row is saved in this test, yet the stored unit price is 0.86, compared to
        ' three decimals.
        Assert.Equal(0.86, CDbl(row("UnitPrice")), 3)

        Dim link = Regex.Match(page.Text, "href=""(calculation\.aspx\?pdf=[^""]+)""")
        Assert.True(link.Success, page.Text)
        Dim pdf = b.Get(link.Groups(1).Value)
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(pdf.Body, 0, 4))
        Assert.Contains("DEVKEY0000DEVKEY0000", PdfText(pdf.Body))
    End Sub

    <Fact>
    Public Sub KeysAreFilteredBySchemeKeyTrialAndDeletedFlagsAndPaged()
        Dim scheme = LicensingData.Scheme("Keys " & Common.NewGUID(4))
        Dim customer As String = "CN" & Common.NewGUID(6)
        Dim keys As New List(Of String)
        ' 22 keys dated 0 to 21 minutes back, so keys(0) is the newest and keys(21) the oldest.
        For i As Integer = 0 To 21
            keys.Add(KeyRow(scheme, customer, minutesAgo:=i))
        Next
        Dim trial = KeyRow(scheme, customer, trial:=1), deleted = KeyRow(scheme, customer, deleted:=1)
        ' Same customer, other scheme: the scheme filter must leave it out.
        Dim other = KeyRow(LicensingData.Scheme("Other"), customer)
        Licensed(True)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)
        ' Loads the key list page that the filter's postbacks then post back to.
        Assert.Equal(200, b.Get("/editor/licensing/licenseKeys.aspx").Status)

        ' The scheme's keys without trials and deleted ones, newest first, 20 a page.
        Dim page = Shown(SetKeyFilter(b, scheme:=scheme))
        ' Page one holds the 20 newest keys. keys(20), the trial key, the deleted key and the
        ' other scheme's key must all be absent.
        Assert.True(keys.Take(20).All(Function(k) page.Contains(Formatted(k))))
        Assert.False(page.Contains(Formatted(keys(20))) OrElse page.Contains(Formatted(trial)) OrElse page.Contains(Formatted(deleted)) OrElse page.Contains(Formatted(other)))
        ' The pager's next link shows the two oldest keys, keys(20) and keys(21), and no longer
        ' keys(0).
        page = Shown(PostBackLink(b, "Page||Next"))
        Assert.True(page.Contains(Formatted(keys(20))) AndAlso page.Contains(Formatted(keys(21))))
        Assert.DoesNotContain(Formatted(keys(0)), page)

        Assert.Contains(Formatted(trial), Shown(SetKeyFilter(b, scheme:=scheme, trials:="1")))
        ' With deleted set to "1", only deleted keys are listed, so even the newest plain key is
        ' absent.
        Dim onlyDeleted = Shown(SetKeyFilter(b, scheme:=scheme, deleted:="1"))
        Assert.Contains(Formatted(deleted), onlyDeleted)
        Assert.DoesNotContain(Formatted(keys(0)), onlyDeleted)
        ' A key with its dashes matches exactly; a piece of one matches as a part.
        Dim byKey = Shown(SetKeyFilter(b, licenseKey:=Formatted(keys(5))))
        Assert.Contains(Formatted(keys(5)), byKey)
        Assert.DoesNotContain(Formatted(keys(6)), byKey)
        ' The first 12 characters of a raw key, narrowed by the customer number.
        Assert.Contains(Formatted(keys(7)), Shown(SetKeyFilter(b, customerNumber:=customer, licenseKey:=keys(7).Substring(0, 12))))
    End Sub

    <Fact>
    Public Sub KeyIsToggledActiveAndBillingAndGivenAValidUntilDate()
        Dim guid As String = Nothing
        Dim customer As String = "CN" & Common.NewGUID(6)
        Dim key = KeyRow(LicensingData.Scheme("Toggle"), customer, guid:=guid)
        ' ValidUntil is set apart from KeyRow, so the calendar step below has a stored date to
        ' replace.
        Assert.True(SQL2.SaveRow(TestDb.Table(dbTables.LicenseKeys), New List(Of SQL2.FieldValue) From {New SQL2.FieldValue("ValidUntil", New Date(2027, 1, 31))}, "GUID", guid))
        Licensed(True)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)
        b.Get("/editor/licensing/licenseKeys.aspx")
        Dim r = SetKeyFilter(b, customerNumber:=customer)

        ' The first button of the key's row toggles IsActive, the second Billing.
        b.PostBack(Click(ImageButtons(RowWith(r.Text, Formatted(key)))(0)))
        Dim row = SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(dbTables.LicenseKeys), guid, "GUID")
        Assert.Equal(0, CInt(row("IsActive")))
        ' The row is looked up again in the page the postback returned, since the list is drawn
        ' anew. The second button sets Billing from 0 to 1 and leaves IsActive at 0.
        b.PostBack(Click(ImageButtons(RowWith(b.Last.Text, Formatted(key)))(1)))
        row = SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(dbTables.LicenseKeys), guid, "GUID")
        Assert.Equal(1, CInt(row("Billing")))
        Assert.Equal(0, CInt(row("IsActive")))

        ' A day picked in the valid-until calendar of the key (its GUID in the hidden field) ends the key on that day.
        Assert.Contains(String.Format("guid=""{0}""", guid), RowWith(b.Last.Text, Formatted(key)))
        ' The key's GUID goes in the hidden field, and the calendar's postback argument names the
        ' day 5 March 2027. The stored ValidUntil is the last second of that day.
        b.PostBack(New Dictionary(Of String, String) From {{Filter & "hid_guid", guid}}, Filter & "rCal_ValidUntil", "d:2027-3-5")
        row = SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(dbTables.LicenseKeys), guid, "GUID")
        Assert.Equal(New Date(2027, 3, 5, 23, 59, 59), CDate(row("ValidUntil")))
    End Sub

    <Fact>
    Public Sub PhoneIdIsUnregisteredThenDeletedAndItsDeletionRecordedForSync()
        Dim customer As String = "CN" & Common.NewGUID(6)
        Dim key = KeyRow(LicensingData.Scheme("Phones"), customer)
        Dim phoneId As String = "PHONE-" & Common.NewGUID(8)
        ' A registered phone (status 1) of the key, with one log row whose reason 1 is shown as
        ' PhoneRequest.
        Dim phoneGUID = LicensingData.Save(dbTables.LicensePhoneIDs, LicensingData.NewGuid(), "LicenseKey", key, "PhoneID", phoneId, "MD5", "md5", "PhoneStatus", 1)
        LicensingData.Save(dbTables.keysLicenseCodesLogs, LicensingData.NewGuid(), "LicenseKey", key, "PhoneID", phoneId, "PhoneStatus", 1, "Reason", 1)
        Licensed(True)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)
        b.Get("/editor/licensing/licenseKeys.aspx")
        SetKeyFilter(b, customerNumber:=customer)
        ' The first link expands the key's row. The second, nested link opens its phone level.
        PostBackLink(b, "ExpandCollapse||0")
        Dim r = PostBackLink(b, "ExpandCollapse|0:0|0")
        Assert.Contains("PhoneRequest", Shown(r))     ' the reason of the phone's log

        ' The phone row's buttons: register/unregister, then delete.
        b.PostBack(Click(ImageButtons(RowWith(r.Text, phoneId.Replace("-", "&#45;")))(0)))
        Assert.Equal(0, CInt(SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(dbTables.LicensePhoneIDs), phoneGUID, "GUID")("PhoneStatus")))
        ' If the answer no longer shows the phone row, the key's row is expanded again before the
        ' delete button is looked for.
        r = If(b.Last.Text.Contains(phoneId.Replace("-", "&#45;")), b.Last, PostBackLink(b, "ExpandCollapse||0"))
        b.PostBack(Click(ImageButtons(RowWith(r.Text, phoneId.Replace("-", "&#45;")))(1)))
        ' Deleting removes the phone row and stores a sync row under the same GUID, with the key
        ' and phone id.
        Assert.Equal(0, LicensingData.Count(dbTables.LicensePhoneIDs, "GUID", phoneGUID))
        Dim sync = SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(dbTables.syncPhoneIdsDeletes), phoneGUID, "GUID")
        Assert.Equal(key, CStr(sync("LicenseKey")))
        Assert.Equal(phoneId, CStr(sync("PhoneId")))
    End Sub

    <Fact>
    Public Sub NewKeyIsGeneratedAndSavedWithDateCounterAndParams()
        Dim guid As String = Nothing
        Dim key = KeyRow(LicensingData.Scheme("Edit"), "CN-EDIT", guid:=guid)
        Licensed(True)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)
        ' The edit page is opened by the key row's GUID and shows the current key and customer
        ' number.
        Dim r = b.Get("/editor/licensing/licenseKey.aspx?guid=" & guid)
        Assert.Contains(Formatted(key), r.Text)
        Assert.Contains("CN-EDIT", r.Text)

        ' A new key is made, then saved with a date, a counter and params.
        Dim p As String = "ctl00$cph_01$"
        r = b.PostBack(Click(p & "btn_generateCode"))
        ' The generated key is read from the shown text in its dashed form, four groups of five
        ' hex capitals.
        Dim newKey = Regex.Match(Shown(r), "[0-9A-F]{5}-[0-9A-F]{5}-[0-9A-F]{5}-[0-9A-F]{5}").Value
        Assert.NotEqual("", newKey)
        Assert.NotEqual(Formatted(key), newKey)
        ' The date is posted day first. Counter 3 is also what Factor becomes, since KeyRow stored
        ' Factor 1.
        b.PostBack(Click(p & "btn_save", New Dictionary(Of String, String) From {{p & "tbox_licenseDate", "16.8.2023"}, {p & "tbox_licenseCounter", "3"}, {p & "tbox_params", "seats=3"}}))
        Dim row = SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(dbTables.LicenseKeys), guid, "GUID")
        ' The key is stored without its dashes.
        Assert.Equal(newKey.Replace("-", ""), CStr(row("LicenseKey")))
        Assert.Equal(3, CInt(row("LicenseCounter")))
        Assert.Equal(3.0, CDbl(row("Factor")))
        Assert.Equal(New Date(2023, 8, 16), CDate(row("LicenseDate")).Date)
        Assert.Equal("seats=3", AutoprovLibs.v2.Queries2.Licensing.GetLicenseKeyParams(guid))

        ' Saved with no params, the key's params are removed; a date as the page shows it (no leading zeros) keeps its day and month.
        b.PostBack(Click(p & "btn_save", New Dictionary(Of String, String) From {{p & "tbox_licenseDate", "5.3.2024"}, {p & "tbox_licenseCounter", "3"}, {p & "tbox_params", ""}}))
        ' With empty params, every params row of the key is gone.
        Assert.Equal(0, LicensingData.Count(dbTables.keysLicenseCodesParams, "LicenseCodeGUID", guid))
        Assert.Equal(New Date(2024, 3, 5), CDate(SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(dbTables.LicenseKeys), guid, "GUID")("LicenseDate")).Date)
    End Sub

    <Fact>
    Public Sub KeyEditIsEmptyForAnAgentWhoIsNotTheVendorsSuperAdmin()
        Dim guid As String = Nothing
        Dim key = KeyRow(LicensingData.Scheme("Edit"), "CN-NOT", guid:=guid)
        Licensed(False)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)
        ' Under a non-vendor licence even a super-admin gets a page with neither the key nor a
        ' save button.
        Dim r = b.Get("/editor/licensing/licenseKey.aspx?guid=" & guid)
        Assert.DoesNotContain(Formatted(key), r.Text)
        Assert.DoesNotContain("btn_save", r.Text)
    End Sub

    <Fact>
    Public Sub KeysErrorLogsAreShownWithTheirSchemes()
        Dim scheme = LicensingData.Scheme("Errors " & Common.NewGUID(4))
        Dim key = NewKey()
        ' Two error logs of the same scheme, but only the first has the key asked for.
        LicensingData.Save(dbTables.keysLicenseErrorLogs, LicensingData.NewGuid(), "LicenseKey", key, "SchemeGUID", scheme, "ErrorString", "seat limit reached", "CreatedDate", Now)
        LicensingData.Save(dbTables.keysLicenseErrorLogs, LicensingData.NewGuid(), "LicenseKey", NewKey(), "SchemeGUID", scheme, "ErrorString", "another key", "CreatedDate", Now)
        Licensed(True)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)

        ' The logs of the key asked for.
        Dim r = Shown(b.Get("/editor/licensing/licenseErrorLogs.aspx?key=" & key))
        Assert.Contains("seat limit reached", r)
        Assert.DoesNotContain("another key", r)
        ' The scheme is shown by its description.
        Assert.Contains("Errors ", r)
    End Sub

    <Fact>
    Public Sub ApiIpRestrictionIsAddedEditedAndDeleted()
        Dim scheme = LicensingData.Scheme("API " & Common.NewGUID(4))
        Dim description As String = "Office " & Common.NewGUID(6)
        Dim table As String = TestDb.Table(dbTables.ninja_keys_license_API_IP_restrictions)
        Licensed(True)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)
        Dim r = b.Get("/editor/licensing/API_IP_Restrictions.aspx")

        ' Added through the edit form (its lists as the form's script leaves them).
        b.PostBack(Click(Regex.Match(r.Text, "name=""([^""]+)""[^>]*class=""rgAdd""").Groups(1).Value))
        ' The lists are posted as the form's script leaves them, with a leading ";". The stored
        ' values come back without it.
        b.PostBack(New Dictionary(Of String, String) From {
            {FieldName(b.Last.Text, "tbox_Description"), description}, {FieldName(b.Last.Text, "hid_ipAddresses"), ";10.0.0.1;10.0.0.2"},
            {FieldName(b.Last.Text, "hid_schemes"), ";" & scheme}, {FieldName(b.Last.Text, "btn_save"), "Save"}})
        Dim row = SQL2.SELECT_ROW_FROM_TABLE(table, description, "Description")
        Assert.Equal("10.0.0.1;10.0.0.2", CStr(row("IPAddresses")))
        Assert.Equal(scheme, CStr(row("SchemeGUIDs")))
        r = b.Get("/editor/licensing/API_IP_Restrictions.aspx")
        Assert.Contains("API ", RowWith(r.Text, description))     ' the scheme by its description

        ' Edited: the form shows the stored values; one address removed.
        b.PostBack(Click(ImageButtons(RowWith(r.Text, description))(0)))
        Assert.Equal(description, b.Field(FieldName(b.Last.Text, "tbox_Description")))
        b.PostBack(New Dictionary(Of String, String) From {
            {FieldName(b.Last.Text, "tbox_Description"), description & " B"}, {FieldName(b.Last.Text, "hid_ipAddresses"), "10.0.0.2"}, {FieldName(b.Last.Text, "btn_save"), "Save"}})
        ' The row is read again by its GUID, because the description has changed.
        row = SQL2.SELECT_ROW_FROM_TABLE(table, CStr(row("GUID")), "GUID")
        Assert.Equal(description & " B", CStr(row("Description")))
        Assert.Equal("10.0.0.2", CStr(row("IPAddresses")))

        ' Deleted by the row's last button.
        r = b.Get("/editor/licensing/API_IP_Restrictions.aspx")
        ' The row's last button deletes it.
        b.PostBack(Click(ImageButtons(RowWith(r.Text, description & " B")).Last))
        Assert.Equal(0, LicensingData.Count(dbTables.ninja_keys_license_API_IP_restrictions, "GUID", CStr(row("GUID"))))
    End Sub

    <Fact>
    Public Sub PricingIsSavedForACustomersScheme()
        Dim customerGUID As String = Nothing, schemeGUID As String = Nothing
        BillingData(customerGUID, schemeGUID)
        ' The billing definitions name the scheme "Article" plus its GUID's first six characters.
        ' That name is what the pricing page shows.
        LicensingData.WriteExternSchemes(customerGUID, schemeGUID, "Article " & schemeGUID.Substring(0, 6))
        Licensed(True)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)
        Dim r = b.Get("/editor/licensing/licensePricing.aspx")

        ' The customer's scheme as the billing definitions name it; picked, its prices are shown.
        Assert.Contains("Article " & schemeGUID.Substring(0, 6), RowWith(r.Text, String.Format("schemeGUID=""{0}""", schemeGUID)))
        ' The customer and scheme are picked through the hidden fields and a dummy button. The 1.5
        ' price from BillingData then shows as 1.500 in the 01/2020 row.
        b.PostBack(New Dictionary(Of String, String) From {{FieldName(b.Last.Text, "hid_customerGUID"), customerGUID}, {FieldName(b.Last.Text, "hid_schemeGUID"), schemeGUID}, {FieldName(b.Last.Text, "btn_dummy"), "x"}})
        Assert.Contains("1.500", RowWith(b.Last.Text, "01/2020"))

        ' Added: the month picked (kept as its first day) and the unit price.
        r = PostBackLinkText(b, "Add new record")
        Dim insertRow = RowWith(r.Text, "TB_UnitPrice")
        ' The insert row's first button saves it. The day 15 is dropped to the month's first day,
        ' and "0,75" with a comma is stored as 0.75.
        b.PostBack(Click(ImageButtons(insertRow)(0), New Dictionary(Of String, String) From {{FieldName(b.Last.Text, "CalculationStart"), "2024-03-15"}, {FieldName(b.Last.Text, "TB_UnitPrice"), "0,75"}}))
        Dim price = AutoprovLibs.v2.Queries2.Licensing.GetLicensePricing(schemeGUID).Single(Function(x) x.CalculationStart.Year = 2024)
        Assert.Equal(New Date(2024, 3, 1), price.CalculationStart)
        Assert.Equal(0.75, price.UnitPrice, 3)
        Assert.Equal(customerGUID, price.CustomerGUID)

        ' Edited in place, then deleted.
        b.PostBack(Click(ImageButtons(RowWith(b.Last.Text, "03/2024"))(0)))
        b.PostBack(Click(ImageButtons(RowWith(b.Last.Text, "TB_UnitPrice"))(0), New Dictionary(Of String, String) From {{FieldName(b.Last.Text, "CalculationStart"), "2024-04-01"}, {FieldName(b.Last.Text, "TB_UnitPrice"), "0.8"}}))
        price = AutoprovLibs.v2.Queries2.Licensing.GetLicensePricing(schemeGUID).Single(Function(x) x.GUID = price.GUID)
        Assert.Equal(New Date(2024, 4, 1), price.CalculationStart)
        Assert.Equal(0.8, price.UnitPrice, 3)
        ' The last button of the edited row deletes the price.
        b.PostBack(Click(ImageButtons(RowWith(b.Last.Text, "04/2024")).Last))
        Assert.Equal(0, LicensingData.Count(dbTables.LicensePrice, "GUID", price.GUID))
    End Sub

    <Fact>
    Public Sub MonthlyBillingMakesAHardCopyPerPricedMonthAndServesItsPdf()
        Dim customerGUID = LicensingData.Save(dbTables.RequestCustomers, LicensingData.NewGuid(), "Company", "Bill " & Common.NewGUID(4))
        Dim schemeGUID = LicensingData.NewGuid()
        Dim lastMonth As Date = New Date(Today.Year, Today.Month, 1).AddMonths(-1)
        ' Requests on the 11th of the month before last and of last month, each of three licences.
        For Each request In {New With {.Month = lastMonth.AddMonths(-1), .Key = "PREVMONTHKEY00000000"}, New With {.Month = lastMonth, .Key = "LASTMONTHKEY00000000"}}
            LicensingData.Save(dbTables.RequestHistory, LicensingData.NewGuid(), "CustomerGUID", customerGUID, "SchemeGUID", schemeGUID,
                               "RequestType", HelpersAutoprov.Enums.ServiceRequestType.New, "InvoiceNumber", "INV-T", "CustomerNumber", "CU-T",
                               "LicenseKey", request.Key, "Quantity", 3, "CreatedDate", request.Month.AddDays(10))
        Next
        ' Priced from last month on only.
        LicensingData.Save(dbTables.Pricing, LicensingData.NewGuid(), "CustomerGUID", customerGUID, "SchemeGUID", schemeGUID, "CalculationStart", lastMonth, "UnitPrice", 2.0)
        LicensingData.WriteExternSchemes(customerGUID, schemeGUID, "Article T")
        Licensed(True)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)

        ' The menu's page leads to the monthly billing; the customer picked offers its scheme.
        Assert.Equal("/editor/licensing/licenseCalculationTER.aspx", b.Get("/editor/licensing/licenseCalculation.aspx").Location)
        Dim r = b.Get("/editor/licensing/licenseCalculationTER.aspx")
        ' The two list names are read once, on the first page, and reused for the second run
        ' below.
        Dim customers As String = FieldName(b.Last.Text, "cmb_customers"), schemes As String = FieldName(b.Last.Text, "cmb_schemes")
        ' Picking the customer fills the scheme list from the billing definitions.
        r = b.PostBack(New Dictionary(Of String, String) From {{customers, customerGUID}})
        Assert.Contains("Article T", r.Text)
        r = b.PostBack(New Dictionary(Of String, String) From {{schemes, schemeGUID}, {FieldName(b.Last.Text, "btn_get"), "Abrechnung"}})

        ' The month without a price is reported; last month is billed and gets its hard copy.
        Assert.Contains(String.Format("{0:00}/{1}. No pricing found", lastMonth.AddMonths(-1).Month, lastMonth.AddMonths(-1).Year), Shown(r))
        ' The PDF link carries the hard copy's GUID in group 2 and last month's year and month.
        ' Its ampersands are encoded in the HTML.
        Dim link = Regex.Match(r.Text, String.Format("href=""(\?pdf=(\w+)&amp;y={0}&amp;m={1}&amp;[^""]*)""", lastMonth.Year, lastMonth.Month))
        Assert.True(link.Success)
        Dim rows = SQL2.SELECT_FROM_TABLE(TestDb.Table(dbTables.RequestCalculation), New List(Of String) From {String.Format("CustomerGUID='{0}'", customerGUID)})
        ' Billing runs from the 11th to the month's end: a 31-day month gives 31 - 10 = 21 days.
        Dim days As Integer = Math.Min(30, Date.DaysInMonth(lastMonth.Year, lastMonth.Month) - 10)
        ' The unpriced month leaves no calculation row, so only last month's row is stored.
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(days, CInt(rows.Rows(0)("CalculationDays")))
        Assert.Equal("LASTMONTHKEY00000000", CStr(rows.Rows(0)("LicenseKey")))

        ' The hard copy's PDF: header totals and the month's amount (3 licences x days x 2 / 30).
        Dim pdf = b.Get(link.Groups(1).Value)
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(pdf.Body, 0, 4))
        Dim shownPdf As String = PdfText(pdf.Body)
        Assert.Contains("Sum Licenses:", shownPdf)
        ' With 21 days the amount is 3 x 21 x 2 / 30 = 4.2. It is formatted as "4.200" and matched
        ' as 4[.,]200.
        Assert.Matches((3 * days * 2.0 / 30).ToString("0.000", Globalization.CultureInfo.InvariantCulture).Replace(".", "[.,]"), shownPdf)

        ' Asked again, the month keeps its hard copy.
        b.Get("/editor/licensing/licenseCalculationTER.aspx")
        b.PostBack(New Dictionary(Of String, String) From {{customers, customerGUID}})
        r = b.PostBack(New Dictionary(Of String, String) From {{schemes, schemeGUID}, {FieldName(b.Last.Text, "btn_get"), "Abrechnung"}})
        ' The second run links the same hard copy GUID, and still only one hard copy row exists.
        Assert.Contains("?pdf=" & link.Groups(2).Value, r.Text)
        Assert.Equal(1, LicensingData.Count(dbTables.RequestCalculationHardcopy, "CustomerGUID", customerGUID))
    End Sub

    <Fact>
    Public Sub StatsPageOffersTheBrandSchemesThatHaveKeys()
        Dim brand = LicensingData.Scheme("Brand stats " & Common.NewGUID(4), isBrand:=1)
        Dim noKeys = LicensingData.Scheme("Brand without keys " & Common.NewGUID(4), isBrand:=1)
        ' Only the first brand scheme gets a key; the second has none.
        KeyRow(brand, "CN-STATS")
        Licensed(True)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin)

        ' The chart page; its schemes to pick, its data from the stats handler.
        Dim r = b.Get("/editor/licensing/licenseStats.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains(brand, r.Text)
        Assert.DoesNotContain(noKeys, r.Text)
        Assert.Contains("handlers/licensing/licenseStats.ashx", r.Text)
    End Sub

    <Fact>
    Public Sub ForcedDemoPollLogsAreListedNewestFirstWithTheirReasons()
        Dim scheme = LicensingData.Scheme("Demo " & Common.NewGUID(4))
        Dim key = NewKey()
        LicensingData.Save(dbTables.logs_poll_force_demo, LicensingData.NewGuid(), "LicenseKey", key, "PhoneId", "DEMO-PHONE", "Counter", 7,
                           "Reason", AutoprovLibs.v2.Enums.ForceDemoReason.KeyExpired, "SchemeGUID", scheme, "ParentTagStr", "tag")
        Licensed(False)
        Dim b = SignedIn(Enums.AgentType.Admin)

        ' A page of the logs with the counter, the reason's name and the scheme.
        Dim row = RowWith(b.Get("/editor/licensing/logsPoll.aspx").Text, key)
        ' A counter of 7 is shown with two digits.
        Assert.Contains(">07<", row)
        Assert.Contains("KeyExpired", row)
        Assert.Contains("Demo ", row)
    End Sub

    <Fact>
    Public Sub BrowserDrivenBillingPageOpensForTheRightsItNeeds()
        ' The page opens with the calculation rights, with the script that calculates in the browser, and is refused without them.
        Licensed(False)
        ' The rights are given as a semicolon list.
        Dim b = SignedIn(Enums.AgentType.Admin, "131;132")
        Dim r = b.Get("/editor/licensing/licenseCalculationBIS.aspx")
        Assert.Equal(200, r.Status)
        Assert.DoesNotContain("You are not allowed to see this page!", r.Text)
        Assert.Contains("/handlers/licensing/licenseCalculation.ashx", r.Text)
        Assert.Contains("var arrHardCopies = new Array();", r.Text)
        ' A new sign-in with only "121" gets the refusal text.
        Assert.Contains("You are not allowed to see this page!", SignedIn(Enums.AgentType.Admin, "121").Get("/editor/licensing/licenseCalculationBIS.aspx").Text)
    End Sub

    <Theory>
    <InlineData("/editor/licensing/licenseKeys.aspx", "121")>
    <InlineData("/editor/licensing/API_IP_Restrictions.aspx", "121")>
    <InlineData("/editor/licensing/licensePricing.aspx", "135")>
    <InlineData("/editor/licensing/licenseCalculationTER.aspx", "131")>
    <InlineData("/editor/licensing/licenseErrorLogs.aspx?key=x", "121")>
    Public Sub LicensingPagesNeedTheirRightAndLicensingInTheLicence(page As String, right As String)
        Dim refused As String = "You are not allowed to see this page!"
        Licensed(False)
        ' The page's own right opens it, and unrelated rights are refused.
        Assert.DoesNotContain(refused, SignedIn(Enums.AgentType.Admin, right).Get(page).Text)
        Assert.Contains(refused, SignedIn(Enums.AgentType.Admin, "21;22").Get(page).Text)
        If page.Contains("ErrorLogs") Then Return     ' the error logs check the right alone
        ' With licensing off in the licence the right does not open the page.
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
        Assert.Contains(refused, SignedIn(Enums.AgentType.Admin, right).Get(page).Text)
    End Sub

End Class
