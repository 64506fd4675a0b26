Imports System.Text.RegularExpressions
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>The provisioning logs, the polling chart pages, the polling handler and
''' the sales chart page, through the hosted site on rows the tests write.</summary>
Public Class LogsTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for every test, so each test starts on a readied
    ''' test database, with a Web2 licence placed with an empty service address and the site
    ''' switched to the test database before any request.
    ''' </summary>
    Public Sub New()
        TestDb.Ready()
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
    End Sub

    ''' <summary>
    ''' Tests take only the first six characters of this value to make user names that no other row
    ''' is likely to share, so the Contains and DoesNotContain checks on page text match only this
    ''' test's rows.
    ''' </summary>
    Private Shared Function NewGuid() As String
        Return Common.NewGUID(32)
    End Function

    ''' <summary>A poll of the licence for the scheme, minutesAgo by the database's clock.</summary>
    Private Shared Sub AddPoll(schemeGUID As String, licID As String, minutesAgo As Integer)
        ' The time comes from the database's NOW() and not the test machine's clock, so minutesAgo
        ' is counted on the database's clock; e.g. minutesAgo 180 stores a poll three hours back,
        ' outside period=1 but inside period=6.
        Dim dbNow As Date = CDate(SQL2.GetScalar("SELECT NOW()"))
        ' Asserting on SaveRow's result makes a failed insert stop the test here instead of
        ' showing up later as a wrong count in the handler's answer.
        Assert.True(SQL2.SaveRow(TestDb.Table(AutoprovConsts.dbTables.ninja_polls), New List(Of SQL2.FieldValue) From {
            New SQL2.FieldValue("LICID", licID), New SQL2.FieldValue("SchemeGUID", schemeGUID),
            New SQL2.FieldValue("robotimestamp", dbNow.AddMinutes(-minutesAgo))}, "GUID", "", True))
    End Sub

    ''' <summary>
    ''' Takes every "PollCount":n from the handler's JSON in document order and drops the zeros, so
    ''' padding slots vanish and only filled slices are compared; e.g. counts 0,1,0,0,2 become
    ''' {1,2}.
    ''' </summary>
    Private Shared Function PollCounts(json As String) As Integer()
        Return Regex.Matches(json, """PollCount"":(\d+)").Cast(Of Match).Select(Function(m) CInt(m.Groups(1).Value)).Where(Function(n) n > 0).ToArray
    End Function

    ''' <summary>A scheme row and one logged provisioning request of it (the request's username given).</summary>
    Private Shared Function AddSchemeWithLog(description As String, username As String, Optional pollTimer As Integer = 0) As String
        ' The scheme's GUID is made here so the log row can refer to it through schemeGUID; the
        ' fixed twenty-letter licence key lets the logs test look for its masked form.
        Dim scheme = NewGuid()
        Assert.True(SQL2.SaveRow(TestDb.Table(AutoprovConsts.dbTables.Schemes), New List(Of SQL2.FieldValue) From {
            New SQL2.FieldValue("Description", description), New SQL2.FieldValue("pollTimer", pollTimer)}, "GUID", scheme, True))
        Assert.True(SQL2.SaveRow(TestDb.Table(AutoprovConsts.dbTables.Logs), New List(Of SQL2.FieldValue) From {
            New SQL2.FieldValue("schemeGUID", scheme), New SQL2.FieldValue("reqUsername", username),
            New SQL2.FieldValue("LicenseKey", "ABCDEFGHIJKLMNOPQRST"), New SQL2.FieldValue("errorIndex", 0)}, "GUID", "", True))
        Return scheme
    End Function

    ''' <summary>
    ''' Counts straight from the Logs table, so the clear test checks what was deleted in the
    ''' database and not only what the page shows.
    ''' </summary>
    Private Shared Function LogCount(scheme As String) As Integer
        Return SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Logs), "schemeGUID='" & scheme & "'")
    End Function

    Private Shared Function ClearButton(html As String) As String
        ' The button is matched by the end of its name, so whatever prefix the page puts in front
        ' need not be known; no match gives Nothing, which the rights test checks.
        Dim m = Regex.Match(html, "name=""([^""]*btn_clearLogs)""")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    <Fact>
    Public Sub LogsPageListsTheLogsOfTheAgentsSchemesAndTheSchemePageOnlyOne()
        Dim userA = "userA_" & NewGuid().Substring(0, 6)
        Dim a = AddSchemeWithLog("Scheme A " & userA, userA)
        Dim userB = "userB_" & NewGuid().Substring(0, 6)
        Dim b = AddSchemeWithLog("Scheme B", userB)
        ' The agent holds both schemes joined with ";", so the all-logs page must list a row of
        ' each.
        Dim browser = SignedIn(Enums.AgentType.Admin, "61", a & ";" & b)

        Dim r = browser.Get("/editor/logs/logs.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains(userA, r.Text)
        Assert.Contains(userB, r.Text)
        ' Scheme names are cut to 12 characters.
        Assert.Contains("Scheme A use...", r.Text)
        ' The licence key is shown masked.
        Assert.Contains("ABCDEFGHxxxxxxxxxxST", r.Text)
        Assert.DoesNotContain("ABCDEFGHIJKLMNOPQRST", r.Text)

        ' With sid set to scheme A, the scheme page must show userA's row and not userB's.
        r = browser.Get("/editor/logs/logsScheme.aspx?sid=" & a)
        Assert.Equal(200, r.Status)
        Assert.Contains(userA, r.Text)
        Assert.DoesNotContain(userB, r.Text)
    End Sub

    <Fact>
    Public Sub ClearingOneSchemesLogsLeavesTheOthers()
        Dim userA = "userA_" & NewGuid().Substring(0, 6)
        Dim a = AddSchemeWithLog("Scheme A", userA)
        Dim b = AddSchemeWithLog("Scheme B", "userB_" & NewGuid().Substring(0, 6))
        ' Unlike the test below, which signs in with "61" alone and gets no clear button, this
        ' agent also holds "62" and gets one.
        Dim browser = SignedIn(Enums.AgentType.Admin, "61;62", a & ";" & b)

        Dim r = browser.Get("/editor/logs/logsScheme.aspx?sid=" & a)
        Dim button = ClearButton(r.Text)
        Assert.NotNull(button)
        ' An image button's click reaches ASP.NET as the posted pair name.x and name.y, so sending
        ' both coordinates presses the clear button.
        r = browser.PostBack(New Dictionary(Of String, String) From {{button & ".x", "5"}, {button & ".y", "5"}})
        Assert.Equal(200, r.Status)

        ' Scheme B's single row must survive, so clearing is limited to the scheme of the page's
        ' sid.
        Assert.Equal(0, LogCount(a))
        Assert.Equal(1, LogCount(b))
        ' The grid is bound again after clearing.
        Assert.DoesNotContain(userA, r.Text)
    End Sub

    <Fact>
    Public Sub AgentWithoutTheDeleteRightGetsNoClearButton()
        Dim user = "user_" & NewGuid().Substring(0, 6)
        Dim a = AddSchemeWithLog("Scheme A", user)
        Dim r = SignedIn(Enums.AgentType.Admin, "61", a).Get("/editor/logs/logsScheme.aspx?sid=" & a)
        Assert.Equal(200, r.Status)
        Assert.Contains(user, r.Text)
        Assert.Null(ClearButton(r.Text))
    End Sub

    <Fact>
    Public Sub PollingChartOfASchemeUsesTheSchemesPollTimerAsSlice()
        ' A pollTimer of 60 is saved on the scheme and must come back as the chart's interval; the
        ' all-schemes page below uses 300 for its five-minute slices.
        Dim a = AddSchemeWithLog("Scheme A", "u", 60)
        Dim r = SignedIn(Enums.AgentType.Admin, "", a).Get("/editor/stats/statsPollingScheme.aspx?sid=" & a)
        Assert.Equal(200, r.Status)
        ' The \b keeps an interval of 600 or 6000 from passing as 60.
        Assert.Matches("interval: 60\b", r.Text)
        Assert.Contains("/handlers/stats/polling.ashx", r.Text)
        ' The page must render the scheme's GUID as the value of its hid_schemeGUID input.
        Assert.Matches("<input[^>]*hid_schemeGUID[^>]*value=""" & a & """", r.Text)
    End Sub

    <Fact>
    Public Sub PollingChartOfAllSchemesUsesFiveMinuteSlices()
        ' With no scheme selected, the page uses 300 as its interval and offers a period value of
        ' 168.
        Dim r = SignedIn(Enums.AgentType.Admin, "", "").Get("/editor/stats/statsPollingAll.aspx")
        Assert.Equal(200, r.Status)
        Assert.Matches("interval: 300\b", r.Text)
        ' The period choices run from one hour to one week.
        Assert.Matches("<input[^>]*rad_period[^>]*value=""168""", r.Text)
    End Sub

    <Fact>
    Public Sub SalesChartPageRenders()
        Dim r = SignedIn(Enums.AgentType.Admin, "", "").Get("/editor/stats/statsScheme.aspx")
        Assert.Equal(200, r.Status)
        Assert.Matches("<div id=""[^""]*div_chart""", r.Text)
    End Sub

    <Fact>
    Public Sub PollingHandlerCountsDistinctLicencesPerSliceWithinThePeriod()
        Dim scheme = NewGuid()
        AddPoll(scheme, "L1", 10) : AddPoll(scheme, "L1", 10) : AddPoll(scheme, "L2", 10)
        AddPoll(scheme, "L3", 40)
        ' At 180 minutes this poll lies outside period=1 but inside period=6, which turns {1,2}
        ' into {1,1,2} in the second request.
        AddPoll(scheme, "L4", 180)
        ' L5 belongs to another scheme GUID, so only the request with an empty sid can count it.
        AddPoll(NewGuid(), "L5", 10)
        Dim b = SignedIn(Enums.AgentType.Admin, "", "")

        ' Period and interval are passed on the query string, the same interval the all-schemes
        ' page renders.
        Dim r = b.Get("/handlers/stats/polling.ashx?sid=" & scheme & "&period=1&interval=300")
        Assert.Equal(200, r.Status)
        ' Oldest slice first: L3 alone, then L1 (twice) and L2 counted once each; L4 is before the hour.
        Assert.Equal({1, 2}, PollCounts(r.Text))
        ' The hour is padded with empty 5-minute slots, on the slices' own times.
        Assert.True(Regex.Matches(r.Text, """PollCount"":0").Count >= 10, r.Text)
        ' Each Date(n) is in milliseconds and a 300-second interval is 300000 ms, so every slot
        ' time must be a multiple of it and none may repeat; e.g. 600000 passes and 600001 fails.
        Dim times = Regex.Matches(r.Text, "Date\((\d+)\)").Cast(Of Match).Select(Function(m) CLng(m.Groups(1).Value)).ToList
        Assert.Equal(times.Count, times.Distinct.Count)
        Assert.All(times, Sub(t) Assert.Equal(0L, t Mod 300000L))

        ' Six hours takes in L4's poll as a third, oldest slice of one licence.
        r = b.Get("/handlers/stats/polling.ashx?sid=" & scheme & "&period=6&interval=300")
        Assert.Equal({1, 1, 2}, PollCounts(r.Text))
        ' No scheme (the "All" chart): every scheme's polls, L5 too.
        Assert.True(PollCounts(b.Get("/handlers/stats/polling.ashx?sid=&period=1&interval=300").Text).Sum() >= 4)
    End Sub

    <Fact>
    Public Sub PollingHandlerWithoutSessionAnswersNothing()
        Dim scheme = NewGuid()
        AddPoll(scheme, "L1", 5)
        ' The fresh browser has no session; only the database switch is repeated, so the handler
        ' answers status 200 with an empty body instead of the scheme's counts.
        Harness.Invoke(GetType(Site), "UseTestDatabase")
        Dim r = Harness.Browser().Get("/handlers/stats/polling.ashx?sid=" & scheme)
        Assert.Equal(200, r.Status)
        Assert.Equal("", r.Text)
    End Sub

End Class
