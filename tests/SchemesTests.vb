Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Web
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>Steps of the schemes tests run inside the host (Browser.Invoke / Harness.Invoke).</summary>
Public Class SchemesSite
    ''' <summary>Sets the signed-in session's page size of the scheme list and its brand-schemes switch.</summary>
    Public Shared Sub SetSchemeList(pageSize As Integer, brands As Boolean)
        Dim vars = DirectCast(HttpContext.Current.Session("SessionVariables"), AutoprovLibs.v2.SessionVars)
        vars.sys_recordsetCountSchemes = pageSize
        vars.Brands = brands
    End Sub

    ''' <summary>Sets flags of the placed licence.</summary>
    Public Shared Sub SetLicence(activatePollTimer As Boolean, enableXWCGEchos As Boolean)
        Dim lic = DirectCast(HttpContext.Current.Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
        lic.activatePollTimer = activatePollTimer
        lic.enableXWCGEchos = enableXWCGEchos
    End Sub
End Class

''' <summary>The autoprovisioning service stand-in (stubs/AutoprovService) on a free 127.0.0.1 port, on the test database.</summary>
Public Class ServiceStandIn
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly _process As Process

    Public Sub New()
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim testDir = Path.GetDirectoryName(New Uri(GetType(Harness).Assembly.CodeBase).LocalPath)
        Dim rel = testDir.Substring(Path.Combine(Harness.Shared.Root, "tests").Length).TrimStart(Path.DirectorySeparatorChar)
        Dim exe = Path.Combine(Harness.Shared.Root, "stubs", "AutoprovService", rel, "AutoprovService.exe")
        _process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" {2}", exe, Site.TestConnectionString(), port)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim up = Stopwatch.StartNew()
        Do Until _process.StandardOutput.ReadLine() Like "*listening*" OrElse up.Elapsed.TotalSeconds > 30
        Loop
        Url = String.Format("http://127.0.0.1:{0}/", port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _process.HasExited Then _process.Kill()
        _process.WaitForExit()
        _process.Dispose()
    End Sub
End Class

''' <summary>Schemes, params and phone commands (issue 5, J13–J29), through the real pages with a test-built licence.</summary>
Public Class SchemesTests
    Implements IClassFixture(Of ServiceStandIn)

    Private ReadOnly _svc As ServiceStandIn

    Public Sub New(svc As ServiceStandIn)
        _svc = svc
        TestDb.Ready()
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, svc.Url)
        Harness.Invoke(GetType(Site), "UseTestDatabase")
    End Sub

    Private Shared Function NewScheme(description As String, Optional isBrand As Integer = 0) As String
        Dim guid As String = Common.NewGUID(32)
        Assert.True(AutoprovLibs.v2.Queries2.Schemes.Save(New AutoprovLibs.v2.Structures.DB.Scheme With {.GUID = guid, .Description = description, .active = 1, .isBrand = isBrand, .phoneId = Common.NewGUID(32), .brandId = 1, .pollTimer = 60}))
        Return guid
    End Function

    Private Shared Function SignedIn(agentType As Enums.AgentType, rights As String, schemes As String) As Browser
        Dim b = Harness.Browser()
        b.Invoke(GetType(Site), "SignIn", Common.NewGUID(32), agentType, rights, schemes)
        Return b
    End Function

    Private Shared Function Scheme(guid As String) As DataRow
        Return SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Schemes), guid, "GUID")
    End Function

    ''' <summary>The grid row (tr) of the last response that holds the text.</summary>
    Private Shared Function Row(b As Browser, text As String) As String
        For Each m As Match In Regex.Matches(b.Last.Text, "<tr class=""rg(?:Alt)?Row[^""]*"">.*?</tr>", RegexOptions.Singleline)
            If m.Value.Contains(text) Then Return m.Value
        Next
        Return Nothing
    End Function

    ''' <summary>Presses the image button of the row that holds text, found by its title.</summary>
    Private Shared Function PressInRow(b As Browser, text As String, title As String) As HostResponse
        Dim m = Regex.Match(Row(b, text), "<input type=""image"" name=""([^""]+)"" title=""" & title & """")
        Assert.True(m.Success, title & " button not found")
        Return b.PostBack(New Dictionary(Of String, String) From {{m.Groups(1).Value & ".x", "1"}, {m.Groups(1).Value & ".y", "1"}})
    End Function

    ' --- J13 ---

    <Fact>
    Public Sub SchemeListIsNarrowedByTheAlphaIndexAndPaged()
        Dim tag As String = Common.NewGUID(6)
        Dim g = {NewScheme("A" & tag & " one"), NewScheme("B" & tag & " two"), NewScheme("B" & tag & " three")}
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", String.Join(";", g))
        Dim r = b.Get("/editor/phone_params/schemes.aspx")
        Assert.Equal(200, r.Status)
        Assert.Equal(3, {"one", "two", "three"}.Count(Function(x) r.Text.Contains(tag & " " & x)))

        r = b.Get("/editor/phone_params/schemes.aspx?alphaIndex=b")
        Assert.DoesNotContain(tag & " one", r.Text)
        Assert.Contains(tag & " two", r.Text)
        Assert.Contains(tag & " three", r.Text)

        b.Invoke(GetType(SchemesSite), "SetSchemeList", 2, False)
        r = b.Get("/editor/phone_params/schemes.aspx")
        Assert.Equal(2, {"one", "two", "three"}.Count(Function(x) r.Text.Contains(tag & " " & x)))
        r = b.PostBack(eventTarget:="ctl00$cph_01$rGrid", eventArgument:="Page||Next")
        Assert.Equal({"two"}, {"one", "two", "three"}.Where(Function(x) r.Text.Contains(tag & " " & x)).ToArray)
    End Sub


    ' --- J18 ---

    <Fact>
    Public Sub SchemeIsSoftDeletedRestoredAndRemoved()
        Dim g = NewScheme("Del " & Common.NewGUID(6))
        Dim groupGUID = Common.NewGUID(32)
        Assert.True(AutoprovLibs.v2.Queries2.Groups.Save(groupGUID, g, 1, "group", 0, AutoprovConsts.Polls.None, "", 0, False))
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        Dim r = PressInRow(b, g, "Delete scheme")
        Assert.Equal(200, r.Status)
        Assert.Equal(1, CInt(Scheme(g)("Deleted")))
        Assert.Contains("rgRowDeleted", Row(b, g))

        PressInRow(b, g, "Restore scheme")
        Assert.Equal(0, CInt(Scheme(g)("Deleted")))
        Assert.DoesNotContain("Remove scheme", Row(b, g))

        PressInRow(b, g, "Delete scheme")
        PressInRow(b, g, "Remove scheme")
        Assert.Null(Scheme(g))
        Assert.Equal(0, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Groups), String.Format("SchemeGUID='{0}'", g)))
        Assert.Contains("Poll data reloaded... OK", b.Last.Text)
    End Sub

    ' --- J19 ---

    <Fact>
    Public Sub BrandFlagIsOfferedOnlyToTheVendorsSuperAdmin()
        Dim g = NewScheme("Brand " & Common.NewGUID(6))
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "", "")
        b.Get("/editor/phone_params/schemes.aspx")
        Assert.DoesNotContain("Toggle brand", Row(b, g))

        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, True, _svc.Url)
        b.Get("/editor/phone_params/schemes.aspx")
        PressInRow(b, g, "Toggle brand")
        Assert.Equal(1, CInt(Scheme(g)("isBrand")))
    End Sub


    ' --- J16 ---

    <Fact>
    Public Sub SchemeIsDuplicatedWithItsGroupsAndAccounts()
        Dim desc = "Dup " & Common.NewGUID(6)
        Dim g = NewScheme(desc)
        Dim groupGUID = Common.NewGUID(32)
        Assert.True(AutoprovLibs.v2.Queries2.Groups.Save(groupGUID, g, 1, "group", 0, AutoprovConsts.Polls.None, "", 0, False))
        Assert.True(AutoprovLibs.v2.Queries2.Accounts.Save(Common.NewGUID(32), g, groupGUID, 1, "account", AutoprovConsts.Polls.None, "", "", "", "", True, 0, True))
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$hid_ExportSchemeGUID", g}, {"ctl00$cph_01$rad_DuplicateScheme", "3"},
                                                           {"ctl00$cph_01$btn_DuplicateScheme.x", "1"}, {"ctl00$cph_01$btn_DuplicateScheme.y", "1"}})
        Dim copy As DataRow = SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Schemes), desc & " [DUPL]", "Description")
        Assert.NotNull(copy)
        Dim copyGUID = CStr(copy("GUID"))
        Assert.Contains(desc & " [DUPL]", b.Last.Text)  ' the dealer's list holds the copy
        Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Groups), String.Format("SchemeGUID='{0}'", copyGUID)))
        Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Accounts), String.Format("SchemeGUID='{0}'", copyGUID)))
        Assert.NotEqual(CStr(Scheme(g)("phoneId")), CStr(copy("phoneId")))
    End Sub

    ' --- J17 ---

    <Fact>
    Public Sub SchemeIsExportedToABinFileAndImportedBack()
        Dim desc = "Exp " & Common.NewGUID(6)
        Dim g = NewScheme(desc)
        AutoprovLibs.v2.Queries2.Params.Save(Common.NewGUID(32), g, 1, AutoprovConsts.ParamsTypes.none, "", "\System\PhoneName=exported", -1, 0, False)
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        Dim r = PressInRow(b, g, "Export scheme")
        Assert.Matches("attachment; filename=""?export_scheme_.*\.bin", r.Header("Content-Disposition"))

        Dim ds As DataSet = Data.DeserializeDataset(r.Body, True, "YOUR_EXPORT_KEY")
        Assert.Equal(desc, CStr(ds.Tables(TestDb.Table(AutoprovConsts.dbTables.db_configurations_all)).Rows(0)("Description")))
        Assert.True(AutoprovLibs.v2.Queries2.Schemes.RemoveScheme(g))
        ' The import page (J68) reads its files with its own key, so the data set is packed with that one here.
        Dim cntTables, cntCleared, cntRows, cntErrors As Integer
        Assert.True(AutoprovLibs.v2.Queries2.ImportExport.ImportData(Data.SerializeDataset(ds, True, "<dataset-password>"), False, cntTables, cntCleared, cntRows, cntErrors, False, False))
        Assert.Equal(desc, CStr(Scheme(g)("Description")))
        Assert.Equal("\System\PhoneName=exported", AutoprovLibs.v2.Queries2.Params.getParams(g, AutoprovConsts.ParamsTypes.none))
    End Sub

    ' --- J20 ---

    <Fact>
    Public Sub EchoLinkReachesTheServiceWithTheEncryptedFetchQuery()
        Harness.Invoke(GetType(SchemesSite), "SetLicence", False, True)
        Dim g = NewScheme("Echo " & Common.NewGUID(6))
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        Dim href = WebUtility.HtmlDecode(Regex.Match(Row(b, g), "<a href=""([^""]*xwcg\.aspx[^""]*)""").Groups(1).Value)
        Assert.StartsWith(_svc.Url & "xwcg.aspx?", href)
        Assert.EndsWith("&echo", href)
        Using wc As New WebClient
            Assert.Contains("/xwcg.aspx?", wc.DownloadString(href))
        End Using
    End Sub

    ' --- J21 ---

    <Fact>
    Public Sub PollReloadOfASchemeReachesTheService()
        Harness.Invoke(GetType(SchemesSite), "SetLicence", True, False)
        Dim g = NewScheme("Reload " & Common.NewGUID(6))
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        Assert.Contains("The poll reload has been sent.", PressInRow(b, g, "Send poll reload").Text)

        Dim r = b.Get("/handlers/schemes/pollReload.ashx?schemeGUID=" & g)
        Assert.Equal("{""Errors"":[],""Done"":true}", r.Text)
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "http://127.0.0.1:1/")
        Assert.Contains("""Done"":false", b.Get("/handlers/schemes/pollReload.ashx?schemeGUID=" & g).Text)
    End Sub

    <Fact>
    Public Sub PollReloadHandlerRefusesWithoutSessionOrRight()
        Assert.Contains("Session expired", Harness.Browser().Get("/handlers/schemes/pollReload.ashx?schemeGUID=x").Text)
        Dim b = SignedIn(Enums.AgentType.dealer, "21", "")
        Assert.Contains("Not enough rights to proceed", b.Get("/handlers/schemes/pollReload.ashx?schemeGUID=x").Text)
    End Sub


    ' --- J14 ---

    <Fact>
    Public Sub SchemeIsCreatedAndEdited()
        Dim desc = "New " & Common.NewGUID(6)
        Dim b = SignedIn(Enums.AgentType.Admin, "21;22;81;82", "")
        b.Get("/editor/phone_params/scheme.aspx?sid=&type=0")
        Dim r = b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$tbox_Description", desc}, {"ctl00$cph_01$dd_pollTimer", "90"},
                                                                   {"ctl00$cph_01$btn_save.x", "1"}, {"ctl00$cph_01$btn_save.y", "1"}})
        Dim g = CStr(SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Schemes), desc, "Description")("GUID"))
        Assert.Contains("Poll data realoaded successfully", r.Text)
        Assert.Equal(desc, CStr(Scheme(g)("Description")))
        Assert.Equal(90, CInt(Scheme(g)("pollTimer")))

        r = b.Get("/editor/phone_params/scheme.aspx?sid=" & g & "&type=0")
        Assert.Equal(desc, b.Field("ctl00$cph_01$tbox_Description"))
        b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$tbox_Description", desc & " edited"}, {"ctl00$cph_01$btn_save.x", "1"}, {"ctl00$cph_01$btn_save.y", "1"}})
        Assert.Equal(desc & " edited", CStr(Scheme(g)("Description")))
        Assert.Equal(90, CInt(Scheme(g)("pollTimer")))
    End Sub

    <Fact>
    Public Sub SchemeWithADescriptionInUseIsNotSaved()
        Dim desc = "Taken " & Common.NewGUID(6)
        NewScheme(desc)
        Dim b = SignedIn(Enums.AgentType.Admin, "81;82", "")
        b.Get("/editor/phone_params/scheme.aspx?sid=&type=0")
        Dim g = b.Field("ctl00$cph_01$hid_schemeGUID")
        Dim r = b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$tbox_Description", desc}, {"ctl00$cph_01$btn_save.x", "1"}, {"ctl00$cph_01$btn_save.y", "1"}})
        Assert.Contains("This description exists already.", r.Text)
        Assert.Null(Scheme(g))
        Assert.Contains("Not enabled to load this editor type!", b.Get("/editor/phone_params/scheme.aspx?sid=" & g & "&type=x").Text)
    End Sub

    ' --- J15 ---

    <Fact>
    Public Sub SchemesCompilationSettingsAreSaved()
        Dim g = NewScheme("Compile " & Common.NewGUID(6))
        Dim b = SignedIn(Enums.AgentType.Admin, "81;82", "")
        Dim r = b.Get("/editor/phone_params/scheme.aspx?sid=" & g & "&type=1")
        Assert.Contains("ctl00$cph_01$dd_brandId", r.Text)
        Assert.DoesNotContain("ctl00$cph_01$dd_pollTimer", r.Text)
        b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$cbox_isBrand", "on"}, {"ctl00$cph_01$dd_setupTemplate", "6.5.3/1234"},
                                                           {"ctl00$cph_01$btn_save.x", "1"}, {"ctl00$cph_01$btn_save.y", "1"}})
        Assert.Equal(1, CInt(Scheme(g)("isBrand")))
        Assert.Equal("6.5.3/1234", CStr(Scheme(g)("setupTemplate")))
        Assert.Equal(60, CInt(Scheme(g)("pollTimer")))
    End Sub

End Class
