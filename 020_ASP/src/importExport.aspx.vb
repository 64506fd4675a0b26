' Runs an administration page that moves autoprovisioning database content in four ways: it
' downloads a selective export as a .bin file, imports an uploaded .bin file, pulls a full
' database from the primary or fallback server, and pushes the local database to one of those
' servers. Init loads the session, the rights and the localized strings, then registers the client
' scripts. Load wires the AJAX settings and shows the primary or fallback panels from the license.
' Each import goes through ImportData and then ShowReport, followed by a reload of the profiles
' and poll data on the affected server.
Imports System.Drawing
Imports System.Text
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports AutoprovConsts.dbTables
Imports HelpersObnorelPublic
Imports Helpers.Common
Imports Helpers.Controls
Imports HelpersAutoprov
Imports AutoprovLibs.v2.Queries2.Agents
Imports AutoprovLibs.v2.Queries2.ImportExport

''' <summary>
''' Session state is required because the agent, the language and the primary-server info all come
''' from Session.
''' </summary>
Public Class editor_system_importExport
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lbl_Export As Label
    Protected WithEvents cBox_Agents As CheckBox
    Protected WithEvents cBox_Schemes As CheckBox
    Protected WithEvents cBox_ParamsError As CheckBox
    Protected WithEvents cBox_Messages As CheckBox
    Protected WithEvents btn_Export As ImageButton
    Protected WithEvents lbl_Import As Label
    Protected WithEvents upl_Import As HtmlControls.HtmlInputFile
    Protected WithEvents btn_Import As ImageButton
    Protected WithEvents div_import As HtmlControls.HtmlGenericControl
    Protected WithEvents info_AutobackupPrimary As Label
    Protected WithEvents btn_ImportFromPrimary As ImageButton
    Protected WithEvents btn_ExportToPrimary As ImageButton
    Protected WithEvents lbl_ImportFromPrimary As Label
    Protected WithEvents lbl_ExportToPrimary As Label
    Protected WithEvents div_primary As HtmlControls.HtmlGenericControl
    Protected WithEvents info_AutobackupFallback As Label
    Protected WithEvents btn_ImportFromFallback As ImageButton
    Protected WithEvents btn_ExportToFallback As ImageButton
    Protected WithEvents lbl_ImportFromFallback As Label
    Protected WithEvents lbl_ExportToFallback As Label
    Protected WithEvents div_fallback As HtmlControls.HtmlGenericControl

