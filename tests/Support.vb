Imports System.Web
Imports HelpersAutoprov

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
