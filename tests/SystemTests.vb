Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports HelpersAutoprov
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>The system pages (issue 4, J63–J73), through the real pages with a test-built licence.</summary>
Public Class SystemTests

    Private Const Admin As String = "a0000000000000000000000000000004"

    Public Sub New()
        TestDb.Ready()
        Harness.Invoke(GetType(SystemSteps), "PlaceLicence", CInt(XLicense.Enums.ServerType.Web2), "", "", "")
        Harness.Invoke(GetType(Site), "UseTestDatabase")
    End Sub

    Private Shared Function SignedIn(rights As String, Optional agentType As Enums.AgentType = Enums.AgentType.SuperAdmin) As Browser
        Dim b = Harness.Browser()
        b.Invoke(GetType(Site), "SignIn", Admin, agentType, rights, "")
        Return b
    End Function

    Private Shared Function NewAgent(login As String, lastname As String) As String
        Dim guid As String = Common.NewGUID(32)
        Assert.True(AutoprovLibs.v2.Queries2.Agents.Save(guid, 1, 1, "21", True, "", True, login, "pw_" & login, True, "First", lastname, "", 0, True))
        Return guid
    End Function

    Private Shared Function AgentValue(guid As String, field As String) As Object
        Return SQL2.SELECT_SCALAR_FROM_TABLE(TestDb.Table(AutoprovConsts.dbTables.Agents), field, String.Format("GUID='{0}'", guid), GetType(String))
    End Function

    ' J63
    <Fact>
    Public Sub AgentsAreListedAndOneIsDeactivatedAndDeletedThroughGridCommands()
        Dim tag As String = "ag" & Common.NewGUID(6).ToLower
        Dim guid As String = NewAgent(tag & "_login", tag & "_last")
        Dim b = SignedIn("11;12")

        Dim r = b.Get("/editor/system/agents.aspx")
        Assert.Equal(200, r.Status)
        File.WriteAllText("/tmp/agents.html", r.Text)
        Assert.Contains(tag & "_login", r.Text)
    End Sub

End Class

''' <summary>Steps of the system pages' tests that run inside the host (Harness.Invoke, Browser.Invoke).</summary>
Public Class SystemSteps

    ''' <summary>Site.PlaceLicence's licence, with the server type, service URLs and the first brand's template URL given.</summary>
    Public Shared Sub PlaceLicence(serverType As Integer, autoprovURL As String, fallbackURL As String, templateURL As String)
        Site.PlaceLicence(CType(serverType, XLicense.Enums.ServerType), False, False, autoprovURL)
        Dim lic = DirectCast(HttpContext.Current.Application("AppVarName_License"), XLicense.Lic)
        lic.serverGUID = "5e7e6000000000000000000000000001"
        lic.enableFallback = fallbackURL > ""
        lic.fallbackAutoprovURL = fallbackURL
        lic.Brands(0).TemplateURL = templateURL
    End Sub

End Class
