Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Web
Imports HelpersAutoprov
Imports Xunit

''' <summary>
''' Steps the page tests share, each run inside the host through Harness.Invoke (application state) or
''' Browser.Invoke (that browser's session): the licence a test builds and places, the test database as the
''' site's stored connection, and a signed-in agent's session.
''' </summary>
Public Class Site

    ''' <summary>The customer GUID of the editor's maker (the vendor's own pages check for it).</summary>
    Public Shared ReadOnly Property VendorGUID As String
        Get
            Return CStr(GetType(HelpersAutoprov.Common).GetField("VendorCustomerGUID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing))
        End Get
    End Property

    ''' <summary>Places a licence built here (never read from a file) in Application("AppVarName_License").</summary>
    Public Shared Sub PlaceLicence(serverType As XLicense.Enums.ServerType, licensingEnabled As Boolean, vendor As Boolean, autoprovURL As String)
        Dim lic As New XLicense.Lic With {
            .serverType = serverType, .customerGUID = If(vendor, VendorGUID, "0123456789abcdef0123456789abcdef"),
            .cpuID = "test", .holderCpuID = "test", .seats = 0, .pollTimer = 30, .licenseDate = Today,
            .enableBranding = True, .autoprovURL = autoprovURL}
        lic.Licensing.Enabled = licensingEnabled
        lic.Brands.Add(New XLicense.LicBrand With {.BrandID = 1, .BrandName = "Brand1", .Enabled = True})
        lic.Modules.Add(New XLicense.LicModule With {.Name = "mod_contacts", .Enabled = True})
        HttpContext.Current.Application("AppVarName_License") = lic
    End Sub

    Public Shared Function TestConnectionString() As String
        Return HelpersObnorelPublic.SQL2.BuildConnectionString_MYSQL(Harness.DbHost, Harness.DbPort, Harness.DbName, Harness.DbUser, Harness.DbPassword, 300, False, True)
    End Function

    ''' <summary>Stores the test database as the site's connection (config.ini), with the table check due, and loads it.</summary>
    Public Shared Sub UseTestDatabase()
        Dim conf = AutoprovLibs.v2.Config.GetConfig(True, 0)
        conf.dbConnections.Clear()
        conf.dbConnections.Add(New AutoprovLibs.v2.Structures.Config.dbConnection With {.Index = 0, .ID = "", .Type = HelpersObnorelPublic.SQL2.dbTypes.MySQL, .ConnectionString = TestConnectionString()})
        conf.AppCheckDB = True
        AutoprovLibs.v2.Config.SaveConfig(conf)
        SetDbConnectionsII(True)
    End Sub

    ''' <summary>Signs the browser's session in as the given agent (rights and schemes as ';'-lists).</summary>
    Public Shared Sub SignIn(agentGUID As String, agentType As HelpersObnorelPublic.Enums.AgentType, rights As String, schemes As String)
        Dim vars As New AutoprovLibs.v2.SessionVars
        vars.agent = New HelpersObnorelPublic.Structures.Agent(agentGUID, agentType, rights, schemes, "Test", "Agent", "", New Date(1899, 12, 31))
        HttpContext.Current.Session("SessionVariables") = vars
    End Sub

End Class

''' <summary>Steps of the page tests run outside the host: a signed-in browser, the full names of form fields, clicks.</summary>
Public Module Pages

    ''' <summary>A new browser whose session is signed in as an agent of that type (rights and schemes as ';'-lists).</summary>
    Public Function SignedIn(agentType As HelpersObnorelPublic.Enums.AgentType, Optional rights As String = "", Optional schemes As String = "",
                             Optional agentGUID As String = Nothing) As Browser
        Dim b = Harness.Browser()
        b.Invoke(GetType(Site), "SignIn", If(agentGUID, HelpersObnorelPublic.Common.NewGUID(32)), agentType, rights, schemes)
        Return b
    End Function

    ''' <summary>The full name of the form field of the html whose name ends with "$" &amp; id.</summary>
    Public Function FieldName(html As String, id As String) As String
        Dim m = Regex.Match(html, "name=""([^""]*\$" & Regex.Escape(id) & ")""")
        Assert.True(m.Success, "no field " & id)
        Return m.Groups(1).Value
    End Function

    ''' <summary>The fields an image button posts when it is clicked, with the others given.</summary>
    Public Function Click(name As String, Optional fields As IDictionary(Of String, String) = Nothing) As Dictionary(Of String, String)
        Dim all As New Dictionary(Of String, String)(If(fields, New Dictionary(Of String, String)))
        all(name & ".x") = "1"
        all(name & ".y") = "1"
        Return all
    End Function

End Module

''' <summary>The autoprovisioning service stand-in (stubs/AutoprovService) on a free 127.0.0.1 port, on the given database
''' (the test database when none is given); stopped by SIGTERM when disposed.</summary>
Public NotInheritable Class ServiceStandIn
    Implements IDisposable

    Public ReadOnly Url As String
    Private ReadOnly _process As Process

    Public Sub New()
        Me.New(Site.TestConnectionString())
    End Sub

    Friend Sub New(connectionString As String)
        Dim port As Integer = FreePort()
        Url = String.Format("http://127.0.0.1:{0}/", port)
        Dim root = Harness.Shared.Root
        Dim testDir = Path.GetDirectoryName(New Uri(GetType(Harness).Assembly.CodeBase).LocalPath)
        Dim exe = Path.Combine(root, "stubs", "AutoprovService", testDir.Substring(Path.Combine(root, "tests").Length).TrimStart(Path.DirectorySeparatorChar), "AutoprovService.exe")
        Assert.True(File.Exists(exe), exe)
        _process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" {2}", exe, connectionString, port)) With {
                                 .UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.Contains("listening", _process.StandardOutput.ReadLine())
    End Sub

    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = DirectCast(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & _process.Id).WaitForExit()
        If Not _process.WaitForExit(10000) Then _process.Kill()
        _process.Dispose()
    End Sub

End Class
