Imports System.IO
Imports System.Web
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>The editor frame and login, through the real pages with a test-built Web2 licence.</summary>
Public Class ShellTests

    Public Sub New()
        TestDb.Ready()
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
    End Sub

    ' --- steps run inside the host ---

    Public Shared Function LoginCaptcha() As String
        ' Reads the login captcha from the current session, so it only works inside a request
        ' context in the host; CStr turns a missing entry into "", which is what the first login
        ' test expects after a successful login.
        Return CStr(HttpContext.Current.Session("SessionLoginCaptcha"))
    End Function

    ''' <summary>The session loses its captcha, as an expired one does.</summary>
    Public Shared Sub ForgetCaptcha()
        ' After this, LoginCaptcha yields "", so a later post of an empty captcha field would
        ' match the empty text if the login page compared the two naively; the refusal test relies
        ' on this case.
        HttpContext.Current.Session.Remove("SessionLoginCaptcha")
    End Sub

    ''' <summary>Dates the placed licence back by that many days.</summary>
    Public Shared Sub AgeLicence(days As Integer)
        ' The licence lives in Application state and is changed in place, so every later request
        ' in the host sees the new date; the expiry test relies on 360 days back still falling
        ' inside the validity and 370 days back falling outside it.
        CType(HttpContext.Current.Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic).licenseDate = Today.AddDays(-days)
    End Sub

    ''' <summary>A client licence with two primary servers.</summary>
    Public Shared Sub PlaceClientLicence()
        ' Replaces the default Web2 licence with a client licence and then adds two primary
        ' servers to that same object, so the editor frame can list them.
        Site.PlaceLicence(HelpersAutoprov.XLicense.Enums.ServerType.Client, False, False, "http://127.0.0.1:1/")
        Dim lic = CType(HttpContext.Current.Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
        For Each n In {"A", "B"}
            ' New String with a 32 count repeats one letter, giving GUIDs "aaaa…a" and "bbbb…b";
            ' the URLs end in "/A/" and "/B/", which the frame test searches for.
            lic.PrimaryServers.Add(New HelpersAutoprov.XLicense.LicPrimaryServer With {.ServerGUID = New String(n.ToLower()(0), 32), .Description = "Server " & n, .AutoprovURL = "http://127.0.0.1:1/" & n & "/", .Enabled = True})
        Next
    End Sub

    ''' <summary>The session's current primary server: the licence's n-th.</summary>
    Public Shared Sub ChoosePrimaryServer(n As Integer)
        ' The index is zero-based, so ChoosePrimaryServer(1) selects server B, the one the frame
        ' test then expects in green.
        HttpContext.Current.Session("Session_PrimaryServer") = CType(HttpContext.Current.Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic).PrimaryServers(n)
    End Sub

    ' --- helpers ---

    ''' <summary>Opens the login page and logs in with the captcha of the session (or the one given).</summary>
    Private Shared Function LogIn(b As Browser, loginName As String, loginPsw As String, Optional captcha As String = Nothing) As HostResponse
        ' The page is fetched first so that the session holds a fresh captcha and the browser has
        ' form state for the postback.
        Dim r = b.Get("/editor/builder/login.aspx")
        Assert.Equal(200, r.Status)
        ' When no captcha is passed, If takes the session's own captcha through the host; passing
        ' any other text, such as "????", gives a wrong one.
        Return b.PostBack(New Dictionary(Of String, String) From {
            {"tbox_loginname", loginName}, {"tbox_loginpsw", loginPsw},
            {"tbox_captcha", If(captcha, CStr(b.Invoke(GetType(ShellTests), "LoginCaptcha")))}, {"btn_login", "Login"}})
    End Function

    ''' <summary>
    ''' Creates an agent with the given rights, a semicolon-separated list such as "21;61", and the
    ''' password "pw"; the random 8-character suffix keeps agents from separate tests apart.
    ''' </summary>
    Private Shared Function NewAgent(rights As String) As String
        Dim name As String = "shell_" & Common.NewGUID(8)
        Assert.True(AutoprovLibs.v2.Queries2.Agents.Save(Common.NewGUID(32), 1, 0, rights, True, "", True, name, "pw", True, "F", "L", "", 0, True))
        Return name
    End Function

    ''' <summary>
    ''' A 200 answer means the session counts as logged in; an unknown session gets a 302 to the
    ''' error page instead.
    ''' </summary>
    Private Shared Function EditorOpens(b As Browser) As Boolean
        Return b.Get("/editor/builder/editor.aspx").Status = 200
    End Function

    <Fact>
    Public Sub LoginWithTheDefaultAgentAndTheSessionsCaptchaLandsOnTheFirstPageItMaySee()
        ' A new database: the first page request creates the tables and the default agent admin/admin.
        SQL2.ExecuteCommand("DROP TABLE IF EXISTS `" & TestDb.Table(AutoprovConsts.dbTables.Agents) & "`")
        ' Without the agents table, this first request to the login page is what creates the
        ' default agent the login then uses.
        Dim b = Harness.Browser()
        Dim r = LogIn(b, "admin", "admin")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/editor/phone_params/schemes.aspx", r.Location) ' a super-admin may see every page
        Assert.True(EditorOpens(b))
        ' The captcha is cleared by the successful login, so the same session cannot reuse it.
        Assert.Equal("", CStr(b.Invoke(GetType(ShellTests), "LoginCaptcha")))
    End Sub

    <Fact>
    Public Sub LoginRefusesAWrongCaptchaAndAWrongPassword()
        Dim name = NewAgent("21")
        Dim b = Harness.Browser()
        Dim r = LogIn(b, name, "pw", "????")
        Assert.Equal(200, r.Status)
        Assert.Null(r.Location)
        Assert.False(EditorOpens(b))

        ' LogIn reloads the page, so this attempt carries the new, correct captcha and fails only
        ' because of the password.
        r = LogIn(b, name, "wrong")
        Assert.Equal(200, r.Status)
        Assert.Null(r.Location)
        Assert.False(EditorOpens(b))

        ' A session without a captcha takes no empty one.
        b.Get("/editor/builder/login.aspx")
        b.Invoke(GetType(ShellTests), "ForgetCaptcha")
        r = b.PostBack(New Dictionary(Of String, String) From {{"tbox_loginname", name}, {"tbox_loginpsw", "pw"}, {"tbox_captcha", ""}, {"btn_login", "Login"}})
        Assert.Null(r.Location)
        Assert.False(EditorOpens(b))

        ' A correct attempt after three refusals still succeeds, so the refusals lock nothing.
        r = LogIn(b, name, "pw")
        Assert.EndsWith("/editor/phone_params/schemes.aspx", r.Location)
    End Sub

    <Fact>
    Public Sub LoginLandsOnTheFirstPageTheRightsAllowElseOnTheEmptyStartPage()
        ' Each agent logs in through a separate browser, so no session carries over; rights
        ' "52;61" land on messages, "72;81" on import/export, and no rights land on the editor
        ' frame itself.
        Assert.EndsWith("/editor/phone_params/messages.aspx", LogIn(Harness.Browser(), NewAgent("52;61"), "pw").Location)
        Assert.EndsWith("/editor/system/importExport.aspx", LogIn(Harness.Browser(), NewAgent("72;81"), "pw").Location)
        Dim b = Harness.Browser()
        Assert.EndsWith("/editor/builder/editor.aspx", LogIn(b, NewAgent(""), "pw").Location)
        ' The empty start page in the editor frame, with no menu entry
        Dim r = b.Follow()
        Assert.Equal(200, r.Status)
        Assert.Contains("div_topBanner", r.Text)
        Assert.DoesNotContain("ico48_", r.Text)
    End Sub

    <Fact>
    Public Sub LoginWithAnExpiringOrExpiredLicenceTellsSoBeforeTheStartPage()
        Dim name = NewAgent("61")
        ' Runs inside the host because the licence is held in Application state there.
        Harness.Invoke(GetType(ShellTests), "AgeLicence", 360)
        Dim r = LogIn(Harness.Browser(), name, "pw")
        Assert.Equal(200, r.Status)
        Assert.Contains("Your license will expire in ", r.Text)
        ' Instead of redirecting, the login answers 200 with the warning and a link on to the logs
        ' page.
        Assert.Contains("../../editor/logs/logs.aspx", r.Text)
        Harness.Invoke(GetType(ShellTests), "AgeLicence", 370)
        r = LogIn(Harness.Browser(), name, "pw")
        Assert.Contains("Your license has expired (since ", r.Text)
    End Sub

    <Fact>
    Public Sub CaptchaImageIsAPngOfTheAskedSize()
        Dim b = Harness.Browser()
        b.Get("/editor/builder/login.aspx")
        ' Each entry is {asked width, asked height, expected width, expected height}; the second
        ' entry asks for no size and expects 64×24.
        For Each size In {New Integer() {96, 36, 96, 36}, New Integer() {0, 0, 64, 24}}
            ' A zero width means the request goes without w and h parameters.
            Dim r = b.Get(If(size(0) > 0, String.Format("/editor/builder/captcha.aspx?w={0}&h={1}", size(0), size(1)), "/editor/builder/captcha.aspx"))
            Assert.Equal(200, r.Status)
            Assert.StartsWith("image/png", r.Header("Content-Type"))
            Using img = Drawing.Image.FromStream(New MemoryStream(r.Body))
                Assert.Equal(size(2), img.Width)
                Assert.Equal(size(3), img.Height)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub KeepAlivePageReloadsTheCaptchaEveryMinute()
        Dim r = Harness.Browser().Get("/editor/builder/autoReloader.aspx")
        Assert.Equal(200, r.Status)
        ' The keep-alive page reloads a 1×1 captcha with a changing counter appended, so the
        ' request is not served from cache, once a minute.
        Assert.Contains("captcha.aspx?w=1&h=1&tmp='+ cReload", r.Text)
        Assert.Contains("setTimeout(keepAlive, 1*1000*60)", r.Text)
        Assert.Contains("<img id=""img_reload""", r.Text)
    End Sub

    <Fact>
    Public Sub ErrorPageClearsTheSessionAndShowsTheMessageEncoded()
        Dim b = SignedIn(Enums.AgentType.Admin, "21")
        Assert.True(EditorOpens(b))
        ' Opening the error page ends the session, so the next editor request fails and is
        ' redirected back to the error page, as the check on the last location shows.
        Dim r = b.Get("/editor/builder/error.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("top.location.href='../../editor/builder/login.aspx'", r.Text)
        Assert.False(EditorOpens(b))
        Assert.Equal("/editor/builder/error.aspx", b.Last.Location)

        ' Builds base64url without padding: "+" becomes "-", "/" becomes "_" and trailing "=" are
        ' removed; the decoded "<b>Stop</b>" must come back HTML-encoded.
        Dim e = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("<b>Stop</b>")).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
        r = b.Get("/editor/builder/error.aspx?e=" & e)
        Assert.Contains("&lt;b&gt;Stop&lt;/b&gt;", r.Text)
        ' The popup variant sends its opener to the error page and closes itself.
        r = b.Get("/editor/builder/error.aspx?is_popup_window=true")
        Assert.Contains("window.opener.location.href = '../../editor/builder/error.aspx'; window.close();", r.Text)
    End Sub

    <Fact>
    Public Sub EditorFrameShowsOnlyTheMenuEntriesTheRightsAllow()
        ' Rights "21;61" show only the schemes and logs entries; the command icon is absent for an
        ' Admin.
        Dim b = SignedIn(Enums.AgentType.Admin, "21;61")
        Dim r = b.Get("/editor/builder/editor.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("editor/phone_params/schemes.aspx", r.Text)
        Assert.Contains("editor/logs/logs.aspx", r.Text)
        Assert.DoesNotContain("editor/system/agents.aspx", r.Text)
        Assert.DoesNotContain("editor/phone_params/messages.aspx", r.Text)
        Assert.DoesNotContain("editor/licensing/licenseKeys.aspx", r.Text)
        Assert.DoesNotContain("ico32_cmd.png", r.Text)
        Assert.Contains("var orig_seconds = ", r.Text) ' SESSION_TIMEOUT_MINUTES > 0: the countdown, no keep-alive frame
        Assert.DoesNotContain("autoReloader.aspx", r.Text)
    End Sub

    <Fact>
    Public Sub EditorFrameListsThePrimaryServersWithTheSessionsOneInGreen()
        ' The client licence with servers A and B is placed before signing in, so the frame lists
        ' both.
        Harness.Invoke(GetType(ShellTests), "PlaceClientLicence")
        Dim b = SignedIn(Enums.AgentType.Admin, "21")
        Dim r = b.Get("/editor/builder/editor.aspx")
        Assert.Equal(200, r.Status)
        ' Both servers start gray while the session has no primary server of its own.
        Assert.Contains("autoprov url: http://127.0.0.1:1/<br><span style='color:gray'>Primary server: ""<b><a href='http://127.0.0.1:1/A/?echo'", r.Text)
        Assert.Contains("<span style='color:gray'>Primary server: ""<b><a href='http://127.0.0.1:1/B/?echo'", r.Text)
        ' Choosing index 1 makes B the session's server, which the frame then shows in green.
        b.Invoke(GetType(ShellTests), "ChoosePrimaryServer", 1)
        Assert.Contains("<span style='color:green'>Primary server: ""<b><a href='http://127.0.0.1:1/B/?echo'", b.Get("/editor/builder/editor.aspx").Text)
    End Sub

    <Fact>
    Public Sub EditorFrameSendsAnUnknownSessionToTheErrorPage()
        ' A fresh browser has no logged-in session.
        Dim r = Harness.Browser().Get("/editor/builder/editor.aspx")
        Assert.Equal(302, r.Status)
        Assert.Equal("/editor/builder/error.aspx", r.Location)
    End Sub

    <Fact>
    Public Sub SiteRootAndPopupLoadingPagesAnswer()
        Dim r = Harness.Browser().Get("/index.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("id=""form1""", r.Text)
        r = Harness.Browser().Get("/editor/builder/popupLoading.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("loading48.gif", r.Text)
    End Sub

    <Fact>
    Public Sub CmdPageIsRefusedToAnAgentBelowSuperAdmin()
        ' Replaces the constructor's licence before signing in; the page still answers 200 but
        ' without the command box.
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, True, "http://127.0.0.1:1/")
        Dim b = SignedIn(Enums.AgentType.Admin, "21")
        Dim r = b.Get("/editor/builder/cmd.aspx")
        Assert.Equal(200, r.Status)
        Assert.DoesNotContain("tbox_cmd", r.Text)
        Assert.DoesNotContain("ico32_cmd.png", b.Get("/editor/builder/editor.aspx").Text)
    End Sub

    <Fact>
    Public Sub CmdPageShowsTheServiceBufferToTheVendorsSuperAdmin()
        Using svc As New ServiceStandIn()
            Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, True, svc.Url)
            Dim b = SignedIn(Enums.AgentType.SuperAdmin, "")
            Assert.Contains("href=""cmd.aspx"" target=""_blank""", b.Get("/editor/builder/editor.aspx").Text)

            Dim r = b.Get("/editor/builder/cmd.aspx")
            Assert.Equal(200, r.Status)
            Assert.Contains("tbox_cmd", r.Text)
            ' Posts the command form; the answer lists the buffered request path and a timestamp
            ' in the form yyyy-MM-dd HH:mm:ss.
            r = b.PostBack(New Dictionary(Of String, String) From {{"tbox_cmd", "ShowBufferHttpIncomingRequests"}, {"btn_cmd", "execute"}})
            Assert.Equal(200, r.Status)
            Assert.Contains("<span>/svc.aspx?cmd=ShowBufferHttpIncomingRequests</span>", r.Text)
            Assert.Matches("<span>\d{4}-\d\d-\d\d \d\d:\d\d:\d\d</span>", r.Text)
        End Using
    End Sub

End Class