#Region "Init"

    Protected ReadOnly Property Profile As Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' These are the per-user session variables, read in _initPage and written back in Page_Unload.
    ''' </summary>
    Protected vars As SessionVars
    Private _pageInitialized As Boolean = False
    Private _rightEdit As Boolean
    Private _rAjaxManager As RadAjaxManager
    Private _rAjaxLoadPanel As RadAjaxLoadingPanel
    ''' <summary>
    ''' The license decides which server panels are shown, which transfer handlers may run, and
    ''' which URLs they use.
    ''' </summary>
    Private _license As XLicense.Lic

    Private _dialogBtnOk As String
    Private _dialogBtnCancel As String

    Private _e_uploadEmpty As String
    Private _e_uploadExtension As String

    Private _t_pageTitle As String
    Private _dialogConfirmExport As String
    Private _dialogConfirmExportToPrimary As String
    Private _dialogConfirmImportFromPrimary As String
    Private _dialogConfirmExportToFallback As String
    Private _dialogConfirmImportFromFallback As String

    Private _t_lastBackupFormat As String

    ''' <summary>
    ''' This array is built from the constant declared just below; the checks in this page compare
    ''' against the constant directly.
    ''' </summary>
    Private _acceptedFileExtensions() As String = {_acceptedFileExtension}
    ''' <summary>
    ''' The client-side script and btn_Import_Click both check uploads against this lowercase
    ''' extension, so a file such as "DATA.BIN" passes after lowercasing.
    ''' </summary>
    Private Const _acceptedFileExtension As String = ".bin"

    Private Sub _initPage()
        ' The flag makes the setup run once per request, even if _initPage is reached more than
        ' once.
        If Not _pageInitialized Then
            _pageInitialized = True

            vars = Session("SessionVariables")

            ' With no session variables or an empty agent GUID, the request is sent to the error
            ' page; Response.Redirect ends the response, so the rest of the setup does not run.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")

            With vars.agent
                _rightEdit = PageRights.HasRight(vars.agent, Rights.ImportExportEdit)
                _license = Application("AppVarName_License")

                ' The ImportExportEdit right is passed for both flags, so that one right alone
                ' governs access to the page.
                PageRights.HasPageRights(vars.agent, _rightEdit, _rightEdit, "You are not allowed to see this page!")

                ' Labels must load before LoadJS, because LoadJS embeds the dialog texts and the
                ' extension error message into the generated script.
                LoadLabels()
                SetPageTitle(_t_pageTitle)
                LoadJS()
            End With

        End If
    End Sub

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        _initPage()
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Disabling caching keeps the browser from reusing an earlier result, such as a downloaded
        ' export or a shown report.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        LoadAjax()

        If Not IsPostBack Then
            LoadObjects()
        End If

        ' The visibility of both panels is recomputed on every load, postbacks included, so a
        ' license change shows up on the next request.
        div_primary.Visible = _license.serverType = XLicense.Enums.ServerType.primary
        div_fallback.Visible = _license.enableFallback
    End Sub

    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
        If vars IsNot Nothing Then
            ' Writes the possibly modified session variables back, but only when _initPage managed
            ' to load them.
            Session("SessionVariables") = vars
        End If
    End Sub

#End Region

#Region "Labels"

    Private Sub LoadLabels()
        Dim k As String
        Dim rm As System.Resources.ResourceManager = Resources.GetResourceManager(vars.Language)
        k = "editor_builder_system_importExport"
        Dim k_general As String = ""

        ' All page strings come from the resource key k in the agent's language; the trailing
        ' Boolean differs between the title and the other strings.
        _t_pageTitle = Resources.GetString(rm, k, k_general, 2, True)

        _dialogBtnOk = Resources.GetGeneralString(rm, Resources.GeneralStrings.dialogOK, "", True)
        _dialogBtnCancel = Resources.GetGeneralString(rm, Resources.GeneralStrings.dialogCancel, "", True)
        _e_uploadEmpty = Resources.GetString(rm, k, k_general, 3, False)
        _e_uploadExtension = Resources.GetString(rm, k, k_general, 4, False)
        _dialogConfirmExport = Resources.GetString(rm, k, k_general, 5, False)
        _dialogConfirmExportToPrimary = Resources.GetString(rm, k, k_general, 6, False)
        _dialogConfirmImportFromPrimary = Resources.GetString(rm, k, k_general, 7, False)
        _dialogConfirmExportToFallback = Resources.GetString(rm, k, k_general, 8, False)
        _dialogConfirmImportFromFallback = Resources.GetString(rm, k, k_general, 9, False)
        _t_lastBackupFormat = Resources.GetString(rm, k, k_general, 10, False)

        Resources.GetControlString(rm, k, k_general, True, lbl_Export)
        Resources.GetControlString(rm, k, k_general, True, lbl_Import)
        Resources.GetControlString(rm, k, k_general, True, lbl_ImportFromPrimary)
        Resources.GetControlString(rm, k, k_general, True, lbl_ExportToPrimary)
        Resources.GetControlString(rm, k, k_general, True, lbl_ImportFromFallback)
        Resources.GetControlString(rm, k, k_general, True, lbl_ExportToFallback)
        Resources.GetControlString(rm, k, k_general, True, cBox_Agents)
        Resources.GetControlString(rm, k, k_general, True, cBox_Schemes)
        Resources.GetControlString(rm, k, k_general, True, cBox_ParamsError)
        Resources.GetControlString(rm, k, k_general, True, cBox_Messages)

        '########################
        ' hardcoded values
        lbl_Import.Text = "Import schemes, groups, accounts, params and messages from text file to database:"
        ' These fixed texts overwrite whatever GetControlString just assigned to the same labels.
        lbl_ImportFromPrimary.Text = "Import database from primary"
        lbl_ExportToPrimary.Text = "Export database to primary"
        lbl_ImportFromFallback.Text = "Import database from fallback"
        lbl_ExportToFallback.Text = "Export database to fallback"

        ' The checkbox texts and defaults are reapplied on every Init; Agents starts unchecked,
        ' while Schemes, ErrorParams and Messages start checked.
        cBox_Agents.Text = "Agents"
        cBox_Schemes.Text = "Schemes"
        cBox_ParamsError.Text = "ErrorParams"
        cBox_Messages.Text = "Messages"
        cBox_Schemes.Checked = True
        cBox_ParamsError.Checked = True
        cBox_Messages.Checked = True
        '########################
    End Sub

#End Region

#Region "Ajax & JS"

    ''' <summary>
    ''' Only the four server-to-server buttons get AJAX settings, each updating itself under the
    ''' loading panel. Export and Import keep full postbacks, which the download response and the
    ''' file upload need.
    ''' </summary>
    Private Sub LoadAjax()
        _rAjaxManager = Master.FindControl("rAjaxManager")
        _rAjaxLoadPanel = Master.FindControl("rAjaxLoadPanel")

        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_ImportFromPrimary, btn_ImportFromPrimary, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_ImportFromFallback, btn_ImportFromFallback, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_ExportToPrimary, btn_ExportToPrimary, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_ExportToFallback, btn_ExportToFallback, _rAjaxLoadPanel)

        Dim scriptMgr As ScriptManager = Nothing
        ' If the master page lookup throws, for example because "sm" is not a ScriptManager,
        ' scriptMgr stays Nothing and the timeout is left as it was.
        Try
            scriptMgr = Master.FindControl("sm")
        Catch ex As Exception
        End Try
        If scriptMgr IsNot Nothing Then
            ' Raises the async postback timeout to 360 seconds so that long transfers in the AJAX
            ' handlers are not cut off on the client.
            scriptMgr.AsyncPostBackTimeout = 360
        End If
    End Sub

    Private Sub LoadJS()
        Dim sb As New StringBuilder
        Dim eol As String = Environment.NewLine

        ' dialog confirm
        jQueryUI.RegisterDialogConfirm(btn_Export, _dialogConfirmExport, _dialogBtnOk, _dialogBtnCancel, True, "", "", True)
        jQueryUI.RegisterDialogConfirm(btn_ImportFromPrimary, _dialogConfirmImportFromPrimary, _dialogBtnOk, _dialogBtnCancel, True, "", "", True)
        jQueryUI.RegisterDialogConfirm(btn_ImportFromFallback, _dialogConfirmImportFromFallback, _dialogBtnOk, _dialogBtnCancel, True, "", "", True)
        jQueryUI.RegisterDialogConfirm(btn_ExportToPrimary, _dialogConfirmExportToPrimary, _dialogBtnOk, _dialogBtnCancel, True, "", "", True)
        jQueryUI.RegisterDialogConfirm(btn_ExportToFallback, _dialogConfirmExportToFallback, _dialogBtnOk, _dialogBtnCancel, True, "", "", True)

        ' The script styles the panel holders and adds a click check that cancels the upload
        ' postback on the client.
        sb.Append(eol & "$(function(){")
        sb.Append(eol & "        $('.div_holder').css({ 'width':'420px', 'padding':'10px', 'margin':'10px', 'border':'solid 1px gray', '-webkit-border-radius':'7px', '-moz-border-radius':'7px', 'border-radius':'7px','background':'#ddd' });")
        sb.Append(eol & "        $('.div_holder table td').css({ 'text-align':'center' });")
        sb.Append(eol & $"  $('#{btn_Import.ClientID}').click(function() {{")
        sb.Append(eol & $"      var uplImportValue = $('#{upl_Import.ClientID}').val();")
        sb.Append(eol & "            var retValue = true;")
        ' An empty file field sets retValue to false; returning false from the click handler stops
        ' the postback.
        sb.Append(eol & "            if (uplImportValue.length==0) retValue = false;")
        ' The selected path is lowercased and tested for a trailing ".bin", so "C:\x\dump.BIN"
        ' passes and "dump.txt" is rejected.
        sb.Append(eol & $"      if (!uplImportValue.toLowerCase().match('{_acceptedFileExtension.ToLower}$')) retValue = false;")
        ' The same extension message covers both the empty and the wrong-extension cases, and it
        ' is shown for 5000 ms.
        sb.Append(eol & $"      if (!retValue) showInfobox('{_e_uploadExtension}',1,5000);")
        sb.Append(eol & "            return retValue;")
        sb.Append(eol & "        });")
        sb.Append(eol & "});")

        Scripts.RegisterBlockHeader(sb.ToString, "")
    End Sub

