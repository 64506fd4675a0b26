Imports System.Text.RegularExpressions
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>Issue 7: the provisioning logs (J44), the polling chart pages (J45), the polling handler (J46) and
''' the sales chart page (J47), through the hosted site on rows the tests write.</summary>
Public Class LogsTests

    Public Sub New()
        TestDb.Ready()
    End Sub

    Private Shared Function NewGuid() As String
        Return Common.NewGUID(32)
    End Function

    ''' <summary>A browser on the site with a test-built licence and the test database, signed in as an agent
    ''' of the given type holding the given rights.</summary>
    Private Shared Function SignedIn(agentType As Enums.AgentType, rights As String, schemes As String) As Browser
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
        Dim b = Harness.Browser()
        b.Invoke(GetType(Site), "SignIn", NewGuid(), agentType, rights, schemes)
        Return b
    End Function

    ''' <summary>A poll of the licence for the scheme, minutesAgo by the database's clock.</summary>
    Private Shared Sub AddPoll(schemeGUID As String, licID As String, minutesAgo As Integer)
        Dim dbNow As Date = CDate(SQL2.GetScalar("SELECT NOW()"))
        Assert.True(SQL2.SaveRow(TestDb.Table(AutoprovConsts.dbTables.ninja_polls), New List(Of SQL2.FieldValue) From {
            New SQL2.FieldValue("LICID", licID), New SQL2.FieldValue("SchemeGUID", schemeGUID),
            New SQL2.FieldValue("robotimestamp", dbNow.AddMinutes(-minutesAgo))}, "GUID", "", True))
    End Sub

    Private Shared Function PollCounts(json As String) As Integer()
        Return Regex.Matches(json, """PollCount"":(\d+)").Cast(Of Match).Select(Function(m) CInt(m.Groups(1).Value)).Where(Function(n) n > 0).ToArray
    End Function

    <Fact>
    Public Sub PollingHandlerCountsDistinctLicencesPerSliceWithinThePeriod()
        Dim scheme = NewGuid()
        AddPoll(scheme, "L1", 10) : AddPoll(scheme, "L1", 10) : AddPoll(scheme, "L2", 10)
        AddPoll(scheme, "L3", 40)
        AddPoll(scheme, "L4", 180)
        AddPoll(NewGuid(), "L5", 10)
        Dim b = SignedIn(Enums.AgentType.Admin, "", "")

        Dim r = b.Get("/handlers/stats/polling.ashx?sid=" & scheme & "&period=1&interval=300")
        Assert.Equal(200, r.Status)
        ' Oldest slice first: L3 alone, then L1 (twice) and L2 counted once each; L4 is before the hour.
        Assert.Equal({1, 2}, PollCounts(r.Text))
        ' The hour is padded with empty 5-minute slots.
        Assert.True(Regex.Matches(r.Text, """PollCount"":0").Count >= 10, r.Text)

        r = b.Get("/handlers/stats/polling.ashx?sid=" & scheme & "&period=6&interval=300")
        Assert.Equal({1, 1, 2}, PollCounts(r.Text))
    End Sub

    <Fact>
    Public Sub PollingHandlerWithoutSessionAnswersNothing()
        Dim scheme = NewGuid()
        AddPoll(scheme, "L1", 5)
        Harness.Invoke(GetType(Site), "UseTestDatabase")
        Dim r = Harness.Browser().Get("/handlers/stats/polling.ashx?sid=" & scheme)
        Assert.Equal(200, r.Status)
        Assert.Equal("", r.Text)
    End Sub

End Class
