Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>Steps of the schemes tests run inside the host (Browser.Invoke / Harness.Invoke).</summary>
Public Class SchemesSite
    ''' <summary>Sets the signed-in session's page size of the scheme list and its brand-schemes switch.</summary>
    Public Shared Sub SetSchemeList(pageSize As Integer, brands As Boolean)
        ' Changes the session object kept under "SessionVariables" in place, so it needs
        ' HttpContext.Current from a request of a signed-in browser; that browser's next page uses
        ' the new page size and brand switch.
        Dim vars = DirectCast(HttpContext.Current.Session("SessionVariables"), AutoprovLibs.v2.SessionVars)
        vars.sys_recordsetCountSchemes = pageSize
        vars.Brands = brands
    End Sub

    ''' <summary>Sets flags of the placed licence.</summary>
    Public Shared Sub SetLicence(activatePollTimer As Boolean, enableXWCGEchos As Boolean)
        ' Changes the licence object held in application state in place, so later requests of the
        ' host see these flags; each test's constructor places the licence again before the test
        ' body runs.
        Dim lic = DirectCast(HttpContext.Current.Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
        lic.activatePollTimer = activatePollTimer
        lic.enableXWCGEchos = enableXWCGEchos
    End Sub
End Class

''' <summary>Schemes, params and phone commands, through the real pages with a test-built licence.</summary>
Public Class SchemesTests
    Implements IClassFixture(Of ServiceStandIn)

    ''' <summary>
    ''' The class fixture that xUnit shares across every test of this class; its Url is put into the
    ''' licence, and the echo and poll reload tests expect it at the start of their links and in
    ''' their answers.
    ''' </summary>
    Private ReadOnly _svc As ServiceStandIn

    Public Sub New(svc As ServiceStandIn)
        _svc = svc
        TestDb.Ready()
        ' Unlike the logs tests, the licence is placed with the fixture's Url, which the echo link
        ' must start with.
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, svc.Url)
        Harness.Invoke(GetType(Site), "UseTestDatabase")
    End Sub

    Private Shared Function NewScheme(description As String) As String
        ' Saved through the application's own query layer as active, with brand 1, pollTimer 60
        ' and a new phoneId of its own; the duplicate test compares phoneIds, and the compilation
        ' test expects pollTimer 60 to stay.
        Dim guid As String = Common.NewGUID(32)
        Assert.True(AutoprovLibs.v2.Queries2.Schemes.Save(New AutoprovLibs.v2.Structures.DB.Scheme With {.GUID = guid, .Description = description, .active = 1, .phoneId = Common.NewGUID(32), .brandId = 1, .pollTimer = 60}))
        Return guid
    End Function

    Private Shared Function Scheme(guid As String) As DataRow
        ' Reads the scheme row fresh by GUID on every call; Nothing proves that a removal
        ' happened.
        Return SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Schemes), guid, "GUID")
    End Function

    ''' <summary>The grid row (tr) of the last response that holds the text.</summary>
    Private Shared Function Row(b As Browser, text As String) As String
        ' Matches each grid row whose class starts with rgRow or rgAltRow, so rgRowDeleted matches
        ' too; Singleline lets a row span lines, and the lazy .*? stops at the row's own </tr>.
        ' The first row holding the text is returned, otherwise Nothing.
        For Each m As Match In Regex.Matches(b.Last.Text, "<tr class=""rg(?:Alt)?Row[^""]*"">.*?</tr>", RegexOptions.Singleline)
            If m.Value.Contains(text) Then Return m.Value
        Next
        Return Nothing
    End Function

    ''' <summary>Presses the image button of the row that holds text, found by its title.</summary>
    Private Shared Function PressInRow(b As Browser, text As String, title As String) As HostResponse
        ' The name attribute must come straight before title; if no row holds the text, Row gives
        ' Nothing and Regex.Match throws ArgumentNullException before the assert is reached.
        Dim m = Regex.Match(Row(b, text), "<input type=""image"" name=""([^""]+)"" title=""" & title & """")
        Assert.True(m.Success, title & " button not found")
        ' Posting name.x and name.y is how ASP.NET sees an image button clicked; the coordinates
        ' 1,1 carry no meaning.
        Return b.PostBack(New Dictionary(Of String, String) From {{m.Groups(1).Value & ".x", "1"}, {m.Groups(1).Value & ".y", "1"}})
    End Function

    <Fact>
    Public Sub SchemeListIsNarrowedByTheAlphaIndexAndPaged()
        Dim tag As String = Common.NewGUID(6)
        ' Three schemes share one random tag, one under A and two under B, so alphaIndex=b must
        ' leave exactly two.
        Dim g = {NewScheme("A" & tag & " one"), NewScheme("B" & tag & " two"), NewScheme("B" & tag & " three {1}")}
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", String.Join(";", g))
        Dim r = b.Get("/editor/phone_params/schemes.aspx")
        Assert.Equal(200, r.Status)
        ' Counts how many of the three names appear, so the same check serves the full list here
        ' and the two-per-page list below.
        Assert.Equal(3, {"one", "two", "three"}.Count(Function(x) r.Text.Contains(tag & " " & x)))

        r = b.Get("/editor/phone_params/schemes.aspx?alphaIndex=b")
        Assert.DoesNotContain(tag & " one", r.Text)
        Assert.Contains(tag & " two", r.Text)
        Assert.Contains(tag & " three", r.Text)

        ' With a page size of 2, page one shows two names and Next leaves only "two", as in
        ' description order A…one, B…three, B…two.
        b.Invoke(GetType(SchemesSite), "SetSchemeList", 2, False)
        r = b.Get("/editor/phone_params/schemes.aspx")
        Assert.Equal(2, {"one", "two", "three"}.Count(Function(x) r.Text.Contains(tag & " " & x)))
        ' Next is posted as the grid's own postback event with the argument Page||Next.
        r = b.PostBack(eventTarget:="ctl00$cph_01$rGrid", eventArgument:="Page||Next")
        Assert.Equal({"two"}, {"one", "two", "three"}.Where(Function(x) r.Text.Contains(tag & " " & x)).ToArray)
    End Sub

    <Fact>
    Public Sub SchemeIsSoftDeletedRestoredAndRemoved()
        Dim g = NewScheme("Del " & Common.NewGUID(6))
        ' A group is saved under the scheme so the final removal can be shown to take its groups
        ' with it.
        Dim groupGUID = Common.NewGUID(32)
        Assert.True(AutoprovLibs.v2.Queries2.Groups.Save(groupGUID, g, 1, "group", 0, AutoprovConsts.Polls.None, "", 0, False))
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        ' Delete only flags the scheme: Deleted becomes 1, and the row stays in the list drawn
        ' with the rgRowDeleted class.
        Dim r = PressInRow(b, g, "Delete scheme")
        Assert.Equal(200, r.Status)
        Assert.Equal(1, CInt(Scheme(g)("Deleted")))
        Assert.Contains("rgRowDeleted", Row(b, g))

        ' Restore sets Deleted back to 0, and the restored row no longer offers Remove, so the
        ' scheme is deleted again before being removed.
        PressInRow(b, g, "Restore scheme")
        Assert.Equal(0, CInt(Scheme(g)("Deleted")))
        Assert.DoesNotContain("Remove scheme", Row(b, g))

        PressInRow(b, g, "Delete scheme")
        ' Remove drops the scheme row and every group with its SchemeGUID, and the page reports
        ' the poll data reload.
        PressInRow(b, g, "Remove scheme")
        Assert.Null(Scheme(g))
        Assert.Equal(0, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Groups), String.Format("SchemeGUID='{0}'", g)))
        Assert.Contains("Poll data reloaded... OK", b.Last.Text)
    End Sub

    ''' <summary>Lists the schemes of a new agent who holds only the given one (the agent filter of admins).</summary>
    Private Shared Sub ListAgentsSchemes(b As Browser, schemeGUID As String)
        ' A new agent holding only this scheme is picked in the admin's agent drop-down by posting
        ' its change event, so exactly one row shows however many schemes the database holds.
        Dim agent = Common.NewGUID(32)
        Assert.True(AutoprovLibs.v2.Queries2.Agents.Save(agent, 1, 0, "21", True, schemeGUID, True, "ag_" & agent.Substring(0, 8), "p", True, "F", "Filter", "", 0, True))
        b.Get("/editor/phone_params/schemes.aspx")
        b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$dd_Agents", agent}}, eventTarget:="ctl00$cph_01$dd_Agents")
        ' Counts every rgRow or rgAltRow start in the response, so a count of 1 proves the agent
        ' filter.
        Assert.Equal(1, Regex.Matches(b.Last.Text, "<tr class=""rg(?:Alt)?Row").Count)
    End Sub

    <Fact>
    Public Sub BrandFlagIsOfferedOnlyToTheVendorsSuperAdmin()
        Dim g = NewScheme("Brand " & Common.NewGUID(6))
        ' A SuperAdmin with an empty rights string; under the constructor's licence the row offers
        ' no brand toggle.
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "", "")
        ListAgentsSchemes(b, g)
        Assert.DoesNotContain("Toggle brand", Row(b, g))

        ' Placing the licence again with the third argument True is what makes the toggle appear
        ' on the same row.
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, True, _svc.Url)
        ListAgentsSchemes(b, g)
        PressInRow(b, g, "Toggle brand")
        ' Once isBrand is 1 the scheme drops out of the normal list, so Row finds nothing.
        Assert.Equal(1, CInt(Scheme(g)("isBrand")))
        Assert.Null(Row(b, g))
        b.Invoke(GetType(SchemesSite), "SetSchemeList", 20, True)   ' the brand schemes
        ' With the session's Brands switch on, the agent filter must again show this one scheme as
        ' its only row.
        ListAgentsSchemes(b, g)
    End Sub

    <Fact>
    Public Sub SchemeIsDuplicatedWithItsGroupsAndAccounts()
        Dim desc = "Dup " & Common.NewGUID(6)
        Dim g = NewScheme(desc)
        Dim groupGUID = Common.NewGUID(32)
        ' One group and one account under the scheme give the duplicate children to copy.
        Assert.True(AutoprovLibs.v2.Queries2.Groups.Save(groupGUID, g, 1, "group", 0, AutoprovConsts.Polls.None, "", 0, False))
        Assert.True(AutoprovLibs.v2.Queries2.Accounts.Save(Common.NewGUID(32), g, groupGUID, 1, "account", AutoprovConsts.Polls.None, "", "", "", "", True, 0, True))
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        ' The source GUID goes in the export hidden field and the option value "3" in the
        ' duplicate radio list, then the image button's coordinates press it.
        b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$hid_ExportSchemeGUID", g}, {"ctl00$cph_01$rad_DuplicateScheme", "3"},
                                                           {"ctl00$cph_01$btn_DuplicateScheme.x", "1"}, {"ctl00$cph_01$btn_DuplicateScheme.y", "1"}})
        ' The copy is found by the source's description with " [DUPL]" added.
        Dim copy As DataRow = SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Schemes), desc & " [DUPL]", "Description")
        Assert.NotNull(copy)
        Dim copyGUID = CStr(copy("GUID"))
        Assert.Contains(desc & " [DUPL]", b.Last.Text)  ' the dealer's list holds the copy
        ' Exactly one group and one account carry the copy's GUID.
        Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Groups), String.Format("SchemeGUID='{0}'", copyGUID)))
        Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Accounts), String.Format("SchemeGUID='{0}'", copyGUID)))
        ' The copy gets a phoneId of its own and not the source's.
        Assert.NotEqual(CStr(Scheme(g)("phoneId")), CStr(copy("phoneId")))
    End Sub

    <Fact>
    Public Sub SchemeIsExportedToABinFileAndImportedBack()
        Dim desc = "Exp " & Common.NewGUID(6)
        Dim g = NewScheme(desc)
        ' A param row is saved under the scheme so the import can be shown to bring params back
        ' too.
        AutoprovLibs.v2.Queries2.Params.Save(Common.NewGUID(32), g, 1, AutoprovConsts.ParamsTypes.none, "", "\System\PhoneName=exported", -1, 0, False)
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        ' The export button answers with a .bin attachment whose name starts with export_scheme_;
        ' the optional quote accepts both quoted and bare file names.
        Dim r = PressInRow(b, g, "Export scheme")
        Assert.Matches("attachment; filename=""?export_scheme_.*\.bin", r.Header("Content-Disposition"))

        ' The body is read back as a data set, and the first row of its configurations table must
        ' hold the scheme's description.
        Dim ds As DataSet = Data.DeserializeDataset(r.Body, True, "YOUR_EXPORT_KEY")
        Assert.Equal(desc, CStr(ds.Tables(TestDb.Table(AutoprovConsts.dbTables.db_configurations_all)).Rows(0)("Description")))
        ' The scheme is removed first, so the import has to recreate both its row and its params.
        Assert.True(AutoprovLibs.v2.Queries2.Schemes.RemoveScheme(g))
        ' The import page reads its files with its own key, so the data set is packed with that one here.
        Dim cntTables, cntCleared, cntRows, cntErrors As Integer
        Assert.True(AutoprovLibs.v2.Queries2.ImportExport.ImportData(Data.SerializeDataset(ds, True, "<dataset-password>"), False, cntTables, cntCleared, cntRows, cntErrors, False, False))
        Assert.Equal(desc, CStr(Scheme(g)("Description")))
        ' The params come back with the text they were saved with.
        Assert.Equal("\System\PhoneName=exported", AutoprovLibs.v2.Queries2.Params.getParams(g, AutoprovConsts.ParamsTypes.none))
    End Sub

    <Fact>
    Public Sub EchoLinkReachesTheServiceWithTheEncryptedFetchQuery()
        ' The echo flag is turned on before the list is drawn, so the scheme's row holds an
        ' xwcg.aspx link.
        Harness.Invoke(GetType(SchemesSite), "SetLicence", False, True)
        Dim g = NewScheme("Echo " & Common.NewGUID(6))
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        ' HtmlDecode turns &amp; in the markup back into &, so the query checks below see the real
        ' link.
        Dim href = WebUtility.HtmlDecode(Regex.Match(Row(b, g), "<a href=""([^""]*xwcg\.aspx[^""]*)""").Groups(1).Value)
        Assert.StartsWith(_svc.Url & "xwcg.aspx?", href)
        Assert.EndsWith("&echo", href)
        Assert.Contains(HelpersAutoprov.HelpersNinjaTools.EncryptString(g), href) ' %%tagstr%%: the scheme
        ' No %% marker of the link's template may be left unfilled.
        Assert.DoesNotContain("%%", href)
        ' The link is fetched for real; the answer must contain an xwcg.aspx query, which shows
        ' the request reached the service.
        Using wc As New WebClient
            Assert.Contains("/xwcg.aspx?", wc.DownloadString(href))
        End Using
    End Sub

    <Fact>
    Public Sub PollReloadOfASchemeReachesTheService()
        ' With activatePollTimer on, each row offers a Send poll reload button.
        Harness.Invoke(GetType(SchemesSite), "SetLicence", True, False)
        Dim g = NewScheme("Reload " & Common.NewGUID(6))
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        b.Get("/editor/phone_params/schemes.aspx")
        Assert.Contains("The poll reload has been sent.", PressInRow(b, g, "Send poll reload").Text)

        ' While the service answers, the handler returns JSON with an empty Errors list and Done
        ' true.
        Dim r = b.Get("/handlers/schemes/pollReload.ashx?schemeGUID=" & g)
        Assert.Equal("{""Errors"":[],""Done"":true}", r.Text)
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "http://127.0.0.1:1/")
        Assert.Contains("""Done"":false", b.Get("/handlers/schemes/pollReload.ashx?schemeGUID=" & g).Text)
    End Sub

    <Fact>
    Public Sub PollReloadHandlerRefusesWithoutSessionOrRight()
        ' A browser without a session gets "Session expired".
        Assert.Contains("Session expired", Harness.Browser().Get("/handlers/schemes/pollReload.ashx?schemeGUID=x").Text)
        ' A dealer holding right 21 alone is refused with the rights message.
        Dim b = SignedIn(Enums.AgentType.dealer, "21", "")
        Assert.Contains("Not enough rights to proceed", b.Get("/handlers/schemes/pollReload.ashx?schemeGUID=x").Text)
    End Sub

    <Fact>
    Public Sub SchemeIsCreatedAndEdited()
        Dim desc = "New " & Common.NewGUID(6)
        ' Rights "21;22;81;82", an empty sid and type=0 open a blank scheme form; the post sends
        ' the description, a poll timer of 90 and the save click.
        Dim b = SignedIn(Enums.AgentType.Admin, "21;22;81;82", "")
        b.Get("/editor/phone_params/scheme.aspx?sid=&type=0")
        Dim r = b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$tbox_Description", desc}, {"ctl00$cph_01$dd_pollTimer", "90"},
                                                                   {"ctl00$cph_01$btn_save.x", "1"}, {"ctl00$cph_01$btn_save.y", "1"}})
        Dim g = CStr(SQL2.SELECT_ROW_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Schemes), desc, "Description")("GUID"))
        Assert.Contains("Poll data realoaded successfully", r.Text)
        Assert.Equal(desc, CStr(Scheme(g)("Description")))
        Assert.Equal(90, CInt(Scheme(g)("pollTimer")))

        ' Reopening the form by the new GUID shows the saved description, and after an edit that
        ' posts only the description, pollTimer must still read 90.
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
        ' The new form already holds a GUID in its hidden field; after the refused save, no row
        ' with that GUID exists.
        Dim g = b.Field("ctl00$cph_01$hid_schemeGUID")
        Dim r = b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$tbox_Description", desc}, {"ctl00$cph_01$btn_save.x", "1"}, {"ctl00$cph_01$btn_save.y", "1"}})
        Assert.Contains("This description exists already.", r.Text)
        Assert.Null(Scheme(g))
        ' A type that is not a number is refused by the editor with its own message.
        Assert.Contains("Not enabled to load this editor type!", b.Get("/editor/phone_params/scheme.aspx?sid=" & g & "&type=x").Text)
    End Sub

    <Fact>
    Public Sub SchemesCompilationSettingsAreSaved()
        Dim g = NewScheme("Compile " & Common.NewGUID(6))
        Dim b = SignedIn(Enums.AgentType.Admin, "81;82", "")
        ' type=1 opens the compilation settings with a brand drop-down and no poll timer field;
        ' saving them leaves pollTimer at the 60 set by NewScheme.
        Dim r = b.Get("/editor/phone_params/scheme.aspx?sid=" & g & "&type=1")
        Assert.Contains("ctl00$cph_01$dd_brandId", r.Text)
        Assert.DoesNotContain("ctl00$cph_01$dd_pollTimer", r.Text)
        b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$cbox_isBrand", "on"}, {"ctl00$cph_01$dd_setupTemplate", "6.5.3/1234"},
                                                           {"ctl00$cph_01$btn_save.x", "1"}, {"ctl00$cph_01$btn_save.y", "1"}})
        Assert.Equal(1, CInt(Scheme(g)("isBrand")))
        Assert.Equal("6.5.3/1234", CStr(Scheme(g)("setupTemplate")))
        Assert.Equal(60, CInt(Scheme(g)("pollTimer")))
    End Sub

    ''' <summary>Presses the first image button of the last response with that title.</summary>
    Private Shared Function Press(b As Browser, title As String, Optional fields As Dictionary(Of String, String) = Nothing) As HostResponse
        ' Unlike PressInRow, this searches the whole last response, allows an id attribute between
        ' name and title, and escapes the title so it matches literally; the extra fields go along
        ' with the click.
        Dim m = Regex.Match(b.Last.Text, "<input type=""image"" name=""([^""]+)"" (?:id=""[^""]*"" )?title=""" & Regex.Escape(title) & """")
        Assert.True(m.Success, title & " button not found")
        Return b.PostBack(Click(m.Groups(1).Value, fields))
    End Function

    <Fact>
    Public Sub ParamSetsAreAddedEditedAndDeleted()
        Dim g = NewScheme("Params " & Common.NewGUID(6))
        Dim b = SignedIn(Enums.AgentType.Admin, "41;42", "")
        b.Get("/editor/phone_params/params.aspx?sid=" & g)
        Press(b, "Add new parameter set")
        ' The insert form's field names are looked up in the response that Add returned; the first
        ' line ends in "::" and is followed by CR LF.
        Press(b, "Insert", New Dictionary(Of String, String) From {{FieldName(b.Last.Text, "CB_boolActive"), "on"}, {FieldName(b.Last.Text, "TB_params"), "\System\PhoneName=first::" & vbCrLf & "\System\AutoStart=1"}})
        ' The line break is dropped and the "::" stays as the separator: "first::" plus CR LF plus
        ' "\System\AutoStart=1" is stored as "first::\System\AutoStart=1".
        Assert.Equal("\System\PhoneName=first::\System\AutoStart=1", AutoprovLibs.v2.Queries2.Params.getParams(g, AutoprovConsts.ParamsTypes.none))

        Press(b, "Edit parameter set")
        Press(b, "Update", New Dictionary(Of String, String) From {{FieldName(b.Last.Text, "TB_params"), "\System\PhoneName=second"}})
        Assert.Equal("\System\PhoneName=second", AutoprovLibs.v2.Queries2.Params.getParams(g, AutoprovConsts.ParamsTypes.none))

        Press(b, "Delete parameter set")
        Assert.Equal(0, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Params), String.Format("SchemeGUID='{0}'", g)))
    End Sub

    <Fact>
    Public Sub ErrorParamsAreEditedAndSaved()
        Dim table = TestDb.Table(AutoprovConsts.dbTables.Params)
        ' Takes the first message type from 1 to 4 with no lcid 0 row, so this row's grid entry
        ' can be found by its GUID; First throws if all four are taken. Finally deletes the row
        ' again whatever happens.
        Dim messageType = {1, 2, 3, 4}.First(Function(t) SQL2.SELECT_COUNT_FROM_TABLE(table, "lcid='0' AND messageType=" & t) = 0)
        Dim guid = Common.NewGUID(32)
        Dim text = "\Errors\Text=" & guid
        ' Error params are saved with an empty scheme GUID and the lcid "0".
        Assert.True(AutoprovLibs.v2.Queries2.Params.Save(guid, "", 1, AutoprovConsts.ParamsTypes.ParamsOnErrorMessages, "0", text, messageType, 0, False))
        Try
            Dim b = SignedIn(Enums.AgentType.Admin, "45;46", "")
            b.Get("/editor/phone_params/errorParams.aspx")
            ' The title is matched only by its start, "Edit".
            Dim m = Regex.Match(Row(b, guid), "<input type=""image"" name=""([^""]+)"" title=""Edit")
            Assert.True(m.Success)
            b.PostBack(New Dictionary(Of String, String) From {{m.Groups(1).Value & ".x", "1"}, {m.Groups(1).Value & ".y", "1"}})
            Press(b, "Update", New Dictionary(Of String, String) From {{FieldName(b.Last.Text, "TB_params"), text & "::" & vbCrLf & "\Errors\Shown=1"}})
            Assert.Equal(text & "::\Errors\Shown=1", CStr(SQL2.SELECT_SCALAR_FROM_TABLE(table, "params", "GUID='" & guid & "'", GetType(String))))
        Finally
            SQL2.DELETE_FROM_TABLE(table, guid, "GUID")
        End Try
    End Sub

    <Fact>
    Public Sub MessageToAGroupsPhonesIsStored()
        Dim g = NewScheme("Msg " & Common.NewGUID(6))
        Dim groupGUID = Common.NewGUID(32)
        Dim b = SignedIn(Enums.AgentType.Admin, "34", "")
        ' level=2 with both sid and gid set and aid empty addresses the group's phones.
        b.Get(String.Format("/editor/phone_params/messageEditor.aspx?level=2&sid={0}&gid={1}&aid=", g, groupGUID))
        ' The editor text is posted URI-escaped and must be stored unescaped, with the width of
        ' 400 beside it.
        Press(b, "Next", New Dictionary(Of String, String) From {{"ctl00$cph_01$rEditor", Uri.EscapeDataString("<p>Restart, please</p>")}, {"ctl00$cph_01$tBox_Width", "400"}})
        Dim row As DataRow = AutoprovLibs.v2.Queries2.PollMessages.GetLastMessage(AutoprovConsts.Intern.MessageLevel.Group, g, groupGUID, "")
        Assert.NotNull(row)
        Assert.Equal("<p>Restart, please</p>", CStr(row("Message")))
        Assert.Equal(400, CInt(row("Width")))
        ' The message row also carries the scheme's GUID, looked up here by the group GUID.
        Assert.Equal(g, CStr(SQL2.SELECT_SCALAR_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.db_PollMessages), "SchemeGUID", "GroupGUID='" & groupGUID & "'", GetType(String))))
        ' Reopened, the editor shows the last message.
        Assert.Contains(Uri.EscapeDataString("<p>Restart, please</p>"), b.Get(String.Format("/editor/phone_params/messageEditor.aspx?level=2&sid={0}&gid={1}&aid=", g, groupGUID)).Text)
    End Sub

    <Fact>
    Public Sub MessageIsNotStoredWithoutTheSendRight()
        Dim g = NewScheme("NoMsg " & Common.NewGUID(6))
        ' With right 21 alone, pressing Next stores no scheme-level message.
        Dim b = SignedIn(Enums.AgentType.Admin, "21", "")
        b.Get("/editor/phone_params/messageEditor.aspx?level=1&sid=" & g)
        b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$rEditor", "x"}, {"ctl00$cph_01$btn_Next.x", "1"}, {"ctl00$cph_01$btn_Next.y", "1"}})
        Assert.Null(AutoprovLibs.v2.Queries2.PollMessages.GetLastMessage(AutoprovConsts.Intern.MessageLevel.Scheme, g, "", ""))
    End Sub

    <Fact>
    Public Sub StructuredEditorSavesParamsAndReadsThemBack()
        Dim g = NewScheme("Editor " & Common.NewGUID(6))
        Dim b = SignedIn(Enums.AgentType.Admin, "43;44", "")
        ' The editor lists account sections by data-value, spelled AccountManagment_0 as the page
        ' spells it.
        Dim r = b.Get("/editor/phone_params/paramsEditor.aspx?sid=" & g)
        Assert.Contains("data-value=""AccountManagment_0""", r.Text)
        Const uc As String = "ctl00$cph_01$uc_General$"
        ' Each parameter posts a radio choice and a value field. The last assert of the test maps
        ' radAllways to NEVER, radExists to EXISTS, radDefaultValue to DEFAULTVALUE, and a
        ' parameter never posted (RingTone) to ALWAYS.
        r = Press(b, "Save", New Dictionary(Of String, String) From {
            {uc & "group__System_PhoneName", "radAllways__System_PhoneName"}, {uc & "tBox__System_PhoneName", "Desk phone"},
            {uc & "group__System_AutoStart", "radExists__System_AutoStart"}, {uc & "cBox__System_AutoStart", "on"},
            {uc & "group__System_Notes", "radAllways__System_Notes"}, {uc & "tBox__System_Notes", "line one" & vbCrLf & "line two"},
            {uc & "group__System_MaxProxies", "radDefaultValue__System_MaxProxies"},
            {"ctl00$cph_01$uc_AccountManagment_0$group__Accounts_Account_Server", "radAllways__Accounts_Account_Server"},
            {"ctl00$cph_01$uc_AccountManagment_0$tBox__Accounts_Account_Server", "sip.test"}})
        ' A successful save redirects with 302; Follow then loads the target, which shows the
        ' saved values.
        Assert.Equal(302, r.Status)
        Dim saved = New AutoprovLibs.v2.libParams(AutoprovLibs.v2.Queries2.Params.getParams(g, AutoprovConsts.ParamsTypes.XmlParametersEditor))
        Assert.Equal("Desk phone", saved.GetParamValue("\System\PhoneName"))
        Assert.Equal("1", saved.GetParamValue("\System\AutoStart"))
        Assert.Equal("line one::line two", saved.GetParamValue("\System\Notes"))
        ' MaxProxies reads "1" although no value was posted for it, chosen by radDefaultValue.
        Assert.Equal("1", saved.GetParamValue("\System\MaxProxies"))
        Assert.Equal("sip.test", saved.GetParamValue("\Accounts\Account_0\Server"))
        Assert.Equal("", saved.GetParamValue("\System\RingTone"))
        ' The ?. gives Nothing for a name missing from the skip list, which would fail the array
        ' comparison.
        Assert.Equal({"NEVER", "EXISTS", "DEFAULTVALUE", "ALWAYS"}, {"\System\PhoneName", "\System\AutoStart", "\System\MaxProxies", "\System\RingTone"}.Select(Function(n) saved.AprSkipList.Find(Function(x) x.Name = n)?.Value).ToArray)

        r = b.Follow()
        Assert.Contains("value=""Desk phone""", r.Text)
        Assert.Contains("value=""sip.test""", r.Text)
    End Sub

    <Fact>
    Public Sub StructuredEditorSavesNothingWithoutTheEditRight()
        Dim g = NewScheme("Editor " & Common.NewGUID(6))
        ' With right 43 alone the editor opens, but the save answers 200 instead of the 302 seen
        ' with "43;44", and nothing is stored.
        Dim b = SignedIn(Enums.AgentType.Admin, "43", "")
        b.Get("/editor/phone_params/paramsEditor.aspx?sid=" & g)
        Dim r = Press(b, "Save", New Dictionary(Of String, String) From {
            {"ctl00$cph_01$uc_General$group__System_PhoneName", "radAllways__System_PhoneName"}, {"ctl00$cph_01$uc_General$tBox__System_PhoneName", "Desk phone"}})
        Assert.Equal(200, r.Status)
        Assert.Equal("", New AutoprovLibs.v2.libParams(AutoprovLibs.v2.Queries2.Params.getParams(g, AutoprovConsts.ParamsTypes.XmlParametersEditor)).GetParamValue("\System\PhoneName"))
    End Sub

    <Fact>
    Public Sub SchemeListAsJsonHoldsTheSavedSchemesOnlyForASession()
        Dim tag As String = Common.NewGUID(6)
        Dim g = {NewScheme("J" & tag & " one"), NewScheme("K" & tag & " two")}
        Dim b = SignedIn(Enums.AgentType.dealer, "21", String.Join(";", g))
        Dim r = b.Get("/handlers/schemes/getSchemes.ashx")
        Assert.StartsWith("[{", r.Text)
        ' Each object starts with GUID and then Description, in that order.
        Assert.Contains(String.Format("{{""GUID"":""{0}"",""Description"":""J{1} one"",", g(0), tag), r.Text)
        ' InRange from 0 up to K's index requires "J…one" to be present and to come before
        ' "K…two"; a missing J gives -1, which fails.
        Assert.InRange(r.Text.IndexOf("J" & tag & " one"), 0, r.Text.IndexOf("K" & tag & " two"))
        Assert.Contains("K" & tag & " two", b.Get("/handlers/schemes/getSchemes.ashx?alpha_index=k").Text)
        Assert.DoesNotContain("J" & tag & " one", b.Last.Text)
        ' A browser without a session gets an empty array.
        Assert.Equal("[]", Harness.Browser().Get("/handlers/schemes/getSchemes.ashx").Text)
        ' A dealer holding both schemes but only right 41 also gets an empty array.
        Assert.Equal("[]", SignedIn(Enums.AgentType.dealer, "41", String.Join(";", g)).Get("/handlers/schemes/getSchemes.ashx").Text)
    End Sub

    <Fact>
    Public Sub KendoSchemeListExportsAndReloads()
        Dim desc = "Kendo " & Common.NewGUID(6)
        Dim g = NewScheme(desc)
        Dim b = SignedIn(Enums.AgentType.dealer, "21;22", g)
        Dim r = b.Get("/temp_dev/schemes/kendoSchemes.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("handlers/schemes/getSchemes.ashx", r.Text)
        ' hid_postbackType "0" asks for an export, so the response body is a serialized data set
        ' whose schemes table holds this scheme.
        r = b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$hid_postbackType", "0"}, {"ctl00$cph_01$hid_schemeGUID", g}, {"ctl00$cph_01$hid_description", "k"}, {"ctl00$cph_01$btn_postbackAction", ""}})
        Assert.Equal(desc, CStr(Data.DeserializeDataset(r.Body, True, "EXPORT_KEY_PLACEHOLDER").Tables(TestDb.Table(AutoprovConsts.dbTables.Schemes)).Rows(0)("Description")))
        b.Get("/temp_dev/schemes/kendoSchemes.aspx")
        ' hid_postbackType "1" sends a restart poll for the scheme.
        r = b.PostBack(New Dictionary(Of String, String) From {{"ctl00$cph_01$hid_postbackType", "1"}, {"ctl00$cph_01$hid_schemeGUID", g}, {"ctl00$cph_01$btn_postbackAction", ""}})
        Assert.Contains("Restart poll sent successfully", r.Text)
    End Sub

    <Fact>
    Public Sub DevelopmentParamsEditorShowsTheTemplateAndSavesTheFixedScheme()
        ' The development page works on this one fixed scheme, which is read back after the save.
        Const scheme As String = "06b9e12f91ca497daa7f6c241aea60ea"
        Dim b = Harness.Browser()
        Dim r = b.Get("/temp_dev/readBaseParams.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("<ul id=""ul_params""><li>General</li><li>Login</li><li>Brand</li><li>Account 0</li></ul>", r.Text)
        Assert.Contains("G.722", r.Text)
        Assert.Matches("<input[^>]*checked=""checked""[^>]*data-code=""0""", r.Text)   ' codec 0 of the value "0 8 -9" is enabled
        ' Ticking both the skip-list box and the value box of LogCalls stores the value 1 with
        ' skip-list NEVER.
        r = b.PostBack(New Dictionary(Of String, String) From {{"cbox_skiplist_General_System_LogCalls", "on"}, {"General_System_LogCalls", "on"}, {"btn_save", "s a v e"}})
        Assert.Contains("Scheme params saved successfully", r.Text)
        Dim saved = AutoprovLibs.v2.libParams.GetParams(scheme)
        Assert.Equal("1", saved.GetParamValue("\System\LogCalls"))
        Assert.Equal("NEVER", saved.AprSkipList.Find(Function(x) x.Name = "\System\LogCalls").Value)
    End Sub

    <Fact>
    Public Sub XmlEditorShowsTheSampleFileAsATree()
        ' The page needs no session; the sample file's nodes are drawn as items carrying their
        ' text and value, and for AutoStart also a node id and a datatype.
        Dim r = Harness.Browser().Get("/temp_dev/xmlEditor/xmlEditor.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("data-text=""PhoneName"" data-value=""Softphone""", r.Text)
        Assert.Matches("data-text=""AutoStart"" data-value=""true"" data-a-nodeid=""\w+"" data-a-datatype=""1""", r.Text)
        Assert.Contains("data-text=""Account_0""", r.Text)
    End Sub

End Class