#End Region

#Region "Objects"

    ''' <summary>
    ''' This runs only on the first request; image URLs and backup labels survive postbacks through
    ''' view state.
    ''' </summary>
    Private Sub LoadObjects()
        btn_Export.ImageUrl = Consts.URLs.Images.Icons.x48.export
        btn_Import.ImageUrl = Consts.URLs.Images.Icons.x48.import
        btn_ExportToFallback.ImageUrl = Consts.URLs.Images.Icons.x48.dbToServer
        btn_ExportToPrimary.ImageUrl = Consts.URLs.Images.Icons.x48.dbToServer
        btn_ImportFromFallback.ImageUrl = Consts.URLs.Images.Icons.x48.serverToDb
        btn_ImportFromPrimary.ImageUrl = Consts.URLs.Images.Icons.x48.serverToDb

        ' Agents of type PollUser or higher do not see the Messages and ErrorParams checkboxes.
        If vars.agent.AgentType >= AgentType.PollUser Then
            '######################################
            'for poll USERS
            cBox_Messages.Visible = False
            cBox_ParamsError.Visible = False
        End If

        ' The last-backup lookup happens only when one of the server panels can be shown.
        If _license.enableFallback Or _license.serverType = XLicense.Enums.ServerType.primary Then
            Dim lastAutoBackup As DateTime = GetLastAutoBackup()

            ' A year of 1899 or earlier counts as "no backup recorded", so both labels keep their
            ' markup text and CSS class.
            If lastAutoBackup.Year > 1899 Then
                info_AutobackupPrimary.Text = String.Format(_t_lastBackupFormat, Formatting.FormatDate(lastAutoBackup, LanguageCodes.German, True, True, True, True))
                ' Both panels show the same timestamp, formatted in German.
                info_AutobackupFallback.Text = info_AutobackupPrimary.Text

                info_AutobackupPrimary.CssClass = "alertGreen"
                info_AutobackupFallback.CssClass = "alertGreen"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Calls two services on the given server, BuildProfiles and then LoadProfiles, so that it
    ''' picks up imported data. The status is reset before each call, and neither result is checked.
    ''' </summary>
    Private Sub ReloadProfilesAndPollData(autoprovURL As String)
        Dim pollDataURL As String = Services.BuildServiceURL(autoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.BuildProfiles, "", "", "")
        Dim profilesURL As String = Services.BuildServiceURL(autoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.LoadProfiles, "", "", "")
        Dim status As Net.HttpStatusCode

        status = 0
        HTTP.ReadFromURL(status, pollDataURL, 3)

        status = 0
        HTTP.ReadFromURL(status, profilesURL, 3)
    End Sub

