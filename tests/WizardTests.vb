Imports System.Text.RegularExpressions
Imports System.Web
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>
''' The setup wizards and the MySQL connection check. The wizards rewrite the site's config.ini, which
''' all tests share: every test here ends with the test database stored again (Site.UseTestDatabase) and a Web2 licence.
''' </summary>
Public Class WizardTests
    Implements IDisposable

    ''' <summary>
    ''' Each constant stands as a server GUID in the licence, and the wizard stores it as the
    ''' connection ID, so the tests look for it at the start of a StoredConfig line.
    ''' </summary>
    Private Const ServerA As String = "aaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaa"
    Private Const ServerB As String = "bbbbbbbbbbbbbbbbbbbbbbbbbbbbbbbb"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the test database is made ready before every
    ''' test.
    ''' </summary>
    Public Sub New()
        TestDb.Ready()
    End Sub

    ''' <summary>
    ''' xUnit calls Dispose after each test, even one that failed an assertion, so the next test
    ''' again finds a Web2 licence and the test database stored in config.ini.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
    End Sub

    ' --- steps run inside the host ---

    ''' <summary>A fresh install: config.ini holds no connection.</summary>
    Public Shared Sub ForgetConnections()
        ' Setting AppCheckDB to False here means the True seen after a wizard save can only come
        ' from the wizard.
        Dim conf = AutoprovLibs.v2.Config.GetConfig(True, 0)
        conf.dbConnections.Clear()
        conf.AppCheckDB = False
        AutoprovLibs.v2.Config.SaveConfig(conf)
        ' Runs after SaveConfig, once the emptied list has been written.
        HelpersAutoprov.Application.SetDbConnectionsII(True)
    End Sub

    ''' <summary>A user-hub licence with two enabled primary servers and a disabled one.</summary>
    Public Shared Sub PlaceUserHubLicence()
        Site.PlaceLicence(HelpersAutoprov.XLicense.Enums.ServerType.Web2_UserHub, False, False, "")
        ' The licence is taken from application state and changed in place, so the servers added
        ' below are what the pages read.
        Dim lic = CType(HttpContext.Current.Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
        lic.PrimaryServers.Add(New HelpersAutoprov.XLicense.LicPrimaryServer With {.ServerGUID = ServerA, .Description = "Server A", .AutoprovURL = "http://127.0.0.1:1/a/", .Enabled = True})
        ' Server C is disabled and has no URL; it sits between A and B so the tests can show that
        ' it neither appears on the page nor takes up a connection index.
        lic.PrimaryServers.Add(New HelpersAutoprov.XLicense.LicPrimaryServer With {.ServerGUID = "cccccccccccccccccccccccccccccccc", .Description = "Server C", .Enabled = False})
        lic.PrimaryServers.Add(New HelpersAutoprov.XLicense.LicPrimaryServer With {.ServerGUID = ServerB, .Description = "Server B", .AutoprovURL = "http://127.0.0.1:1/b/", .Enabled = True})
    End Sub

    ''' <summary>The stored connections as "ID|Type|Index|ConnectionString" lines, and the AppCheckDB flag.</summary>
    Public Shared Function StoredConfig() As String
        Dim conf = AutoprovLibs.v2.Config.GetConfig(True, 0)
        ' Booleans concatenate as "True" or "False"; one connection with ID X, type 0 and index 0
        ' gives "AppCheckDB=True", a line feed, then "X|0|0|server=...".
        Return "AppCheckDB=" & conf.AppCheckDB & vbLf & String.Join(vbLf, conf.dbConnections.Select(Function(c) c.ID & "|" & c.Type & "|" & c.Index & "|" & c.ConnectionString))
    End Function

    ' --- helpers ---

    ''' <summary>The fields of the dbConnection control with that name prefix, set to MySQL on the test database.</summary>
    Private Shared Function MySqlFields(prefix As String, password As String) As Dictionary(Of String, String)
        ' Keys take the naming-container prefix of one control. The dropdown and its hidden twin
        ' both get the numeric MySQL value, and the password is passed in so the tests can post a
        ' wrong one.
        Return New Dictionary(Of String, String) From {
            {prefix & "dd_dbType", CInt(SQL2.dbTypes.MySQL).ToString}, {prefix & "hid_dbType", CInt(SQL2.dbTypes.MySQL).ToString},
            {prefix & "tBox_mysql_host", Harness.DbHost}, {prefix & "tBox_mysql_port", Harness.DbPort.ToString},
            {prefix & "tBox_mysql_database", Harness.DbName}, {prefix & "tBox_mysql_user", Harness.DbUser},
            {prefix & "tBox_mysql_password", password}, {prefix & "tBox_mysql_timeout", "30"}}
    End Function

    ''' <summary>The name prefix of the n-th dbConnection control of the last response.</summary>
    Private Shared Function Prefix(b As Browser, Optional n As Integer = 0) As String
        ' The greedy capture ends at the last "$" before tBox_mysql_host, so
        ' name="ctl00$Main$db$tBox_mysql_host" yields "ctl00$Main$db$"; n counts from 0 in page
        ' order, and too large an n throws.
        Dim names = Regex.Matches(b.Last.Text, "name=""([^""]*\$)tBox_mysql_host""")
        Return names(n).Groups(1).Value
    End Function

    ''' <summary>
    ''' Counts how many of the given tables exist in the current schema, so passing three tables
    ''' returns 3 only when all of them are present.
    ''' </summary>
    Private Shared Function TablesPresent(ParamArray tables As AutoprovConsts.dbTables()) As Integer
        Dim names = String.Join(",", tables.Select(Function(t) "'" & TestDb.Table(t) & "'"))
        Return CInt(SQL2.GetScalar("SELECT COUNT(*) FROM information_schema.tables WHERE table_schema=DATABASE() AND table_name IN (" & names & ")"))
    End Function

    <Fact>
    Public Sub WizardStoresTheMySqlConnectionAndTheNextPageSetsUpTheDatabase()
        ' A new database: no agent, no configuration, no forms table.
        For Each t In {AutoprovConsts.dbTables.Agents, AutoprovConsts.dbTables.Configuration, AutoprovConsts.dbTables.Forms}
            ' Dropping these tables makes the later database check create them again.
            SQL2.ExecuteCommand("DROP TABLE IF EXISTS `" & TestDb.Table(t) & "`")
        Next
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
        Harness.Invoke(GetType(WizardTests), "ForgetConnections")

        Dim b = Harness.Browser()
        Dim r = b.Get("/editor/builder/login.aspx")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/editor/wizard/wizard.aspx", r.Location)

        r = b.Follow()
        Assert.Equal(200, r.Status)
        Assert.Contains("Save configuration", r.Text)
        Assert.Contains("localhost", r.Text) ' the control's defaults
        Dim p = Prefix(b)
        Dim fields = MySqlFields(p, Harness.DbPassword)
        ' WebForms tells which button was clicked by its name appearing in the post, so adding the
        ' save button with its text submits as a click.
        fields(FieldName(b.Last.Text, "btn_save")) = "Save configuration"
        r = b.PostBack(fields)
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/editor/builder/login.aspx", r.Location)
        Dim stored = CStr(Harness.Invoke(GetType(WizardTests), "StoredConfig"))
        Assert.Contains("AppCheckDB=True", stored)
        ' The single connection is stored with type 0 and index 0.
        Assert.Contains("|0|0|", stored)
        ' Compared without case, since the connection string may write its keys in any case.
        Assert.Contains("Database=" & Harness.DbName, stored, StringComparison.OrdinalIgnoreCase)

        ' The next page request runs the database check: tables, default configuration, default agent admin/admin.
        r = b.Follow()
        ' A page that answers without a redirect has no Location, so it is treated as an empty
        ' string.
        Assert.DoesNotContain("/wizard/", If(r.Location, "")) ' no way back to the wizard
        Assert.Equal(3, TablesPresent(AutoprovConsts.dbTables.Agents, AutoprovConsts.dbTables.Configuration, AutoprovConsts.dbTables.Forms))
        ' The check must leave exactly one active, undeleted configuration row.
        Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Configuration), "active=1 AND Deleted=0"))
        Assert.NotNull(AutoprovLibs.v2.Queries2.Agents.GetAgent("admin", "admin"))
        ' After the check the flag is False again, so the check runs only on the first request
        ' after a save.
        Assert.Contains("AppCheckDB=False", CStr(Harness.Invoke(GetType(WizardTests), "StoredConfig")))
    End Sub

    <Fact>
    Public Sub FallbackWizardStoresOneConnectionPerEnabledPrimaryServer()
        ' The test database gives one stored connection, while the licence below has two enabled
        ' servers, so login goes to the fallback wizard.
        Harness.Invoke(GetType(Site), "UseTestDatabase")
        Harness.Invoke(GetType(WizardTests), "PlaceUserHubLicence")

        Dim b = Harness.Browser()
        Dim r = b.Get("/editor/builder/login.aspx")
        Assert.Equal(302, r.Status) ' two enabled servers, one connection
        Assert.EndsWith("/editor/wizard/wizard_fallback.aspx", r.Location)

        r = b.Follow()
        Assert.Equal(200, r.Status)
        Assert.Contains("Save connections", r.Text)
        Assert.Contains("Server A", r.Text)
        Assert.Contains(ServerB, r.Text)
        Assert.DoesNotContain("Server C", r.Text)
        ' One connection control for each enabled server: A and B, but not C.
        Assert.Equal(2, Regex.Matches(r.Text, "\$tBox_mysql_host""").Count)

        Dim fields = MySqlFields(Prefix(b, 0), Harness.DbPassword)
        ' The two controls have different prefixes, so their fields merge into one post without
        ' overwriting each other.
        For Each kv In MySqlFields(Prefix(b, 1), Harness.DbPassword)
            fields(kv.Key) = kv.Value
        Next
        fields(FieldName(b.Last.Text, "btn_save")) = "Save connections"
        r = b.PostBack(fields)
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/editor/builder/login.aspx", r.Location)

        Dim stored = CStr(Harness.Invoke(GetType(WizardTests), "StoredConfig"))
        Assert.Contains("AppCheckDB=True", stored)
        Assert.Contains(ServerA & "|0|0|", stored)
        ' B is third in the licence list but gets index 1, because disabled C takes no index.
        Assert.Contains(ServerB & "|0|1|", stored)

        ' Both servers have their connection now: no more wizard, and the flag is cleared for this server type.
        r = b.Follow()
        Assert.DoesNotContain("/wizard/", If(r.Location, ""))
        Assert.Contains("AppCheckDB=False", CStr(Harness.Invoke(GetType(WizardTests), "StoredConfig")))
    End Sub

    <Fact>
    Public Sub FallbackWizardSendsAWeb2LicenceToTheSingleWizard()
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
        ' A Web2 licence never stays on the fallback page, even when a connection is stored.
        Dim r = Harness.Browser().Get("/editor/wizard/wizard_fallback.aspx")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/editor/wizard/wizard.aspx", r.Location)
    End Sub

    <Fact>
    Public Sub CheckButtonTellsAGoodPasswordFromABadOne()
        Harness.Invoke(GetType(Site), "PlaceLicence", HelpersAutoprov.XLicense.Enums.ServerType.Web2, False, False, "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
        Dim b = Harness.Browser()
        b.Get("/editor/wizard/wizard.aspx")
        Dim p = Prefix(b)
        Dim check = FieldName(b.Last.Text, "btn_mysql_check")
        ' The id differs from the name attribute, and the script that enables the button selects
        ' it by this id.
        Dim saveId = Regex.Match(b.Last.Text, "id=""([^""]*btn_save)""").Groups(1).Value

        ' The stored password stands as a placeholder on the page; checking it as shown connects.
        Dim fields = MySqlFields(p, Regex.Match(b.Last.Text, "name=""" & Regex.Escape(p) & "tBox_mysql_password""[^>]*value=""([^""]+)""").Groups(1).Value)
        ' An image button posts its click position as name.x and name.y, and that pair is what
        ' marks the check button as clicked.
        fields(check & ".x") = "1" : fields(check & ".y") = "1"
        Dim r = b.PostBack(fields)
        Assert.Contains("ico32_true.png", r.Text)

        fields = MySqlFields(p, "wrong-" & Harness.DbPassword)
        fields(check & ".x") = "1" : fields(check & ".y") = "1"
        r = b.PostBack(fields)
        Assert.Equal(200, r.Status)
        Assert.Contains("Cannot connect to database! Error code: <b>", r.Text)
        Assert.Contains("ico32_false.png", r.Text)
        ' The page sends this script only after a successful check, so a failed check leaves the
        ' save button disabled.
        Dim enableSave = "ready(function(){$('#" & saveId & "').removeAttr('disabled');"
        Assert.DoesNotContain(enableSave, r.Text)

        fields = MySqlFields(p, Harness.DbPassword)
        fields(check & ".x") = "1" : fields(check & ".y") = "1"
        r = b.PostBack(fields)
        Assert.Equal(200, r.Status)
        Assert.DoesNotContain("Cannot connect to database!", r.Text)
        Assert.Contains("ico32_true.png", r.Text)
        Assert.Contains(enableSave, r.Text)
        ' The posted password is kept for the save that follows.
        Assert.Matches("name=""" & Regex.Escape(p) & "tBox_mysql_password""[^>]*value=""" & Regex.Escape(Harness.DbPassword) & """", r.Text)
    End Sub

    <Fact>
    Public Sub CheckHandlerTellsAGoodPasswordFromABadOne()
        Dim ask = Function(password As String)
                      ' Doubled braces are literal braces in String.Format. The password goes in
                      ' unescaped, and the JSON is sent to the handler as the "data" query
                      ' parameter of a GET.
                      Dim data = String.Format("{{""ConnectionType"":{0},""Host"":""{1}"",""Port"":{2},""Database"":""{3}"",""User"":""{4}"",""Password"":""{5}"",""Timeout"":30}}",
                          CInt(SQL2.dbTypes.MySQL), Harness.DbHost, Harness.DbPort, Harness.DbName, Harness.DbUser, password)
                      Return Harness.Browser().Get("/handlers/check_db_connection.ashx", New Dictionary(Of String, String) From {{"data", data}})
                  End Function

        Dim r = ask(Harness.DbPassword)
        Assert.Equal(200, r.Status)
        ' A good password yields true with an empty Errors array.
        Assert.Contains("""CouldOpenConnection"":true", r.Text)
        Assert.Contains("""Errors"":[]", r.Text)

        r = ask("wrong-" & Harness.DbPassword)
        Assert.Equal(200, r.Status)
        Assert.Contains("""CouldOpenConnection"":false", r.Text)
        ' A bad password still answers 200, and the failure is reported in the JSON body.
        Assert.Contains("""ErrorTypeString"":""Cannot open database connection ", r.Text)
    End Sub

End Class
