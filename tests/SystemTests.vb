Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>The system pages, through the real pages with a test-built licence.</summary>
Public Class SystemTests

    ''' <summary>
    ''' Every test signs in with this fixed GUID as the session's own agent. Agents made by NewAgent
    ''' get new GUIDs, so the signed-in agent is never one of the rows a test creates and checks.
    ''' </summary>
    Private Const Me_ As String = "a0000000000000000000000000000004"
    ''' <summary>
    ''' These are kept as Integer because Harness.Invoke passes them into the host, and
    ''' SystemSteps.PlaceLicence casts them back to ServerType there.
    ''' </summary>
    Private Const Web2 As Integer = HelpersAutoprov.XLicense.Enums.ServerType.Web2
    Private Const Primary As Integer = HelpersAutoprov.XLicense.Enums.ServerType.Primary

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from the same state. The
    ''' test database is ready, a Web2 licence is placed with no autoprov URL, no fallback and no
    ''' template URL, and the site's stored connection points at the test database again. Tests that
    ''' change the licence or the database rely on this reset for the tests after them.
    ''' </summary>
    Public Sub New()
        TestDb.Ready()
        ' The three empty strings reach SystemSteps.PlaceLicence as autoprovURL, fallbackURL and
        ' templateURL. The empty fallbackURL leaves enableFallback False.
        Harness.Invoke(GetType(SystemSteps), "PlaceLicence", Web2, "", "", "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' Returns "t" followed by seven GUID characters in lower case, which makes an eight-character
    ''' login. Because each test uses its own login, tests that share one database do not see each
    ''' other's agents.
    ''' </summary>
    Private Shared Function Tag() As String
        Return "t" & Common.NewGUID(7).ToLower
    End Function

    ''' <summary>
    ''' Saves an agent straight through the data layer rather than through the pages. The password
    ''' is "pw_" plus the login, the first name is "First" and the last name is the login plus
    ''' "_last"; later assertions look for exactly these strings. superAdmin is passed as 1 or 0,
    ''' and a False result from Save fails the test. The function returns the new GUID.
    ''' </summary>
    Private Shared Function NewAgent(login As String, superAdmin As Boolean) As String
        Dim guid As String = Common.NewGUID(32)
        Assert.True(AutoprovLibs.v2.Queries2.Agents.Save(guid, 1, If(superAdmin, 1, 0), "21", True, "", True, login, "pw_" & login, True, "First", login & "_last", "", 0, True))
        Return guid
    End Function

    ''' <summary>
    ''' Reads one column of the agent row with this GUID. It returns Nothing when there is no row or
    ''' the value is DBNull, and otherwise the value as a string. That is why flags such as Active
    ''' and Deleted are compared with "0" and "1".
    ''' </summary>
    Private Shared Function AgentField(guid As String, field As String) As String
        Dim v = SQL2.SELECT_SCALAR_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Agents), field, String.Format("GUID='{0}'", guid), GetType(String))
        Return If(v Is Nothing OrElse IsDBNull(v), Nothing, CStr(v))
    End Function

    ''' <summary>The name of the image button titled title in the grid row that shows text.</summary>
    Private Shared Function RowButton(html As String, text As String, title As String) As String
        ' Singleline lets one match run across line breaks, and the lazy .*? stops each match at
        ' the first </tr>. A row counts only when text fills a whole element, written as >text<.
        ' The pattern expects type, then name, then title in that order inside the input tag. The
        ' first matching button wins, and Nothing means no row offers it, which the tests use to
        ' show a button is hidden.
        For Each row As Match In Regex.Matches(html, "<tr\b.*?</tr>", RegexOptions.Singleline)
            If Not row.Value.Contains(">" & text & "<") Then Continue For
            Dim m = Regex.Match(row.Value, "<input type=""image"" name=""([^""]+)""[^>]*title=""" & Regex.Escape(title) & """")
            If m.Success Then Return m.Groups(1).Value
        Next
        Return Nothing
    End Function

    Private Shared Function AppData() As String
        ' The folder path is taken from the host's configuration constant, so the test process
        ' checks the same folder the pages write to.
        Return CStr(Harness.Invoke(GetType(SystemSteps), "AppDataFolder"))
    End Function
#End Region

#Region "agents.aspx"
    <Fact>
    Public Sub AgentsAreListedAndOneIsDeactivatedAndDeletedThroughGridCommands()
        Dim login As String = Tag()
        Dim guid As String = NewAgent(login, False)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "11;12", agentGUID:=Me_)

        Dim r = b.Get("/editor/system/agents.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains(">" & login & "<", r.Text)
        Assert.Contains(">First " & login & "_last<", r.Text)

        ' Clicking an image button posts its .x and .y fields. The database must show the agent
        ' inactive, and the redrawn grid must offer Activate in place of Deactivate for that row.
        r = b.PostBack(Click(RowButton(r.Text, login, "Deactivate agent")))
        Assert.Equal("0", AgentField(guid, "Active"))
        Assert.NotNull(RowButton(r.Text, login, "Activate agent"))

        ' The Delete button's name is read from the page returned by the previous postback, not
        ' from the first GET, so the name matches the grid as it was last drawn.
        r = b.PostBack(Click(RowButton(r.Text, login, "Delete agent")))
        Assert.Equal("1", AgentField(guid, "Deleted"))
        Assert.DoesNotContain(">" & login & "<", r.Text)
    End Sub

    <Fact>
    Public Sub AgentsListMasksPasswordsUntilASuperAdminShowsThem()
        Dim login As String = Tag()
        NewAgent(login, False)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "11;12", agentGUID:=Me_)
        Dim r = b.Get("/editor/system/agents.aspx")
        Assert.DoesNotContain("pw_" & login, r.Text)

        r = b.PostBack(Click(FieldName(r.Text, "btn_showPasswords")))
        Assert.Contains(">pw_" & login & "<", r.Text)
    End Sub

    <Fact>
    Public Sub AgentsOfAHigherRankCannotBeDeletedOrDeactivatedByAnAdmin()
        Dim superLogin As String = Tag(), plainLogin As String = Tag()
        NewAgent(superLogin, True)
        NewAgent(plainLogin, False)
        Dim r = SignedIn(Enums.AgentType.Admin, "11;12", agentGUID:=Me_).Get("/editor/system/agents.aspx")

        Assert.Null(RowButton(r.Text, superLogin, "Delete agent"))
        Assert.Null(RowButton(r.Text, superLogin, "Deactivate agent"))
        Assert.NotNull(RowButton(r.Text, plainLogin, "Delete agent"))
    End Sub
#End Region

#Region "agent.aspx"
    ''' <summary>
    ''' Builds the save postback for agent.aspx. Every rights box found in the page is first set to
    ''' an empty value, then only the listed rights are set to "on". The edit step of
    ''' AgentIsCreatedWithRightsAndEditedAfterwards expects rights 22 and 61 to be gone after
    ''' posting only 21, so an empty value is treated as unchecked. The agent type is posted as the
    ''' enum's integer, for example "3" for a type whose value is 3, and the password is always
    ''' "secret".
    ''' </summary>
    Private Shared Function AgentForm(html As String, login As String, lastname As String, agentType As Enums.AgentType, ParamArray rights As Integer()) As Dictionary(Of String, String)
        Dim f = Click(FieldName(html, "btn_Save"))
        For Each m As Match In Regex.Matches(html, "name=""([^""]*tBoxRight_\d+)""")
            f(m.Groups(1).Value) = ""
        Next
        f(FieldName(html, "tBox_LoginName")) = login
        f(FieldName(html, "tBox_LoginPsw")) = "secret"
        f(FieldName(html, "tBox_Firstname")) = "Ann"
        f(FieldName(html, "tBox_Lastname")) = lastname
        f(FieldName(html, "tBox_Email")) = "ann@example.com"
        f(FieldName(html, "cBox_Active")) = "on"
        f(FieldName(html, "cmb_agentType")) = CStr(CInt(agentType))
        For Each n In rights
            f(FieldName(html, "tBoxRight_" & n)) = "on"
        Next
        Return f
    End Function

    <Fact>
    Public Sub AgentIsCreatedWithRightsAndEditedAfterwards()
        Dim login As String = Tag()
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "11;12", agentGUID:=Me_)
        ' An empty guid parameter opens the form for a new agent.
        Dim r = b.Get("/editor/system/agent.aspx?guid=")
        Assert.Equal(200, r.Status)

        r = b.PostBack(AgentForm(r.Text, login, "Lee", Enums.AgentType.AdminAgency, 21, 22, 61))
        ' Finding the row by login and "secret" shows the password was stored as posted.
        Dim row As DataRow = AutoprovLibs.v2.Queries2.Agents.GetAgent(login, "secret")
        Assert.NotNull(row)
        Dim guid As String = CStr(row("GUID"))
        ' After saving, the page's hidden GUID field holds the new agent's GUID, so the next save
        ' on this page would edit that agent.
        Assert.Equal(guid, b.Field(FieldName(r.Text, "hid_GUID")))
        ' The posted rights 21, 22 and 61 are stored as one ';'-joined string in the posted order.
        Assert.Equal("21;22;61", CStr(row("Rights")))
        Assert.Equal("0", CStr(row("IsSuperAdmin")))
        Assert.Equal("Lee", CStr(row("Lastname")))

        r = b.Get("/editor/system/agent.aspx?guid=" & guid)
        Assert.Contains("value=""" & login & """", r.Text)
        ' On reload, right 22 renders checked, which shows the stored rights string is read back
        ' into the boxes.
        Assert.Matches("name=""[^""]*tBoxRight_22"" checked=""checked""", r.Text)
        ' The second save posts only right 21 and the last name "Lane". The stored row must show
        ' both changes.
        r = b.PostBack(AgentForm(r.Text, login, "Lane", Enums.AgentType.AdminAgency, 21))
        Assert.Equal("Lane", AgentField(guid, "Lastname"))
        Assert.Equal("21", AgentField(guid, "Rights"))
    End Sub

    <Fact>
    Public Sub AgentWithALoginNameInUseIsNotSaved()
        Dim login As String = Tag()
        NewAgent(login, False)
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "11;12", agentGUID:=Me_)
        Dim r = b.Get("/editor/system/agent.aspx?guid=")
        ' The login is already used by the agent that NewAgent made.
        r = b.PostBack(AgentForm(r.Text, login, "Other", Enums.AgentType.AdminAgency, 21))
        ' Exactly one row with that login remains, and the hidden GUID stays empty, so no second
        ' agent was created.
        Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Agents), String.Format("LoginName='{0}'", login)))
        Assert.Equal("", b.Field(FieldName(r.Text, "hid_GUID")))
    End Sub

    <Fact>
    Public Sub AgentIsNotSavedWithoutTheEditRight()
        Dim login As String = Tag()
        ' This session holds only right 11, where the saving tests hold "11;12".
        Dim b = SignedIn(Enums.AgentType.Admin, "11", agentGUID:=Me_)
        Dim r = b.Get("/editor/system/agent.aspx?guid=")
        ' The page shows the "ico48_save_.png" icon for this session.
        Assert.Contains("ico48_save_.png", r.Text)
        ' The save is posted anyway, and the following count must still find no agent with this
        ' login.
        b.PostBack(AgentForm(r.Text, login, "Lee", Enums.AgentType.AdminAgency, 21))
        Assert.Equal(0, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Agents), String.Format("LoginName='{0}'", login)))
    End Sub

    <Fact>
    Public Sub AgencyAdminSeesNoStoredPasswordAndCannotChangeASuperAdmin()
        Dim login As String = Tag()
        Dim guid As String = NewAgent(login, True)
        ' The scheme is saved to the shared database. The signed-in AdminAgency session is given
        ' no schemes, so the page has none of its own to list.
        Assert.True(AutoprovLibs.v2.Queries2.Schemes.Save(Common.NewGUID(32), "Scheme " & login, 1, 0, "", 0, 30, 0, AutoprovConsts.Polls.None, 1, "", 0, "", 0, New Date(1899, 12, 31), 0, 0, 0, 0, 0, AutoprovConsts.fetchUrlSequence.PrimaryServer, 0, True))
        Dim b = SignedIn(Enums.AgentType.AdminAgency, "11;12", agentGUID:=Me_)
        Dim r = b.Get("/editor/system/agent.aspx?guid=" & guid)
        Assert.Contains("value=""" & login & """", r.Text)
        Assert.DoesNotContain("Scheme " & login, r.Text)   ' given no schemes, it has none to hand on
        Assert.DoesNotContain("pw_" & login, r.Text)
        ' The edit is posted with a new last name. The stored last name must stay as NewAgent set
        ' it.
        b.PostBack(AgentForm(r.Text, login, "Changed", Enums.AgentType.AdminAgency, 21))
        Assert.Equal(login & "_last", AgentField(guid, "Lastname"))
    End Sub
#End Region

#Region "configuration.aspx, settings.aspx"
    <Fact>
    Public Sub ConfigurationIsSavedAndReadBack()
        Dim path As String = "/templates/" & Tag() & ".apr"
        ' This session holds rights 91 and 92. With the Web2 licence from the constructor, the
        ' page must not offer the auto-backup interval box.
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "91;92", agentGUID:=Me_)
        Dim r = b.Get("/editor/system/configuration.aspx")
        Assert.Equal(200, r.Status)
        Assert.DoesNotMatch("name=""[^""]*tBox_autobackup""", r.Text)

        ' Only the fields set below are sent together with the save button's .x and .y pair. The
        ' path is unique because it is built from Tag.
        Dim f = Click(FieldName(r.Text, "btn_save"))
        f(FieldName(r.Text, "tBox_AprTemplatePath")) = path
        f(FieldName(r.Text, "tBox_DownloadContentType")) = "application/x-apr"
        f(FieldName(r.Text, "tBox_DownloadFileName")) = "setup.apr"
        f(FieldName(r.Text, "cBox_UseCryptedParams")) = "on"
        r = b.PostBack(f)
        Assert.Contains("The configuration has been saved.", r.Text)

        ' Reading the row through the data layer checks what was stored, not just what the page
        ' echoes back.
        Dim row As DataRow = AutoprovLibs.v2.Queries2.Config.getConfiguration()
        Assert.Equal(path, CStr(row("AprTemplatePath")))
        Assert.Equal("setup.apr", CStr(row("DownloadFileName")))
        Assert.True(CBool(row("UseCryptedParams")))

        ' A fresh session holding only right 91 must still render the saved values in the form.
        r = SignedIn(Enums.AgentType.SuperAdmin, "91", agentGUID:=Me_).Get("/editor/system/configuration.aspx")
        Assert.Contains("value=""" & path & """", r.Text)
        Assert.Contains("value=""application/x-apr""", r.Text)
    End Sub

    <Fact>
    Public Sub AutoBackupIsSavedOnAFallbackServerAndAWrongIntervalTurnsItOff()
        ' A FallBack licence replaces the constructor's Web2 licence for this test only.
        Harness.Invoke(GetType(SystemSteps), "PlaceLicence", CInt(HelpersAutoprov.XLicense.Enums.ServerType.FallBack), "", "", "")
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "91;92", agentGUID:=Me_)
        Dim r = b.Get("/editor/system/configuration.aspx")
        Dim f = Click(FieldName(r.Text, "btn_save"))
        f(FieldName(r.Text, "cBox_autobackup")) = "on"
        f(FieldName(r.Text, "tBox_autobackup")) = "45"
        b.PostBack(f)
        ' SystemSteps.AutoBackup reads the stored config inside the host and returns it as
        ' "<flag>;<minutes>". Here that is "True;45".
        Assert.Equal("True;45", Harness.Invoke(GetType(SystemSteps), "AutoBackup"))
        r = b.Get("/editor/system/configuration.aspx")
        Assert.Contains("value=""45""", r.Text)

        ' The second post leaves out the checkbox and gives a non-numeric interval, "soon". The
        ' stored config must end up as "False;0".
        f = Click(FieldName(r.Text, "btn_save"))
        f(FieldName(r.Text, "tBox_autobackup")) = "soon"
        b.PostBack(f)
        Assert.Equal("False;0", Harness.Invoke(GetType(SystemSteps), "AutoBackup"))
    End Sub

    <Fact>
    Public Sub LoginLogoIsUploadedAsJpgOnlyAndRemoved()
        ' The logo path is built inside the host from the site's root, because that is where the
        ' page writes the file. The test assumes no logo exists there when it starts.
        Dim logo As String = Path.Combine(CStr(Harness.Invoke(GetType(SystemSteps), "SitePath")), "skins", "default", "images", "LogoBig.jpg")
        Dim settings As String = TestDb.Table(AutoprovConsts.dbTables.Settings)
        Dim where As String = String.Format("SettingType={0}", CInt(AutoprovConsts.Intern.SettingType.LOGO_BIG))
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "91;92", agentGUID:=Me_)
        Dim r = b.Get("/editor/system/configuration.aspx")

        ' The first upload has a .png name and three bytes. The page must show its alert and write
        ' no file.
        r = b.PostBackWithFile(Click(FieldName(r.Text, "btn_save")), FieldName(r.Text, "upl_LogoBig"), "logo.png", {1, 2, 3})
        Assert.Contains("alert('Only .jpg files can be uploaded.')", r.Text)
        Assert.False(File.Exists(logo))

        r = b.PostBackWithFile(Click(FieldName(r.Text, "btn_save")), FieldName(r.Text, "upl_LogoBig"), "logo.jpg", {255, 216, 255, 7})
        ' The bytes are widened to Integer because the expected literal is an Integer array. The
        ' file must hold exactly the uploaded bytes.
        Assert.Equal({255, 216, 255, 7}, File.ReadAllBytes(logo).Select(Function(x) CInt(x)).ToArray)
        ' The LOGO_BIG settings row stores the uploaded file name as sent, not the name of the
        ' saved file.
        Assert.Equal("logo.jpg", CStr(SQL2.SELECT_SCALAR_FROM_TABLE(settings, "SettingValue", where, GetType(String))))

        ' The remove button must delete both the file and its settings row.
        b.PostBack(Click(FieldName(r.Text, "img_RemoveLogoBig")))
        Assert.False(File.Exists(logo))
        Assert.Equal(0, SQL2.SELECT_COUNT_FROM_TABLE(settings, where))
    End Sub

    <Fact>
    Public Sub SettingsShowTheDatabaseConnection()
        ' The session has no rights, yet the page still answers 200. The connection fields must
        ' show the values that the constructor stored through UseTestDatabase.
        Dim r = SignedIn(Enums.AgentType.SuperAdmin, "", agentGUID:=Me_).Get("/editor/system/settings.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("value=""" & Harness.DbName & """", r.Text)
        Assert.Contains("value=""" & Harness.DbHost & """", r.Text)
        Assert.Contains("value=""" & Harness.DbUser & """", r.Text)
    End Sub
#End Region

#Region "importExport.aspx"
    ''' <summary>
    ''' Posts the export button, adding the agents checkbox when asked. The reply must be an
    ''' attachment named export_ninja_autoprov_, then eight digits, an underscore, six digits and
    ''' .bin. The raw body is returned to the caller.
    ''' </summary>
    Private Shared Function Export(b As Browser, withAgents As Boolean) As Byte()
        Dim r = b.Get("/editor/system/importExport.aspx")
        Dim f = Click(FieldName(r.Text, "btn_Export"))
        If withAgents Then f(FieldName(r.Text, "cBox_Agents")) = "on"
        r = b.PostBack(f)
        Assert.Matches("attachment; filename=""export_ninja_autoprov_\d{8}_\d{6}\.bin""", r.Header("Content-Disposition"))
        Return r.Body
    End Function

    <Fact>
    Public Sub ConfigurationIsExportedToABinFile()
        Dim login As String = Tag()
        NewAgent(login, False)
        Dim data As Byte() = Export(SignedIn(Enums.AgentType.SuperAdmin, "72", agentGUID:=Me_), True)

        ' The body is turned back into a DataSet with the same arguments for both exports. Tables
        ' are named as TestDb.Table names them, and the new login must occur exactly once.
        Dim ds As DataSet = HelpersObnorelPublic.Data.DeserializeDataset(data, True, "<dataset-password>")
        Dim agents As DataTable = ds.Tables(TestDb.Table(AutoprovConsts.dbTables.Agents))
        Assert.Single(agents.Select(String.Format("LoginName='{0}'", login)))
        Assert.True(ds.Tables.Contains(TestDb.Table(AutoprovConsts.dbTables.Groups)))

        ' Without the agents checkbox, the export must carry no agents table at all.
        ds = HelpersObnorelPublic.Data.DeserializeDataset(Export(SignedIn(Enums.AgentType.SuperAdmin, "72", agentGUID:=Me_), False), True, "<dataset-password>")
        Assert.False(ds.Tables.Contains(TestDb.Table(AutoprovConsts.dbTables.Agents)))
    End Sub

    <Fact>
    Public Sub ExportedConfigurationIsImportedIntoAnEmptyDatabase()
        Dim login As String = Tag()
        NewAgent(login, False)
        ' The export is taken from the test database, which holds the new agent, before the site
        ' is switched away.
        Dim data As Byte() = Export(SignedIn(Enums.AgentType.SuperAdmin, "72", agentGUID:=Me_), True)
        Dim empty As String = OtherDb.Fresh("empty")
        Try
            ' The site now stores and loads the empty database as its connection, so the import
            ' writes there.
            Harness.Invoke(GetType(SystemSteps), "UseDatabase", empty)
            Dim b = SignedIn(Enums.AgentType.SuperAdmin, "72", agentGUID:=Me_)
            Dim r = b.Get("/editor/system/importExport.aspx")
            r = b.PostBackWithFile(Click(FieldName(r.Text, "btn_Import")), FieldName(r.Text, "upl_Import"), "export.bin", data)
            Assert.Contains("inserts done", r.Text)
            ' The test process's own data layer still points at the test database, so the count
            ' runs inside OtherDb.Use against the empty database.
            OtherDb.Use(empty, Sub() Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Agents), String.Format("LoginName='{0}'", login))))
        Finally
            ' The Finally restores the site's connection and drops the extra database even when an
            ' assertion above fails.
            Harness.Invoke(GetType(Site), "UseTestDatabase")
            OtherDb.Drop(empty)
        End Try
    End Sub

    <Fact>
    Public Sub ImportRefusesAFileThatIsNoBin()
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "72", agentGUID:=Me_)
        Dim r = b.Get("/editor/system/importExport.aspx")
        ' Three cases follow: a file that is not .bin, a .bin that cannot be read, and no file at
        ' all.
        r = b.PostBackWithFile(Click(FieldName(r.Text, "btn_Import")), FieldName(r.Text, "upl_Import"), "export.txt", {1, 2, 3})
        Assert.DoesNotContain("inserts done", r.Text)
        Assert.Contains("Only .bin files can be imported.", r.Text)
        ' A damaged .bin is reported as nothing imported.
        r = b.PostBackWithFile(Click(FieldName(r.Text, "btn_Import")), FieldName(r.Text, "upl_Import"), "export.bin", {1, 2, 3})
        ' The damaged .bin is accepted as a file, but "0 inserts done" shows that nothing was
        ' imported.
        Assert.Contains("0 inserts done", r.Text)
        ' No file at all: reported, no error page.
        r = b.PostBack(Click(FieldName(r.Text, "btn_Import")))
        ' The page must answer 200 without an error page and report no import.
        Assert.Equal(200, r.Status)
        Assert.DoesNotContain("inserts done", r.Text)
    End Sub

    ''' <summary>Agents in a database of the service stand-in and in the site's database; the site runs on a fresh database.</summary>
    Private Shared Sub CopyBetweenServers(serverType As Integer, primary As Boolean, importButton As String, exportButton As String)
        Dim remoteLogin As String = Tag(), localLogin As String = Tag()
        Dim remote As String = OtherDb.Fresh("svc"), local As String = OtherDb.Fresh("site")
        OtherDb.Use(remote, Sub() NewAgent(remoteLogin, False))
        Dim agents As String = TestDb.Table(AutoprovConsts.dbTables.Agents)
        Using svc As New ServiceStandIn(OtherDb.ConnectionString(remote))
            Harness.Invoke(GetType(SystemSteps), "PlaceLicence", serverType, "", If(primary, "", svc.Url), "")
            Harness.Invoke(GetType(SystemSteps), "UseDatabase", local)
            Try
                Dim b = SignedIn(Enums.AgentType.SuperAdmin, "72", agentGUID:=Me_)
                ' With a Client licence the primary server comes from the session, so it is placed
                ' there by running SetPrimaryServer inside this browser's session.
                If primary Then b.Invoke(GetType(SystemSteps), "SetPrimaryServer", svc.Url)
                Dim r = b.Get("/editor/system/importExport.aspx")
                ' Before any copy the page must show no "alertGreen" element.
                Assert.DoesNotContain("alertGreen", r.Text)

                ' The import must copy the remote agent into the local database and leave exactly
                ' one row in db_backups. An agent is then added locally, so the export step has a
                ' row to send back.
                r = b.PostBack(Click(FieldName(r.Text, importButton)))
                Assert.Contains("inserts done", r.Text)
                OtherDb.Use(local, Sub()
                                       Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(agents, String.Format("LoginName='{0}'", remoteLogin)))
                                       Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.db_backups)))
                                       NewAgent(localLogin, False)
                                   End Sub)
                ' The last automatic backup is shown
                r = b.Get("/editor/system/importExport.aspx")
                ' After the import, the page shows "alertGreen".
                Assert.Contains("alertGreen", r.Text)

                r = b.PostBack(Click(FieldName(r.Text, exportButton)))
                Assert.Contains("inserts done", r.Text)
                OtherDb.Use(remote, Sub() Assert.Equal(1, SQL2.SELECT_COUNT_FROM_TABLE(agents, String.Format("LoginName='{0}'", localLogin))))
            Finally
                ' The site goes back to the test database whether or not the copy steps passed.
                Harness.Invoke(GetType(Site), "UseTestDatabase")
            End Try
        End Using
        OtherDb.Drop(remote)
        OtherDb.Drop(local)
    End Sub

    <Fact>
    Public Sub DatabaseIsCopiedFromAndToThePrimaryServer()
        ' A Client licence: the agent picked one of its primary servers at login.
        CopyBetweenServers(HelpersAutoprov.XLicense.Enums.ServerType.Client, True, "btn_ImportFromPrimary", "btn_ExportToPrimary")
    End Sub

    <Fact>
    Public Sub DatabaseIsCopiedFromAndToTheFallbackServer()
        CopyBetweenServers(Web2, False, "btn_ImportFromFallback", "btn_ExportToFallback")
    End Sub

    <Fact>
    Public Sub CopyPanelsFollowTheLicence()
        ' Under the constructor's Web2 licence, which has no fallback URL, neither import button
        ' appears.
        Dim r = SignedIn(Enums.AgentType.SuperAdmin, "72", agentGUID:=Me_).Get("/editor/system/importExport.aspx")
        Assert.DoesNotMatch("name=""[^""]*btn_ImportFromPrimary""", r.Text)
        Assert.DoesNotMatch("name=""[^""]*btn_ImportFromFallback""", r.Text)
        ' Under a Primary licence, only the import-from-primary button appears.
        Harness.Invoke(GetType(SystemSteps), "PlaceLicence", Primary, "", "", "")
        r = SignedIn(Enums.AgentType.SuperAdmin, "72", agentGUID:=Me_).Get("/editor/system/importExport.aspx")
        Assert.Matches("name=""[^""]*btn_ImportFromPrimary""", r.Text)
        Assert.DoesNotMatch("name=""[^""]*btn_ImportFromFallback""", r.Text)
    End Sub
#End Region

#Region "license.aspx"
    <Fact>
    Public Sub LicencePageShowsNoValidLicenceBeforeAndAfterAnUpload()
        ' The licence file must be absent before the licence is read from it.
        Dim file As String = Path.Combine(AppData(), "licence.lic")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        ' Replaces the test-built licence with one read from the missing file.
        Harness.Invoke(GetType(SystemSteps), "PlaceLicenceFromFile")
        Try
            Dim b = SignedIn(Enums.AgentType.SuperAdmin, "95;96", agentGUID:=Me_)
            Dim r = b.Get("/editor/system/license.aspx")
            Assert.Equal(200, r.Status)
            Assert.Contains("License is not valid or can't be found!", r.Text)

            ' A plain submit button posts its name with its value, so no .x and .y pair is used
            ' here, unlike Click.
            r = b.PostBackWithFile(New Dictionary(Of String, String) From {{FieldName(r.Text, "btn_Load"), "Load"}}, FieldName(r.Text, "upl_Upload"), "mine.lic", Encoding.ASCII.GetBytes("not a licence"))
            ' The upload is reported as loaded, and the file holds the sent text unchanged, even
            ' though the content is not a valid licence.
            Assert.Contains("License loaded successfuly!", r.Text)
            Assert.Equal("not a licence", IO.File.ReadAllText(file))

            r = b.Get("/editor/system/license.aspx")
            ' Reloading still reports no valid licence.
            Assert.Contains("License is not valid or can't be found!", r.Text)
            ' The download must return the same text under the name license.lic.
            r = b.PostBack(Click(FieldName(r.Text, "btn_downloadLicense")))
            Assert.Equal("not a licence", r.Text)
            Assert.Contains("filename=""license.lic""", r.Header("Content-Disposition"))
        Finally
            ' The Finally deletes the file and restores the test-built Web2 licence for the tests
            ' that follow.
            IO.File.Delete(file)
            Harness.Invoke(GetType(SystemSteps), "PlaceLicence", Web2, "", "", "")
        End Try
    End Sub

    <Fact>
    Public Sub LicenceUploadRefusesAnotherExtensionAndNeedsTheEditRight()
        ' The test assumes licence.lic is absent when it starts.
        Dim file As String = Path.Combine(AppData(), "licence.lic")
        Dim b = SignedIn(Enums.AgentType.SuperAdmin, "95;96", agentGUID:=Me_)
        Dim r = b.Get("/editor/system/license.aspx")
        ' Uploading a .txt file must be refused with "Select a valid…" and must write no licence
        ' file.
        r = b.PostBackWithFile(New Dictionary(Of String, String) From {{FieldName(r.Text, "btn_Load"), "Load"}}, FieldName(r.Text, "upl_Upload"), "mine.txt", {1})
        Assert.Contains("Select a valid", r.Text)
        Assert.False(IO.File.Exists(file))

        ' An Admin session holding only right 95 must get no upload control.
        r = SignedIn(Enums.AgentType.Admin, "95", agentGUID:=Me_).Get("/editor/system/license.aspx")
        Assert.DoesNotMatch("name=""[^""]*upl_Upload""", r.Text)
    End Sub
#End Region

#Region "software.aspx"
    <Fact>
    Public Sub SoftwareTemplateIsUpdatedFromTheDownloadSiteListedAndDeleted()
        ' The Templates folder is removed first, so the existence checks below see only files
        ' fetched by this test.
        Dim templates As String = Path.Combine(AppData(), "Templates")
        If Directory.Exists(templates) Then Directory.Delete(templates, True)
        Using site As New DownloadSite()
            site.Put("version.txt", Encoding.ASCII.GetBytes(String.Format("2.1;2.1.5.0;{0:yyyyMMdd}", Today)))
            site.Put("Brand1.exe", SoftwareTemplate.Make("2.1", "2.1.5.0"))
            site.Put("Brand1.zip", {80, 75, 5, 6})
            ' The licence's first brand gets the download site's Brand1.exe as its template URL.
            Harness.Invoke(GetType(SystemSteps), "PlaceLicence", Web2, "", "", site.Url & "Brand1.exe")
            Dim b = SignedIn(Enums.AgentType.Admin, "81;82", agentGUID:=Me_)
            Dim r = b.Get("/editor/system/software.aspx")
            Assert.Equal(200, r.Status)
            ' Before any update, the page shows the "ico48_sync.png" icon.
            Assert.Contains("ico48_sync.png", r.Text)

            ' The update button belongs to brand index 0. The test expects the .zip of the same
            ' name next to the .exe to be fetched as well.
            r = b.PostBack(Click(FieldName(r.Text, "btn_brand0_UpdateSoftware")))
            Assert.True(File.Exists(Path.Combine(templates, "Brand1.exe")))
            Assert.True(File.Exists(Path.Combine(templates, "Brand1.zip")))
            Assert.Contains(">Brand1.exe<", r.Text)
            ' The list must show the file name and the file version written into the template by
            ' SoftwareTemplate.Make.
            Assert.Contains(">2.1.5.0<", r.Text)
            Assert.Contains("The software has been updated.", r.Text)

            r = b.Get("/editor/system/software.aspx")
            ' After the update, the page shows "ico48_sync_.png" instead.
            Assert.Contains("ico48_sync_.png", r.Text)
            ' The delete button must remove the .exe from disk and its row from the list.
            r = b.PostBack(Click(RowButton(r.Text, "Brand1.exe", "Delete software")))
            Assert.False(File.Exists(Path.Combine(templates, "Brand1.exe")))
            Assert.DoesNotContain(">Brand1.exe<", r.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SoftwareUpdateIsOfferedOnlyBelowResellersAndWithinTheLicencePeriod()
        Using site As New DownloadSite()
            ' The listed date is two years after the licence's licenseDate, which
            ' Site.PlaceLicence sets to Today.
            site.Put("version.txt", Encoding.ASCII.GetBytes(String.Format("9.9;9.9.9.9;{0:yyyyMMdd}", Today.AddYears(2))))
            Harness.Invoke(GetType(SystemSteps), "PlaceLicence", Web2, "", "", site.Url & "Brand1.exe")
            Dim r = SignedIn(Enums.AgentType.Admin, "81;82", agentGUID:=Me_).Get("/editor/system/software.aspx")
            Assert.Contains("ico48_sync_.png", r.Text)
            Assert.DoesNotContain("ico48_sync.png", r.Text)

            ' An AdminAgency session must get no update button at all.
            r = SignedIn(Enums.AgentType.AdminAgency, "81;82", agentGUID:=Me_).Get("/editor/system/software.aspx")
            Assert.DoesNotMatch("name=""[^""]*btn_brand0_UpdateSoftware""", r.Text)
        End Using
    End Sub
#End Region

    ''' <summary>Other databases on the test server: made fresh with the application's tables, and used by the test process.</summary>
    Friend NotInheritable Class OtherDb

        Public Shared Function ConnectionString(name As String) As String
            ' Uses the same arguments as Site.TestConnectionString, with only the database name
            ' changed.
            Return SQL2.BuildConnectionString_MYSQL(Harness.DbHost, Harness.DbPort, name, Harness.DbUser, Harness.DbPassword, 300, False, True)
        End Function

        ''' <summary>The database "&lt;test database&gt;_&lt;suffix&gt;", made anew with the tables of a Web2 server.</summary>
        Public Shared Function Fresh(suffix As String) As String
            ' Readies the test database first, before the commands that follow.
            TestDb.Ready()
            ' For a test database named X and the suffix "svc", the name is "X_svc".
            Dim name As String = Harness.DbName & "_" & suffix
            ' Any leftover database of that name is dropped first, so a run that failed before
            ' Drop does not block this one.
            Assert.True(SQL2.ExecuteCommand("DROP DATABASE IF EXISTS `" & name & "`"))
            Assert.True(SQL2.ExecuteCommand("CREATE DATABASE `" & name & "`"))
            ' The tables are created inside Use, so CheckDbTables works on the new database with a
            ' Web2 server's table set.
            Use(name, Sub() HelpersAutoprov.Queries.CheckDB.CheckDbTables(HelpersAutoprov.XLicense.Enums.ServerType.Web2, True, True))
            Return name
        End Function

        Public Shared Sub Drop(name As String)
            ' The command's result is not checked, so cleanup itself never fails a test.
            SQL2.ExecuteCommand("DROP DATABASE IF EXISTS `" & name & "`")
        End Sub

        ''' <summary>Runs action with the test process's data layer on the named database.</summary>
        Public Shared Sub Use(name As String, action As Action)
            ' SQL2.Connections is shared by the whole test process. While action runs, every
            ' data-layer call in the process goes to the named database.
            Dim saved = SQL2.Connections
            SQL2.Connections = New List(Of SQL2.DB_Connection) From {New SQL2.DB_Connection(0, "", SQL2.dbTypes.MySQL, ConnectionString(name))}
            Try
                action()
            Finally
                ' Restored in Finally, so a failing assertion inside action does not leave the
                ' process on the other database.
                SQL2.Connections = saved
            End Try
        End Sub

    End Class

    ''' <summary>The vendor's download site for software.aspx: files the test made, served on 127.0.0.1.</summary>
    Private NotInheritable Class DownloadSite
        Implements IDisposable

        Private ReadOnly _listener As New HttpListener
        Private ReadOnly _files As New Dictionary(Of String, Byte())
        Public ReadOnly Url As String

        ''' <summary>
        ''' The port comes from FreePort, which releases it again before the listener binds to it
        ''' here.
        ''' </summary>
        Public Sub New()
            Url = String.Format("http://127.0.0.1:{0}/download/", ServiceStandIn.FreePort())
            _listener.Prefixes.Add(Url)
            _listener.Start()
            ' Serve runs on a pool thread and answers requests until the listener is closed.
            Threading.ThreadPool.QueueUserWorkItem(AddressOf Serve)
        End Sub

        Public Sub Put(name As String, content As Byte())
            ' Locked because Serve reads the dictionary on another thread.
            SyncLock _files
                _files(name) = content
            End SyncLock
        End Sub

        Private Sub Serve(state As Object)
            Do
                Dim ctx As HttpListenerContext
                Try
                    ' GetContext blocks until a request arrives. Once Dispose closes the listener
                    ' it throws, and that ends the loop.
                    ctx = _listener.GetContext()
                Catch ex As Exception
                    Exit Do
                End Try
                Dim content As Byte() = Nothing
                SyncLock _files
                    ' The file name is the request path after the prefix's path. For example,
                    ' "/download/version.txt" minus the 10 characters of "/download/" gives
                    ' "version.txt".
                    _files.TryGetValue(ctx.Request.Url.AbsolutePath.Substring(New Uri(Url).AbsolutePath.Length), content)
                End SyncLock
                ' Any name that was never Put gets a 404 with no body.
                ctx.Response.StatusCode = If(content Is Nothing, 404, 200)
                If content IsNot Nothing Then ctx.Response.OutputStream.Write(content, 0, content.Length)
                ctx.Response.Close()
            Loop
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Closing the listener makes the pending GetContext throw, which stops Serve.
            _listener.Close()
        End Sub

    End Class

    ''' <summary>A softphone template as the download site holds it: a program with a product and a file version.</summary>
    Private NotInheritable Class SoftwareTemplate

        Public Shared Function Make(productVersion As String, fileVersion As String) As Byte()
            ' Each call builds in its own temporary folder with a random name, and the folder is
            ' deleted in Finally.
            Dim dir As String = Path.Combine(Path.GetTempPath(), "tpl" & Common.NewGUID(8))
            Directory.CreateDirectory(dir)
            Try
                ' The assembly version is set from the file version, so New Version throws if
                ' fileVersion is not in dotted numeric form.
                Dim name As New Reflection.AssemblyName("Brand1") With {.Version = New Version(fileVersion)}
                Dim ab = AppDomain.CurrentDomain.DefineDynamicAssembly(name, Reflection.Emit.AssemblyBuilderAccess.Save, dir)
                ab.SetCustomAttribute(New Reflection.Emit.CustomAttributeBuilder(GetType(Reflection.AssemblyFileVersionAttribute).GetConstructor({GetType(String)}), {fileVersion}))
                ab.SetCustomAttribute(New Reflection.Emit.CustomAttributeBuilder(GetType(Reflection.AssemblyInformationalVersionAttribute).GetConstructor({GetType(String)}), {productVersion}))
                ' Giving the module the file name Brand1.exe makes Save write a single-file
                ' program.
                Dim mb = ab.DefineDynamicModule("Brand1.exe", "Brand1.exe")
                Dim tb = mb.DefineType("Template")
                Dim main = tb.DefineMethod("Main", Reflection.MethodAttributes.Public Or Reflection.MethodAttributes.Static, GetType(Void), Type.EmptyTypes)
                main.GetILGenerator().Emit(Reflection.Emit.OpCodes.Ret)
                ' The type is completed before Save, which needs every type it defines to be
                ' created.
                tb.CreateType()
                ' The empty Main that only returns becomes the entry point, which makes the saved
                ' file a program rather than a library.
                ab.SetEntryPoint(main)
                ' Writes an unmanaged version resource built from the version attributes, so the
                ' file version can be read from the file itself.
                ab.DefineVersionInfoResource()
                ab.Save("Brand1.exe")
                Return File.ReadAllBytes(Path.Combine(dir, "Brand1.exe"))
            Finally
                Directory.Delete(dir, True)
            End Try
        End Function

    End Class