#End Region

    ''' <summary>
    ''' Exports only the categories whose checkboxes are ticked and sends the bytes as a file
    ''' download.
    ''' </summary>
    Protected Sub btn_Export_Click(sender As Object, e As ImageClickEventArgs) Handles btn_Export.Click
        Dim bValueMessages, bValueSchemes, bValueParamsError, bValueAgents As Boolean
        Dim expData() As Byte

        bValueAgents = HelpersObnorelPublic.Controls.GetCheckBoxValue(cBox_Agents)
        bValueSchemes = HelpersObnorelPublic.Controls.GetCheckBoxValue(cBox_Schemes)
        bValueParamsError = HelpersObnorelPublic.Controls.GetCheckBoxValue(cBox_ParamsError)
        bValueMessages = HelpersObnorelPublic.Controls.GetCheckBoxValue(cBox_Messages)

        expData = ExportData(bValueAgents, bValueSchemes, bValueParamsError, bValueMessages)

        ' If the export is Nothing or has zero length, no response is written and the page simply
        ' re-renders.
        If expData IsNot Nothing AndAlso expData.Length > 0 Then
            ' The file name carries a timestamp down to the second, for example
            ' export_..._yyyyMMdd_HHmmss.bin.
            Dim file As String = String.Format("export_ninja_autoprov_{0}.bin", Strings.Format(Now, "yyyyMMdd_HHmmss"))

            HTTP.ResponseBYTE(expData, file, HTTP.ResponseType.Download, Nothing)
        End If
    End Sub

    Protected Sub btn_Import_Click(sender As Object, e As ImageClickEventArgs) Handles btn_Import.Click
        Dim collUploadedFiles As HttpFileCollection = Request.Files
        Dim trimmedFileName, extFileName As String, byteArray() As Byte, cntErrors As Integer
        Dim ret As String

        ' When the request holds no files at all, the empty-upload message is shown. An empty file
        ' input still posts one entry whose name has no extension, so that case falls through to
        ' the extension error.
        If collUploadedFiles.Count = 0 Then
            ShowReport(1, _e_uploadEmpty, Nothing, True)
            Exit Sub
        End If

        ' Path.GetFileName strips any client-side folder path that some browsers include in
        ' FileName.
        trimmedFileName = Path.GetFileName(collUploadedFiles(0).FileName)
        extFileName = Path.GetExtension(trimmedFileName).ToLower

        If extFileName <> _acceptedFileExtension Then
            ShowReport(1, _e_uploadExtension, Nothing, True)
        Else
            byteArray = InOut.StreamToByteArray(collUploadedFiles(0).InputStream, collUploadedFiles(0).ContentLength)

            cntErrors = 0
            ret = ""
            ' An uploaded file is merged without clearing tables first and without recording an
            ' autobackup.
            ImportData(byteArray, False, False, cntErrors, ret)

            ShowReport(cntErrors, ret, byteArray, True)

            ' The local server reloads even when the import reported errors.
            ReloadProfilesAndPollData(_license.autoprovURL)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the local database with a copy from the primary server. A fallback server returns
    ''' early, so only the primary direction of this server type pulls.
    ''' </summary>
    Protected Sub btn_ImportFromPrimary_Click(sender As Object, e As ImageClickEventArgs) Handles btn_ImportFromPrimary.Click
        If _license.serverType = XLicense.Enums.ServerType.fallback Then
            Exit Sub
        End If

        ' The primary server's details come from the session, not from the license object.
        Dim primaryServerInfo As XLicense.LicPrimaryServer = Session("Session_PrimaryServer")

        If primaryServerInfo.AutoprovURL > "" Then
            ' SecurityProtocol is process-wide in .NET, so this TLS 1.1/1.2 setting also affects
            ' other outgoing connections in the application.
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12

            Dim URL_export = Services.BuildServiceURL(primaryServerInfo.AutoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.ExportDatabase_NoPollData, "", "", "")

            Dim expData() As Byte
            Dim cntErrors As Integer
            Dim ret As String

            ' Requests the export variant without poll data, with the timeout argument set to
            ' 1200.
            expData = HTTP.RequestBytes(URL_export, "", "", "", 1200, "")

            cntErrors = 0
            ret = ""
            ' Remote imports clear the tables first and record an autobackup, unlike file uploads.
            ImportData(expData, True, True, cntErrors, ret)

            ShowReport(cntErrors, ret, expData, True)

            ReloadProfilesAndPollData(_license.autoprovURL)
        End If
    End Sub

    ''' <summary>
    ''' Sends a full export of the listed tables to the primary server, shows that server's reply,
    ''' and then reloads that server.
    ''' </summary>
    Protected Sub btn_ExportToPrimary_Click(sender As Object, e As ImageClickEventArgs) Handles btn_ExportToPrimary.Click
        If _license.serverType = XLicense.Enums.ServerType.fallback Then
            Exit Sub
        End If

        ' Only these eleven tables are exported; the same list is used for the fallback push.
        Dim tablesArray As AutoprovConsts.dbTables() = {primates, agents, groups, messages, AutoprovConsts.dbTables.params, profiles, box2i, codec, templates, socials, pictures}
        Dim primaryServerInfo As XLicense.LicPrimaryServer
        Dim expData() As Byte
        Dim URL_import As String
        Dim report As String

        primaryServerInfo = Session("Session_PrimaryServer")
        If primaryServerInfo.AutoprovURL > "" Then
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
            expData = Queries2.ImportExport.ExportDatabase(tablesArray, Nothing)
            URL_import = Services.BuildServiceURL(primaryServerInfo.AutoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.ImportDatabase, "", "", "")

            report = ""
            HTTP.PostBytes(URL_import, expData, report)

            ' The remote reply is plain text, so line breaks are turned into <br> tags for the
            ' HTML dialog.
            Notification.DialogBox.ShowDialogBox(Replace(report, Environment.NewLine, "<br>"), False, 0)
            ' This targets the primary URL, because the data now lives there and not on the local
            ' server.
            ReloadProfilesAndPollData(primaryServerInfo.AutoprovURL)
        End If
    End Sub

    ''' <summary>
    ''' Pulling from the fallback requires that this server is not primary, that fallback is enabled
    ''' and that a fallback URL is set; otherwise the handler does nothing.
    ''' </summary>
    Protected Sub btn_ImportFromFallback_Click(sender As Object, e As ImageClickEventArgs) Handles btn_ImportFromFallback.Click
        If _license.serverType = XLicense.Enums.ServerType.primary Then Exit Sub
        If Not _license.enableFallback Then Exit Sub
        If _license.fallbackAutoprovURL = "" Then Exit Sub

        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12

        ' Unlike the primary calls, the fallback service URL carries this server's GUID.
        Dim URL_export = Services.BuildServiceURL(_license.fallbackAutoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.ExportDatabase_NoPollData, "",
                                                  _license.serverGUID, "")
        Dim expData() As Byte
        Dim cntErrors As Integer
        Dim ret As String

        expData = HTTP.RequestBytes(URL_export, "", "", "", 1200, "")

        cntErrors = 0
        ret = ""
        ImportData(expData, True, True, cntErrors, ret)

        ShowReport(cntErrors, ret, expData, True)

        ReloadProfilesAndPollData(_license.autoprovURL)
    End Sub

    ''' <summary>
    ''' Uses the same guards as the pull handler, then pushes the same eleven-table export to the
    ''' fallback server and reloads it.
    ''' </summary>
    Protected Sub btn_ExportToFallback_Click(sender As Object, e As ImageClickEventArgs) Handles btn_ExportToFallback.Click
        If _license.serverType = XLicense.Enums.ServerType.primary Then Exit Sub
        If Not _license.enableFallback Then Exit Sub
        If _license.fallbackAutoprovURL = "" Then Exit Sub

        Dim tablesArray As AutoprovConsts.dbTables() = {primates, agents, groups, messages, AutoprovConsts.dbTables.params, profiles, box2i, codec, templates, socials, pictures}
        Dim expData() As Byte
        Dim URL_import, report As String

        ' Building the export before setting the TLS protocol makes no difference, because the
        ' export involves no network access.
        expData = Queries2.ImportExport.ExportDatabase(tablesArray, Nothing)
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
        URL_import = Services.BuildServiceURL(_license.fallbackAutoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.ImportDatabase, "",
                                              _license.serverGUID, "")

        report = ""
        HTTP.PostBytes(URL_import, expData, report)

        Notification.DialogBox.ShowDialogBox(Replace(report, Environment.NewLine, "<br>"), False, 0)
        ReloadProfilesAndPollData(_license.fallbackAutoprovURL)
    End Sub

    ''' <summary>
    ''' Forwards the bytes to the library import and turns its counters into an HTML report for
    ''' ShowReport. cntErrors and report are written back to the caller.
    ''' </summary>
    Private Sub ImportData(data() As Byte, clearBeforeImport As Boolean, autobackup As Boolean, ByRef cntErrors As String, ByRef report As String)
        ' Empty input yields one error, so ShowReport keeps the dialog open without redirecting to
        ' login.
        If data Is Nothing OrElse data.Length = 0 Then
            report = "Imported data buffer seems to be empty!"
            cntErrors = 1
            Exit Sub
        End If

        Dim cntTotalTables, cntClearedTables, cntTotalRows As Integer, requireReloadSchemes, reconfigureServer As Boolean, retValue As Boolean
        Dim report_b, report_r As System.Text.StringBuilder

        cntTotalTables = 0
        cntClearedTables = 0
        cntTotalRows = 0
        reconfigureServer = False
        requireReloadSchemes = False
        ' The library fills in the counters and flags. If it returns False, report keeps the
        ' caller's value and only cntErrors may have changed.
        retValue = Queries2.ImportExport.ImportData(data, clearBeforeImport, cntTotalTables, cntClearedTables, cntTotalRows, cntErrors, reconfigureServer, requireReloadSchemes)

        If retValue Then
            ' Only imports from the primary or fallback server pass True here, so only those
            ' record an autobackup.
            If autobackup Then
                Queries2.ImportExport.SaveAutoBackup(data.Length, cntTotalTables, cntTotalRows, cntErrors)
            End If

            If requireReloadSchemes Then
                ' The flag is overwritten with the result of UpdateSchemes, so the "reloaded" line
                ' below appears only when that call returns True.
                requireReloadSchemes = Queries2.Agents.UpdateSchemes(vars.agent.GUID, HelpersObnorelPublic.Common.ArrayToString(vars.agent.Schemes, ";"))
            End If

            report_b = New StringBuilder
            ' The report reads, for example, "12 tables affected<br>3 tables cleared<br>540
            ' inserts done<br>0 skip errors".
            report_b.AppendFormat("{0} tables affected", cntTotalTables)
            report_b.Append("<br>")
            report_b.AppendFormat("{0} tables cleared", cntClearedTables)
            report_b.Append("<br>")
            report_b.AppendFormat("{0} inserts done", cntTotalRows)
            report_b.Append("<br>")
            report_b.AppendFormat("{0} skip errors", cntErrors)

            If requireReloadSchemes Then
                report_b.Append("<br>")
                report_b.AppendFormat("Application schemes reloaded: {0}", requireReloadSchemes.ToString)
            End If

            report = report_b.ToString

            ' When the import asks for server reconfiguration, an AJAX response script sends the
            ' browser to the login page after 10000 ms.
            If reconfigureServer Then
                report_r = New StringBuilder
                report_r.AppendFormat("setTimeout(""document.location='{0}'"", 10000)", "../../editor/builder/login.aspx")
                _rAjaxManager.ResponseScripts.Add(report_r.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the report in a modal jQuery UI dialog. With zero errors, both OK and close go to the
    ''' login page, so the user signs in again on the imported data; otherwise OK only closes the
    ''' dialog.
    ''' </summary>
    Private Sub ShowReport(cntErrors As Integer, report As String, data As Byte(), useScriptManager As Boolean)
        Dim sb As New StringBuilder
        Dim eol As String = Environment.NewLine

        If data IsNot Nothing Then
            ' Appends the payload size in readable form, for example "<br>Total: <b>2 MB</b>
            ' bytes".
            report &= String.Format("<br>Total: <b>{0}</b> bytes", HelpersObnorelPublic.Common.GetFileSize(data.Length, True))
        End If

        sb.Append(eol & "$(document).ready(function(){")
        sb.Append(eol & "        $('<div></div>')")
        sb.Append(eol & "        .appendTo('body')")
        sb.Append(eol & "        .empty()")
        sb.Append(eol & "        .css({'text-align':'center'})")
        ' The report text is placed inside a single-quoted JavaScript string, and it already
        ' contains <br> tags.
        sb.Append(eol & $"  .html('{report}')")
        sb.Append(eol & "        .dialog({")
        sb.Append(eol & "            bgiframe: true,")
        sb.Append(eol & "            autoOpen: true,")
        sb.Append(eol & "            modal: true,")
        If cntErrors = 0 Then
            sb.Append(eol & $"  close: function() {{ window.location.replace('{"../../editor/builder/login.aspx"}') }},")
            sb.Append(eol & "        buttons: {")
            sb.Append(eol & $"      OK: function() {{ window.location.replace('{"../../editor/builder/login.aspx"}') }}")
            sb.Append(eol & "        }")
        Else
            sb.Append(eol & "        buttons: {")
            sb.Append(eol & "            OK: function() { $(this).dialog('close'); }")
            sb.Append(eol & "        }")
        End If
        sb.Append(eol & "        });")
        sb.Append(eol & "});")

        If useScriptManager Then
            ' Every caller passes True, so the block is registered through ScriptManager, which
            ' also works for the AJAX-enabled buttons.
            ScriptManager.RegisterClientScriptBlock(Page, Me.Page.GetType(), "", sb.ToString(), True)
        Else
            Scripts.RegisterBlockHeader(sb.ToString, False)
        End If
    End Sub

End Class
