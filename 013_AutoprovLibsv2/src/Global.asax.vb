' Runs the web application's per-request setup and error page. For each .aspx request,
' BeginRequest fills shared Application variables, connects the databases, redirects to a setup
' wizard when connections are missing, and runs the one-time database check under the application
' lock. Any problem found is stored in pApplicationErrorString, which Global_Error later shows in
' place of the default error page. A separate handler turns off caching for .aspx, .ashx and .xml
' responses, and Disposed clears the license and helper entries.
Imports System.Web
Imports System.Web.SessionState
Imports System.Environment

Imports HelpersAutoprov.Application
Imports HelpersAutoprov
Imports HelpersObnorelPublic

Imports System.Web.HttpContext


Public Class [Global]
    Inherits System.Web.HttpApplication
    ''' <summary>
    ''' Nothing in this class resets this field, so once a message is set it stays set for the life
    ''' of this application instance.
    ''' </summary>
    Dim pApplicationErrorString As String = ""

    ''' <summary>
    ''' Runs only while the AppCheckDB config flag is set, and holds the application lock so
    ''' concurrent requests wait. Each step has its own Try, so one failure still lets the later
    ''' steps run. Any failure leaves the flag set, so the check runs again on the next .aspx
    ''' request.
    ''' </summary>
    Private Sub CheckDb()
        Dim pConf As Structures.Config = Config.GetConfig(False, 0)
        If Not pConf.AppCheckDB Then Return

        Dim pLicense As XLicense.Lic

        Application.Lock()

        pLicense = CType(Application("AppVarName_License"), XLicense.Lic)

        Dim lCheckConfigSuccess = True
        ' For server types other than Web2, no check runs and lCheckConfigSuccess stays True, so
        ' the flag is simply cleared.
        If pLicense.serverType = XLicense.Enums.ServerType.Web2 Then
            Try
                HelpersAutoprov.Queries.CheckDB.CheckDbTables(XLicense.Enums.ServerType.Web2, pLicense.Licensing.Enabled, pLicense.Licensing.UseInternRequest)
                If HelpersAutoprov.Queries.CheckDB.ImportBaseConfiguration Then
                    Queries2.ImportExport.ImportData(HelpersAutoprov.Queries.CheckDB.BaseConfigurationData, False, 0, 0, 0, 0, False, False)
                End If
            Catch ex As Exception
                lCheckConfigSuccess = False
                HelpersAutoprov.Log.WriteLog("Global.HelpersAutoprov.Queries.CheckDB.CheckDbTables()", ex.Message)
            End Try
            Try
                HelpersAutoprov.Queries.CheckDB.CheckDefaultConfig()
            Catch ex As Exception
                lCheckConfigSuccess = False
                HelpersAutoprov.Log.WriteLog("Global.HelpersAutoprov.Queries.CheckDB.CheckDefaultConfig()", ex.Message)
            End Try
            Try
                HelpersAutoprov.Queries.CheckDB.CheckDefaultAgent()
            Catch ex As Exception
                lCheckConfigSuccess = False
                HelpersAutoprov.Log.WriteLog("Global.HelpersAutoprov.Queries.CheckDB.CheckDefaultAgent()", ex.Message)
            End Try
        End If

        If lCheckConfigSuccess Then
            ' The config is fetched again before the flag is cleared and saved.
            pConf = Config.GetConfig(True, 0)
            pConf.AppCheckDB = False
            Config.SaveConfig(pConf)
        End If

        Application.UnLock()
    End Sub

    ''' <summary>
    ''' Web2 goes to the wizard when GetDbType returns -1. UserHub goes to the fallback wizard when
    ''' enabled primary servers outnumber loaded connections, e.g. 3 enabled and 2 connections.
    ''' </summary>
    Private Sub CheckDbConnectionDefinition()
        Dim pLicense As XLicense.Lic
        Dim lList As List(Of SQL2.DB_Connection)

        pLicense = CType(Application("AppVarName_License"), XLicense.Lic)

        If pLicense.serverType = XLicense.Enums.ServerType.Web2 Then
            If SQL2.GetDbType <> -1 Then Exit Sub

            RedirectToWizard("../../editor/wizard/wizard.aspx")
        ElseIf pLicense.serverType = XLicense.Enums.ServerType.Web2_UserHub Then
            lList = CType(Application("AppDbConnections"), List(Of SQL2.DB_Connection))
            If pLicense.PrimaryServers.FindAll(Function(x) x.Enabled).Count <= lList.Count Then Exit Sub

            RedirectToWizard("../../editor/wizard/wizard_fallback.aspx")
        End If
    End Sub

    Private Sub RedirectToWizard(ByVal wizardUrl As String)
        Dim lUrl As String = Request.Url.AbsoluteUri

        ' Compares the lower-cased URL with the wizard's file part, e.g. "/wizard.aspx", so a
        ' request already on the wizard is not redirected again.
        If lUrl.ToLower.EndsWith(wizardUrl.Substring(wizardUrl.LastIndexOf("/"))) Then Exit Sub

        Dim lIntPos As Integer = IIf(lUrl.LastIndexOf("/editor/wizard/") > 0, lUrl.LastIndexOf("/editor/wizard/"), lUrl.LastIndexOf("/"))
        lUrl = Left(Request.Url.AbsoluteUri, lIntPos + 1)
        lUrl &= Replace(wizardUrl, "../", "")
        lUrl = Replace(lUrl, "/editor/builder/editor/", "/editor/")

        Response.Redirect(HTTP.Replace_HTTP_HOST(lUrl))
    End Sub

    ''' <summary>
    ''' Sets the expiry an hour in the past and forbids storing, so browsers and proxies always
    ''' re-fetch dynamic pages. Any exception is ignored.
    ''' </summary>
    Private Sub Global_PostRequestHandlerExecute(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PostRequestHandlerExecute
        Try
            Dim ext As String = System.IO.Path.GetExtension(HttpContext.Current.Request.Path)
            If (ext.EndsWith(".aspx", StringComparison.InvariantCultureIgnoreCase)) Or (ext.EndsWith(".ashx", StringComparison.InvariantCultureIgnoreCase)) Or (ext.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase)) Then
                Response.Cache.SetCacheability(HttpCacheability.Server)
                Response.Cache.SetExpires(Now().AddHours(-1))
                Response.Cache.SetNoStore()
                Response.Cache.SetNoServerCaching()
                Response.Cache.SetAllowResponseInBrowserHistory(False)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only .aspx requests pass. The license variable must be set before
    ''' CheckDbConnectionDefinition and CheckDb, which both read it.
    ''' </summary>
    Private Sub Global_BeginRequest(ByVal sender As Object, ByVal e As EventArgs) Handles Me.BeginRequest
        Dim ext As String
        Dim context As System.Web.HttpContext

        ext = System.IO.Path.GetExtension(HttpContext.Current.Request.Path)
        If Not ext.EndsWith(".aspx", StringComparison.InvariantCultureIgnoreCase) Then Exit Sub

        context = Current

        SetApplicationGlobalVariable("Application_BaseURL", False)

        'Create service helper
        SetApplicationGlobalVariable("Application_NinjaToolsHelper", False)

        'Get license
        SetApplicationGlobalVariable("AppVarName_License", False)

        'Allow autoprovisioning editor to close database connections
        SetApplicationGlobalVariable("AppAllowCloseDbConnection", False)

        SetApplicationGlobalVariable("Application_Context", False)

        'Connect to the databases (fallbacks)
        SetDbConnectionsII(False)

        'Check if wizard should be started
        CheckDbConnectionDefinition()

        CheckDb()

        ' The message only appears if an unhandled error later reaches Global_Error.
        If Not SQL2.DbIsAccessible Then pApplicationErrorString = "Data base is not accessible!<br>Please start the autoprovisioning editor to difine database connection or chech the config.ini file!"

        'Check if DevArt is registered
        Dim pLicense As XLicense.Lic = CType(Application("AppVarName_License"), XLicense.Lic)
        ' An empty first agent GUID is taken to mean the connector is not registered.
        If pLicense.serverType = XLicense.Enums.ServerType.Web2 AndAlso Queries.GlobalQueries.GetFirstAgentGUID = "" Then pApplicationErrorString = "No data could be requested from database<br>DevArt connector is not registered!"

        Dim serviceType = Service.GetServiceType()
        ' For the Library service type, the license entry is set again with True, a response is
        ' written and the rest of the request setup is skipped.
        If serviceType = AutoprovSharedLibs.Enums.Services.ServiceType.Library Then
            SetApplicationGlobalVariable("AppVarName_License", True)
            HTTP.ResponseString(1)
            Return
        End If
    End Sub

    Private Sub Global_EndRequest(ByVal sender As Object, ByVal e As EventArgs) Handles Me.EndRequest
    End Sub

    Private Sub Global_Error(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Error
        ' In VB an empty or Nothing string is <= "", so without a stored message ASP.NET's normal
        ' error handling applies.
        If pApplicationErrorString <= "" Then Exit Sub

        Dim context As System.Web.HttpContext
        Dim lError As Exception
        Dim lContent As Text.StringBuilder

        context = Current
        lError = context.Server.GetLastError()

        lContent = New Text.StringBuilder

        lContent.AppendFormat("Error:<br>{0}", pApplicationErrorString)
        lContent.AppendFormat("<br><br>URL: {0}", HttpUtility.HtmlEncode(context.Request.Url.ToString))
        lContent.AppendFormat("<br><br>Source: {0}", HttpUtility.HtmlEncode(lError.Source))
        lContent.AppendFormat("<br><br>Message: {0}", HttpUtility.HtmlEncode(lError.Message))
        ' Newlines are replaced after encoding so the inserted <br> tags are not escaped.
        lContent.AppendFormat("<br><br>Stack trace:<br>{0}", Replace(HttpUtility.HtmlEncode(lError.StackTrace), NewLine, "<br>"))

        ' Clears any partial page output so only the error report is sent.
        context.Response.Clear()

        ' Show error message
        context.Response.Write(lContent)
        context.Response.End()

        context.Server.ClearError()

    End Sub

    ''' <summary>
    ''' Application state is shared by all instances, so disposing one instance clears these entries
    ''' for everyone until BeginRequest sets them again.
    ''' </summary>
    Private Sub Global_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Application.Lock()

        Application("Application_NinjaToolsHelper") = Nothing
        Application("AppVarName_License") = Nothing

        Application.UnLock()
    End Sub
End Class