End Class

''' <summary>Steps of the system pages' tests that run inside the host (Harness.Invoke, Browser.Invoke).</summary>
Public Class SystemSteps

    ''' <summary>Site.PlaceLicence's licence with the server type, the service URLs and the first brand's template URL given.</summary>
    Public Shared Sub PlaceLicence(serverType As Integer, autoprovURL As String, fallbackURL As String, templateURL As String)
        ' Builds the common licence with licensing off and a non-vendor customer, then adjusts the
        ' same object as stored in application state.
        Site.PlaceLicence(CType(serverType, HelpersAutoprov.XLicense.Enums.ServerType), False, False, autoprovURL)
        Dim lic = DirectCast(HttpContext.Current.Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
        ' "" > "" is False, and any non-empty string compares greater, so fallback is enabled
        ' exactly when a URL is given.
        lic.enableFallback = fallbackURL > ""
        lic.fallbackAutoprovURL = fallbackURL
        ' Brands(0) is the Brand1 entry that Site.PlaceLicence adds.
        lic.Brands(0).TemplateURL = templateURL
    End Sub

    ''' <summary>The licence the application reads from its licence file.</summary>
    Public Shared Sub PlaceLicenceFromFile()
        ' The licence placed by the tests is replaced here with a new Lic.
        HttpContext.Current.Application("AppVarName_License") = New HelpersAutoprov.XLicense.Lic(True, True, "")
    End Sub

    Public Shared Sub SetPrimaryServer(url As String)
        ' Stored in this browser's session, for use by a Client licence.
        HttpContext.Current.Session("Session_PrimaryServer") = New HelpersAutoprov.XLicense.LicPrimaryServer With {.AutoprovURL = url, .Enabled = True}
    End Sub

    ''' <summary>Stores the named database (on the test server) as the site's connection and loads it.</summary>
    Public Shared Sub UseDatabase(name As String)
        ' Works like Site.UseTestDatabase but leaves AppCheckDB as it was stored, since
        ' OtherDb.Fresh has already created the tables.
        Dim conf = AutoprovLibs.v2.Config.GetConfig(True, 0)
        conf.dbConnections.Clear()
        conf.dbConnections.Add(New AutoprovLibs.v2.Structures.Config.dbConnection With {.Index = 0, .ID = "", .Type = SQL2.dbTypes.MySQL, .ConnectionString = SystemTests.OtherDb.ConnectionString(name)})
        AutoprovLibs.v2.Config.SaveConfig(conf)
        HelpersAutoprov.Application.SetDbConnectionsII(True)
    End Sub

    Public Shared Function AutoBackup() As String
        Dim conf = AutoprovLibs.v2.Config.GetConfig(True, 0)
        ' Joining the Boolean with & gives text such as "True;45" or "False;0".
        Return conf.AutoBackup & ";" & conf.AutoBackupTimer
    End Function

    Public Shared Function AppDataFolder() As String
        ' Read inside the host, so the test process gets the host's configured folder.
        Return AutoprovLibs.v2.Consts.ConfigManager.APP_DATA_FOLDER
    End Function

    Public Shared Function SitePath() As String
        ' The web application's root folder on disk as the host sees it. The logo test builds its
        ' path from this.
        Return HttpRuntime.AppDomainAppPath
    End Function

End Class
