Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Web
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>The files the pages load in a browser: scripts, style sheets and images (image buttons too) of the laid-out site.</summary>
Public Class StaticFilesTests

    ''' <summary>
    ''' Only readies the database; the single test places its own licence and database.
    ''' </summary>
    Public Sub New()
        TestDb.Ready()
    End Sub

    <Fact>
    Public Sub EveryScriptStyleSheetAndImageThePagesNameIsAFileOfTheSite()
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, True, False, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
        Dim sid = Common.NewGUID(32)
        ' Saves a scheme with a random 32-character id so that the pages taking sid have data to
        ' render.
        Assert.True(AutoprovLibs.v2.Queries2.Schemes.Save(sid, "Static " & sid.Substring(0, 6), 1, 0, "", 0, 30, 0, AutoprovConsts.Polls.None, 1, "", 0, "", 0, New Date(1899, 12, 31), 0, 0, 0, 0, 0, AutoprovConsts.fetchUrlSequence.PrimaryServer, 0, True))
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "", sid)

        ' Collects every file that cannot be found, so one run reports all of them instead of
        ' stopping at the first.
        Dim missing As New List(Of String)
        For Each page In {"/editor/builder/login.aspx", "/editor/wizard/wizard.aspx", "/editor/builder/popupLoading.aspx",
                          "/editor/builder/editor.aspx", "/editor/phone_params/schemes.aspx", "/editor/phone_params/groups.v2.aspx?sid=" & sid,
                          "/editor/phone_params/accounts.aspx?sid=" & sid, "/editor/phone_params/contacts.aspx?sid=" & sid,
                          "/editor/phone_params/paramsEditor.aspx?sid=" & sid, "/editor/stats/statsPollingScheme.aspx?sid=" & sid,
                          "/editor/stats/statsPollingAll.aspx", "/editor/licensing/licenseStats.aspx", "/temp_dev/schemes/kendoSchemes.aspx",
                          "/editor/system/license.aspx"}
            ' Login and wizard pages are fetched through a fresh browser; every other page goes
            ' through the signed-in one.
            Dim r = If(page Like "*/login.aspx" OrElse page Like "*/wizard.aspx", Harness.Browser(), b).Get(page)
            Assert.True(r.Status = 200, page & " answered " & r.Status)
            ' Captures double-quoted src or href values of script, link, img and input tags;
            ' single-quoted or unquoted attributes are not matched.
            For Each m As Match In Regex.Matches(r.Text, "<(?:script|link|img|input)\b[^>]*?\s(?:src|href)=""([^""]+)""", RegexOptions.IgnoreCase)
                ' Resolves the value against the page on the placeholder host "site", after
                ' HtmlDecode turns "&amp;" into "&"; for example, "../../img/x.png" on
                ' /editor/builder/login.aspx becomes /img/x.png.
                Dim url As New Uri(New Uri("http://site" & page), HttpUtility.HtmlDecode(m.Groups(1).Value))
                ' Skips external hosts, template values holding "{", and dynamic .aspx, .ashx and
                ' .axd targets.
                If url.Host <> "site" OrElse m.Groups(1).Value.Contains("{") OrElse Regex.IsMatch(url.AbsolutePath, "\.(aspx|ashx|axd)$", RegexOptions.IgnoreCase) Then Continue For
                ' Unescapes %20 and the like, then trims the leading slash, because Path.Combine
                ' would otherwise treat the rooted path as absolute and drop the site folder.
                If Not File.Exists(Path.Combine(Harness.Shared.Site, Uri.UnescapeDataString(url.AbsolutePath).TrimStart("/"c))) Then missing.Add(page & ": " & m.Groups(1).Value)
            Next
        Next
        Assert.True(missing.Count = 0, String.Join(vbLf, missing))
    End Sub

End Class
