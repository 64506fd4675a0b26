' Builds the shared frame for the editor pages: it checks the session and license, registers
' scripts and styles, draws the top banner with navigation icons and buttons, and sets up the
' Telerik AJAX manager and popup window. Page_Init and rWinManager_Init both go through InitPage,
' which fills the agent, license and label fields that every drawing method then reads. A popup
' close can send the ID in hid_AjaxRequestArgs back through rAjaxManager_AjaxRequest, which
' rebinds that grid. When SESSION_TIMEOUT_MINUTES is above zero, a client-side countdown runs, and
' each AJAX response restarts it through rAjaxManager_OnResponseEnd.
Imports System
Imports System.Threading
Imports System.Text
Imports System.ComponentModel
Imports System.Configuration
Imports System.Data
Imports System.Reflection
Imports System.Resources
Imports System.Web
Imports System.Web.Profile
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security.AntiXss
Imports Telerik.Web.UI
Imports ObnorelPublic
Imports ObnorelTelerik
Imports HelpersAutoprov
Imports HelpersObnorelPublic
Imports HelpersObnorelTelerik


Partial Public Class editor_builder_mp_editor
	Inherits System.Web.UI.MasterPage

    ''' <summary>
    ''' Read from the session key "SessionVariables" in InitPage and written back to the same key in
    ''' Page_Unload, so changes made during the request stay in the session.
    ''' </summary>
    Protected vars As SessionVars
    ''' <summary>
    ''' Guards InitPage so it does its work once per request, whichever of its two callers runs
    ''' first.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    Private _license As HelpersAutoprov.XLicense.Lic
    Private pAgent As Structures.Agent
    ''' <summary>
    ''' Computed once in InitPage from the license's customer GUID and the agent type. It gates the
    ''' license calculation and pricing icons and the command link.
    ''' </summary>
    Private pIsWwwMyProvisioningSuperAdmin As Boolean

    ''' <summary>
    ''' Localized texts filled by LoadLabels. They are empty until InitPage has run.
    ''' </summary>
    Private _t_ok, _t_cancel, _t_sessionTimeout As String
    Private _t_schemes, _t_API_IP_Restrictions, _t_licenseKeys, _t_licenseCalculation, _t_errorparams As String
    Private _t_messages, _t_logs, _t_pollStats, _t_agents, _t_importexport, _t_system, _t_software, _t_license, _t_about As String
    Private _t_licensePricing As String
    Private _t_logout, _a_logout As String
    Private _t_helpEnglish, _t_helpGerman As String

    ''' <summary>
    ''' CSS class shared by the session timeout dialog built in DrawCountdown and the countdown tick
    ''' that opens it, so both must use this value.
    ''' </summary>
    Private Const _css_div_sessionTimeout As String = "div_sessionTimeout"

    ''' <summary>
    ''' Declaration order sets the order of the navigation icons. Each member name is also put into
    ''' the icon file name format in DrawNavItem.
    ''' </summary>
    Private Enum NavItems
        Schemes
        API_IP_Restrictions
        LicenseKeys
        LicenseCalculation
        LicensePricing
        ErrorParams
        Messages
        Logs
        Agents
        ImportExport
        System
        Software
        License
    End Enum

    ''' <summary>
    ''' Prepares the shared state that every other method needs. It can run from rWinManager_Init,
    ''' because ASP.NET raises Init on child controls before the master page, or from Page_Init.
    ''' </summary>
    Protected Sub InitPage()
        If Not _pageInitialized Then
            _pageInitialized = True

            ' A session value of another type makes DirectCast throw. The exception is swallowed,
            ' so vars stays Nothing and the redirect below handles it.
            Try
                vars = DirectCast(Session("SessionVariables"), SessionVars)
            Catch
            End Try

            ' Response.Redirect(url) ends the response, so the code below never runs without a
            ' logged-in agent.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then
                Response.Redirect("../../editor/builder/error.aspx")
            End If

            ' The license is kept in application state. Every later step, including ShowServerInfo
            ' and DrawTopBanner, dereferences it.
            _license = DirectCast(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
            If _license Is Nothing Then
                Response.Redirect("../../editor/builder/error.aspx")
            End If

            pAgent = vars.agent
            pIsWwwMyProvisioningSuperAdmin = HelpersAutoprov.Common.IsMelvaRexSuperAdmin(_license.customerGUID, pAgent.AgentType)

            Scripts.RegisterFileHeader(Page, "~/js/jquery.js", False)
            Scripts.RegisterFileHeader(Page, "~/js/jquery-ui.js", False)
            Scripts.RegisterFileHeader(Page, "~/js/jquery.ak.js", False)
            Scripts.RegisterFileHeader(Page, "~/js/jquery.clipboard.js", False)
            Styles.RegisterStyleFile(Page, Consts.URLs.CSS.Common, False)
            Styles.RegisterStyleFile(Page, Consts.URLs.CSS.Master, False)
            Styles.RegisterStyleFile(Page, Consts.URLs.CSS.jQueryUI, False)

            Styles.RegisterFavIcon(Page, Consts.URLs.Images.Others.favicon, False)
            Notification.DialogBox.InitDialogBox()
            Notification.LoadingBox.InitLoadingBox()

            ' Labels must be loaded before DrawTopBanner and DrawButtons, which run later in
            ' Page_Init and read the _t_ fields.
            LoadLabels()

            hid_AlphaIndex.Value = Request.QueryString("alphaIndex")
        End If
    End Sub

    ''' <summary>
    ''' InitPage must come first, because the title, banner and buttons read vars, _license and the
    ''' labels. LoadJS also needs the popup window that rWinManager_Init has already added.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitPage()
        HeaderTitle()
        DrawTopBanner()
        DrawButtons()
        LoadJS()
        LoadCSS()
    End Sub

    ''' <summary>
    ''' The loading panels use the "Default" skin, matching the grid colours in LoadCSS.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        rAjaxLoadPanel.EnableEmbeddedSkins = True
        rAjaxLoadPanel.Skin = "Default"

        Dim imgLoading As New Image()
        imgLoading.ImageUrl = Consts.URLs.Images.Others.loading16
        rAjaxLoadPanelSmall.Skin = "Default"
        ' Replaces whatever the small loading panel held with a single 16-pixel loading image.
        rAjaxLoadPanelSmall.Controls.Clear()
        rAjaxLoadPanelSmall.Controls.Add(imgLoading)

        ' setup ajax rebind for grid
        Dim rGrid As Telerik.Web.UI.RadGrid = DirectCast(cph_01.FindControl("rGrid"), Telerik.Web.UI.RadGrid)
        ' Content pages without a control named "rGrid" in cph_01 get no grid AJAX binding. For
        ' those that have one, an AJAX request from the manager updates the grid and shows the
        ' main loading panel over it.
        If rGrid IsNot Nothing Then
            rAjaxManager.AjaxSettings.AddAjaxSetting(rAjaxManager, rGrid, rAjaxLoadPanel)
        End If

        ' Ties into the client function written by LoadJS, which restarts the session countdown
        ' after each AJAX response.
        rAjaxManager.ClientEvents.OnResponseEnd = "rAjaxManager_OnResponseEnd"

        AddAutoReloader()
        ShowServerInfo()
    End Sub

    ''' <summary>
    ''' vars is Nothing only when InitPage never loaded it, and then the session entry is left
    ''' untouched.
    ''' </summary>
    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
       If vars IsNot Nothing Then
            Session.Item("SessionVariables") = vars
        End If
    End Sub

    Protected Sub sm_Init(sender As Object, e As EventArgs) Handles sm.Init
        sm.EnablePartialRendering = True
    End Sub

    ''' <summary>
    ''' Adds one reusable modal window, "rWin_mp". LoadJS looks it up as Windows(0) to resize it, so
    ''' it must stay the first window.
    ''' </summary>
    Protected Sub rWinManager_Init(sender As Object, e As EventArgs) Handles rWinManager.Init
        InitPage()

        Dim rWin As New Telerik.Web.UI.RadWindow
        With rWin
            .ID = "rWin_mp"
            ' The window is kept after closing. rWinManager_BeforeClose points it at the loading
            ' page on each close, so the next opening starts from there.
            .DestroyOnClose = False
            .ReloadOnShow = False
            .VisibleOnPageLoad = False
            .Modal = True
            .ShowContentDuringLoad = True
            .VisibleStatusbar = False
            .Animation = WindowAnimation.None
            .Behaviors = WindowBehaviors.Close Or WindowBehaviors.Reload
            .EnableEmbeddedSkins = False
            .Skin = "Default"
            .OnClientBeforeClose = "rWinManager_BeforeClose"
        End With
        rWinManager.Windows.Add(rWin)

        HelpersObnorelTelerik.RadWindow.SetOpenWindowScript()
    End Sub

    ''' <summary>
    ''' e.Argument is the value that the client close handler read from hid_AjaxRequestArgs, and it
    ''' is treated as a control ID. The string comparison is true only for a non-empty value,
    ''' because Nothing compares equal to "". A non-grid or unknown ID does nothing.
    ''' </summary>
    Protected Sub rAjaxManager_AjaxRequest(sender As Object, e As AjaxRequestEventArgs) Handles rAjaxManager.AjaxRequest
        Dim radButton As String = e.Argument
        If radButton > "" Then
            Dim wc As Object = cph_01.Page.FindControl(radButton)
            If (TypeOf (wc) Is Telerik.Web.UI.RadGrid) Then
                Dim grid As Telerik.Web.UI.RadGrid
                grid = DirectCast(wc, Telerik.Web.UI.RadGrid)
                grid.Rebind()
            End If
        End If

        ' Clears the running countdown interval once the AJAX response is loaded. The client
        ' OnResponseEnd handler calls start_countdown, which clears any interval and starts a new
        ' one at the full session length.
        If Consts.ConfigManager.SESSION_TIMEOUT_MINUTES > 0 Then
            Dim script As New StringBuilder()
            With script
                .Append(Environment.NewLine & "$(document).ready(function(){")
                .Append(Environment.NewLine & "    clearInterval(countdown_interval);")
                .Append(Environment.NewLine & "});")
            End With
            Scripts.RegStartupScript(script.ToString, "")
        End If
    End Sub

    ''' <summary>
    ''' Texts come from the resource set for the agent's language under the key
    ''' "editor_builder_mp_editor". Each number selects one entry, so changing a number changes
    ''' which text a label shows.
    ''' </summary>
    Private Sub LoadLabels()
        Dim rm As ResourceManager = Resources.GetResourceManager(vars.Language)
        Dim tc As String = "editor_builder_mp_editor"
        Dim ct As String = ""

        _t_ok = Resources.GetGeneralString(rm, Resources.GeneralStrings.ok, "", True)
        _t_cancel = Resources.GetGeneralString(rm, Resources.GeneralStrings.cancel, "", True)
        _t_logout = Resources.GetString(rm, tc, ct, 1, True)
        _a_logout = Resources.GetString(rm, tc, ct, 2, False)
        _t_helpEnglish = Resources.GetString(rm, tc, ct, 3, False)
        _t_helpGerman = Resources.GetString(rm, tc, ct, 4, False)
        _t_about = Resources.GetString(rm, tc, ct, 5, False)

        _t_schemes = Resources.GetString(rm, tc, ct, 11, True)
        _t_errorparams = Resources.GetString(rm, tc, ct, 12, True)
        _t_messages = Resources.GetString(rm, tc, ct, 13, True)
        _t_logs = Resources.GetString(rm, tc, ct, 14, True)
        _t_agents = Resources.GetString(rm, tc, ct, 15, True)
        _t_importexport = Resources.GetString(rm, tc, ct, 16, True)
        _t_system = Resources.GetString(rm, tc, ct, 17, True)
        _t_software = Resources.GetString(rm, tc, ct, 18, True)
        _t_license = Resources.GetString(rm, tc, ct, 19, True)
        _t_sessionTimeout = Resources.GetString(rm, tc, ct, 20, False)
        _t_pollStats = Resources.GetString(rm, tc, ct, 21, False)
        _t_licenseKeys = Resources.GetString(rm, tc, ct, 22, True)
        _t_licenseCalculation = Resources.GetString(rm, tc, ct, 23, True)
        _t_licensePricing = Resources.GetString(rm, tc, ct, 24, True)
        _t_API_IP_Restrictions = Resources.GetString(rm, tc, ct, 25, True)

        ' Fills div_versionHint's text from the same resource key.
        Resources.GetControlString(rm, tc, ct, True, div_versionHint)
    End Sub

    ''' <summary>
    ''' Writes the master page's client functions as one header block named "js_master_page". It
    ''' uses client IDs of hid_AjaxRequestArgs, rAjaxManager, div_topBanner and the first popup
    ''' window, so those controls must exist before Page_Init calls it.
    ''' </summary>
    Private Sub LoadJS()
        With New StringBuilder
            .Append(Environment.NewLine & "function rAjaxManager_OnResponseEnd() {")
            .Append(Environment.NewLine & "  try {")
            .Append(Environment.NewLine & "    start_countdown();")
            .Append(Environment.NewLine & "  } catch (e1) {}")
            .Append(Environment.NewLine & "}")

            ' On popup close, it starts an AJAX request when either the close call passed an
            ' argument or the popup page has a ".hidUpdate" element with a non-empty value. The
            ' request carries hid_AjaxRequestArgs, which reaches rAjaxManager_AjaxRequest on the
            ' server. Errors from reading the popup's frame are ignored.
            .Append(Environment.NewLine & "function rWinManager_BeforeClose(sender, eventArgs) {")
            .Append(Environment.NewLine & "  var radWin = GetRadWindowManager().getActiveWindow();")
            .Append(Environment.NewLine & "  var content = radWin.get_contentFrame().contentWindow;")
            .Append(Environment.NewLine & "  try {")
            .AppendFormat(Environment.NewLine & "var hid_update = content.$('.{0}');", "hidUpdate")
            .Append(Environment.NewLine & "      var update = (hid_update && hid_update.val() && hid_update.val().length>0);")

            .Append(Environment.NewLine & "      var arg = eventArgs.get_argument();")
            .Append(Environment.NewLine & "      if (arg || update) {")
            .AppendFormat(Environment.NewLine & "    var ajaxRequestArgs = $('#{0}').val();", hid_AjaxRequestArgs.ClientID)
            .AppendFormat(Environment.NewLine & "    $find('{0}').ajaxRequest(ajaxRequestArgs);", rAjaxManager.ClientID)
            .Append(Environment.NewLine & "      }")
            .Append(Environment.NewLine & "  } catch (e2) {}")
            .AppendFormat(Environment.NewLine & "  radWin.setUrl('{0}');", "../../editor/builder/popupLoading.aspx")
            .Append(Environment.NewLine & "}")

            ' Keeps the popup 60 pixels narrower than the page body on every browser resize.
            ' Example: a 1280-pixel-wide body gives a 1220-pixel window.
            .Append(Environment.NewLine & "function rWin_Resize(sender, eventArgs) {")
            .Append(Environment.NewLine & "        var radWM = GetRadWindowManager();")
            .Append(Environment.NewLine & "        if (!radWM) return;")
            .AppendFormat(Environment.NewLine & "  var radWin = radWM.getWindowById(""{0}"");", rWinManager.Windows(0).ClientID)
            .Append(Environment.NewLine & "        if (!radWin) return;")
            .Append(Environment.NewLine & "        radWin.set_width(document.body.offsetWidth - 60);")
            .Append(Environment.NewLine & "}")
            .Append(Environment.NewLine & "$(function(){")
            .Append(Environment.NewLine & "    $(window).resize(function(){")
            .Append(Environment.NewLine & "        rWin_Resize();")
            .Append(Environment.NewLine & "    });")
            .Append(Environment.NewLine & "});")

            .Append(Environment.NewLine & "$(function(){")
            ' Binds the banner and the hover captions of the navigation icons. The class names
            ' must match the "div_nav" class set in DrawTopBanner.
            .AppendFormat(Environment.NewLine & "$('#{0}').ak_FixObjScroll();", div_topBanner.ClientID)
            .AppendFormat(Environment.NewLine & "$('div .{0} ul li img').ak_ImageTitleHover( {{", "div_nav")
            .AppendFormat(Environment.NewLine & "  $class_nav_wrapper: '{0}',", "nav_wrapper")
            .AppendFormat(Environment.NewLine & "  $class_nav_caption: '{0}',", "nav_caption")
            .Append(Environment.NewLine & "        $fade_opacity: 0.5,")
            .Append(Environment.NewLine & "        $fade_speed: 500,")
            .Append(Environment.NewLine & "        $caption_margin: 26,")
            .Append(Environment.NewLine & "        $caption_speed: 500")
            .Append(Environment.NewLine & "    });")
            .Append(Environment.NewLine & "});")

            ' The about dialog opens when the "div_info" image made in DrawButtons is clicked. It
            ' shows the assembly's major, minor and build numbers, its revision and its date as
            ' dd-MM-yyyy.
            Dim v As New HelpersObnorelPublic.Common.AssemblyVersion
            Dim vParams() As String = {v.Major, v.Minor, v.Build, v.Revision, Format(v.AssemblyDate, "dd-MM-yyyy")}
            .Append(Environment.NewLine & "$(function(){")
            .AppendFormat(Environment.NewLine & "  $('.{0}').click(function() {{", "div_info")
            .Append(Environment.NewLine & "            $('<div/>').appendTo('body').empty()")
            .AppendFormat(Environment.NewLine & "          .html('Version: {0}.{1}.{2}<br>Build: {3}<br>Date: {4}<br><br>Copyright © Contoso Networks 2015')", vParams)
            .Append(Environment.NewLine & "                .dialog({")
            .Append(Environment.NewLine & "                    autoOpen: true, modal: true,  width: 360, zIndex: 10000,")
            .Append(Environment.NewLine & "                    buttons: {  OK: function() { $(this).dialog('close'); } }")
            .Append(Environment.NewLine & "                });")
            .Append(Environment.NewLine & "            });")
            .Append(Environment.NewLine & "});")
            Scripts.RegisterBlockHeader(.ToString, "js_master_page")
        End With
    End Sub

    ''' <summary>
    ''' Grid colours for alternate and deleted rows, limited to the "Default" skin class. Grids with
    ''' another skin keep their own colours.
    ''' </summary>
    Private Sub LoadCSS()
        Dim cssClass As String = "Default"

        Dim css As New StringBuilder
        With css
            .AppendFormat(Environment.NewLine & ".RadGrid_{0} .rgAltRow {{ background-color:gainsboro !important; }}", cssClass)
            .AppendFormat(Environment.NewLine & ".RadGrid_{0} .rgRowDeleted {{ background-color:peachpuff !important; }}", cssClass)
        End With
        Styles.RegisterStyleBlock(css, "")
    End Sub

    ''' <summary>
    ''' With a session timeout of zero, no countdown is drawn. A hidden zero-size iframe loading
    ''' autoReloader.aspx is added instead.
    ''' </summary>
    Private Sub AddAutoReloader()
        If Consts.ConfigManager.SESSION_TIMEOUT_MINUTES = 0 Then
            div_autoReloader.Style.Add("display", "none")
            div_autoReloader.InnerHtml = String.Format("<iframe border=""0"" width=""0"" height=""0"" name=""autoReload"" src=""{0}""></iframe>", "../../editor/builder/autoReloader.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Shown unless the license's server type is none. It lists the autoprov URL and each primary
    ''' server from the license.
    ''' </summary>
    Private Sub ShowServerInfo()
        If _license.serverType = HelpersAutoprov.XLicense.Enums.ServerType.none Then
            div_serverInfo.Visible = False
        Else
            div_serverInfo.Attributes.Add("class", "div_serverInfo")
            Dim serverCurrent = DirectCast(Session("Session_PrimaryServer"), HelpersAutoprov.XLicense.LicPrimaryServer)

            Dim sb As New System.Text.StringBuilder()
            With sb
                .AppendFormat("autoprov url: {0}", _license.autoprovURL)

                Dim server As HelpersAutoprov.XLicense.LicPrimaryServer
                For Each server In _license.PrimaryServers
                    .Append("<br>")
                    ' The server stored in the session under "Session_PrimaryServer" is shown in
                    ' green when its ServerGUID matches. All others, or all of them when that
                    ' session entry is missing, are gray.
                    .AppendFormat("<span style='color:{0}'>", IIf(serverCurrent IsNot Nothing AndAlso serverCurrent.ServerGUID = server.ServerGUID, "green", "gray"))
                    ' Each server name links to its autoprov URL with "?echo" appended and opens
                    ' in a new tab.
                    .AppendFormat("Primary server: ""<b><a href='{0}?echo' target='_blank' title='{0}'>{1}</a></b>""", server.AutoprovURL, server.Description)
                    .AppendFormat("</span>")
                Next
            End With
            div_serverInfo.InnerHtml = sb.ToString()

            Dim script As New Text.StringBuilder
            With script
                .Append("$(document).ready(function(){")
                ' Adds bottom padding to the body equal to the server panel's height plus 10
                ' pixels, so that space is kept free below the page content.
                .AppendFormat("$('body').css('padding-bottom', $('#{0}').height() + 10);", div_serverInfo.ClientID)
                .Append("});")
            End With
            Scripts.RegStartupScript(script.ToString, False)
        End If
    End Sub

    Private Sub HeaderTitle()
        Page.Header.Title = vars.sys_pageTitle
    End Sub

    ''' <summary>
    ''' Builds a div.div_nav with a list of icons, one per NavItems member that the agent may see.
    ''' The demo marker is appended after the list.
    ''' </summary>
    Private Sub DrawTopBanner()
        div_topBanner.Attributes.Add("class", "div_topBanner")

        Dim navLabel As String = ""
        Dim navURL As String = ""
        Dim ctrlDivNav As New HtmlGenericControl("div")
        Dim ctrlNavUl As New HtmlGenericControl("ul")
        div_topBanner.Controls.Add(ctrlDivNav)
        ctrlDivNav.Controls.Add(ctrlNavUl)
        ctrlDivNav.Attributes.Add("class", "div_nav")

        ' navLabel and navURL are declared outside the loop. A member added to NavItems without a
        ' matching Case would keep the default permission below and the previous item's label and
        ' URL.
        For Each nav As NavItems In [Enum].GetValues(GetType(NavItems))
            ' Default permission, used only when no Case sets allowed. Every current member has a
            ' Case that overwrites it.
            Dim allowed As Boolean = pAgent.AgentType < Consts.AgentType.System

            Select Case nav
                Case NavItems.Schemes
                    navLabel = _t_schemes
                    navURL = "../../editor/phone_params/schemes.aspx"
                    allowed = HelpersObnorelPublic.PageRights.HasRight(pAgent, 21, 22)
                Case NavItems.LicenseKeys
                    navLabel = _t_licenseKeys
                    navURL = "../../editor/licensing/licenseKeys.aspx"
                    ' And evaluates both sides, so HasRight is called even when licensing is
                    ' disabled. The icon appears only if both are true.
                    allowed = _license.Licensing.Enabled And _
                              HelpersObnorelPublic.PageRights.HasRight(pAgent, 121, 122)
                Case NavItems.API_IP_Restrictions
                    navLabel = _t_API_IP_Restrictions
                    navURL = "../../editor/licensing/API_IP_Restrictions.aspx"
                    allowed = _license.Licensing.Enabled And _
                              HelpersObnorelPublic.PageRights.HasRight(pAgent, 137, 138)
                Case NavItems.LicenseCalculation
                    navLabel = _t_licenseCalculation
                    navURL = "../../editor/licensing/licenseCalculation.aspx"
                    ' Needs licensing enabled, the rights check and the super admin flag from
                    ' InitPage.
                    allowed = _license.Licensing.Enabled And _
                              HelpersObnorelPublic.PageRights.HasRight(pAgent, 131, 132) And
                              pIsWwwMyProvisioningSuperAdmin
                Case NavItems.LicensePricing
                    navLabel = _t_licensePricing
                    navURL = "../../editor/licensing/licensePricing.aspx"
                    allowed = _license.Licensing.Enabled And _
                              HelpersObnorelPublic.PageRights.HasRight(pAgent, 135, 136) And
                              pIsWwwMyProvisioningSuperAdmin
                Case NavItems.ErrorParams
                    navLabel = _t_errorparams
                    navURL = "../../editor/phone_params/errorParams.aspx"
                    allowed = HelpersObnorelPublic.PageRights.HasRight(pAgent, 45, 46)
                Case NavItems.Messages
                    navLabel = _t_messages
                    navURL = "../../editor/phone_params/messages.aspx"
                    allowed = HelpersObnorelPublic.PageRights.HasRight(pAgent, 51, 52)
                Case NavItems.Logs
                    navLabel = _t_logs
                    navURL = "../../editor/logs/logs.aspx"
                    allowed = HelpersObnorelPublic.PageRights.HasRight(pAgent, 61, 62)
                Case NavItems.Agents
                    navLabel = _t_agents
                    navURL = "../../editor/system/agents.aspx"
                    allowed = HelpersObnorelPublic.PageRights.HasRight(pAgent, 11, 12)
                Case NavItems.ImportExport
                    navLabel = _t_importexport
                    navURL = "../../editor/system/importExport.aspx"
                    ' Passes the same number twice, unlike the other entries.
                    allowed = HelpersObnorelPublic.PageRights.HasRight(pAgent, 72, 72)
                Case NavItems.System
                    navLabel = _t_system
                    navURL = "../../editor/system/configuration.aspx"
                    allowed = HelpersObnorelPublic.PageRights.HasRight(pAgent, 91, 92)
                Case NavItems.Software
                    navLabel = _t_software
                    navURL = "../../editor/system/software.aspx"
                    allowed = HelpersObnorelPublic.PageRights.HasRight(pAgent, 81, 82)
                Case NavItems.License
                    navLabel = _t_license
                    navURL = "../../editor/system/license.aspx"
                    allowed = HelpersObnorelPublic.PageRights.HasRight(pAgent, 95, 96)
            End Select

            If allowed Then DrawNavItem(ctrlNavUl, nav, navLabel, navURL)
        Next

        If _license.isDemoLicense Then
            Dim ctrlDemo As New HtmlGenericControl("div")
            div_topBanner.Controls.Add(ctrlDemo)
            ctrlDemo.InnerHtml = "demo"
            ctrlDemo.Attributes.Add("class", "div_demo")
        End If
    End Sub

    ''' <summary>
    ''' The icon path comes from menuIconsFormat filled with the enum member name, for example
    ''' "Logs" for NavItems.Logs. The label is only the image title, which the hover caption script
    ''' in LoadJS displays.
    ''' </summary>
    Private Sub DrawNavItem(parentCtrl As Control, navItem As NavItems, navItemLabel As String, navItemURL As String)
        Dim li As New HtmlGenericControl("li")
        Dim h As New HyperLink
        Dim i As New Image
        Dim imgSrc As String = String.Format(Consts.URLs.Images.Icons.x48.menuIconsFormat, [Enum].GetName(GetType(NavItems), navItem))
        parentCtrl.Controls.Add(li)
        li.Controls.Add(h)
        h.Controls.Add(i)
        h.NavigateUrl = navItemURL
        i.ImageUrl = imgSrc
        i.Attributes.Add("title", navItemLabel)
    End Sub

    ''' <summary>
    ''' Buttons are added left to right: the command link (super admins only), the about icon, the
    ''' English and German help links, logout, and the countdown when a timeout is set.
    ''' </summary>
    Private Sub DrawButtons()
        Dim ctrlButtons As New HtmlGenericControl("div")
        div_topBanner.Controls.Add(ctrlButtons)
        ctrlButtons.Attributes.Add("class", "div_buttons")

        If pIsWwwMyProvisioningSuperAdmin Then
            Dim lnkCmd As New HyperLink
            ctrlButtons.Controls.Add(lnkCmd)
            With lnkCmd
                .ImageUrl = Consts.URLs.Images.Icons.x32.cmd
                .ToolTip = _t_about
                .Target = "_blank"
                .NavigateUrl = "~/editor/builder/cmd.aspx"
            End With
        End If

        ' The "div_info" class is what the about dialog click handler in LoadJS selects on.
        Dim imgInfo As New Image()
        ctrlButtons.Controls.Add(imgInfo)
        imgInfo.Attributes.Add("class", "div_info")
        imgInfo.ImageUrl = Consts.URLs.Images.Icons.x32.info
        imgInfo.ToolTip = _t_about

        DrawHelpLink(ctrlButtons, HelpersAutoprov.Enums.Language.English)
        DrawHelpLink(ctrlButtons, HelpersAutoprov.Enums.Language.German)

        Dim imgLogout As New Image()
        ctrlButtons.Controls.Add(imgLogout)
        imgLogout.ID = "btn_logout"
        imgLogout.ImageUrl = Consts.URLs.Images.Icons.x32.logout
        imgLogout.ToolTip = _t_logout
        ' Attaches a confirm dialog with the logout text and OK/Cancel labels to the logout image.
        ' The dialog goes to the error page.
        jQueryUI.RegisterDialogConfirm(imgLogout, _a_logout,
                                       _t_ok, _t_cancel, False, "",
                                       "../../editor/builder/error.aspx", True)

        If Consts.ConfigManager.SESSION_TIMEOUT_MINUTES > 0 Then
            DrawCountdown(ctrlButtons)
        End If
    End Sub

    ''' <summary>
    ''' Any language other than German gets the English tooltip and the "english" manual path. The
    ''' icon file comes from the language's numeric enum value.
    ''' </summary>
    Private Sub DrawHelpLink(parentDiv As HtmlGenericControl, language As HelpersAutoprov.Enums.Language)
        Dim h As New HyperLink
        parentDiv.Controls.Add(h)
        Dim helpURL As String = "https://www.helpdocs.example/manual/{0}/index.html"
        ' IIf returns Object and evaluates both branches. The result is converted implicitly to
        ' String.
        Dim helpLanguage As String = IIf(language = HelpersAutoprov.Enums.Language.German, "german", "english")

        h.ToolTip = IIf(language = HelpersAutoprov.Enums.Language.German, _t_helpGerman, _t_helpEnglish)
        h.ImageUrl = String.Format(Consts.URLs.Images.Icons.x32.format_help, CInt(language))
        h.NavigateUrl = String.Format(helpURL, helpLanguage)
        h.Target = "_blank"
    End Sub

    ''' <summary>
    ''' Emits client code that counts down from the server session timeout, draws a timer and a
    ''' shrinking bar, and opens the timeout dialog when the count reaches zero. start_countdown is
    ''' global, so the AJAX response handler in LoadJS can restart it.
    ''' </summary>
    Private Sub DrawCountdown(parentDiv As HtmlGenericControl)
        Dim divCountDown As New HtmlGenericControl("div")
        parentDiv.Controls.Add(divCountDown)

        Dim script As New Text.StringBuilder
        With script
            ' Splits seconds into zero-padded hours, minutes and seconds. Example: 3725 gives
            ' hours 1, remainder 125, minutes 2, seconds 5, so "01:02:05".
            .Append(Environment.NewLine & "function get_elapsed_time_string(total_seconds) {")
            .Append(Environment.NewLine & "    function pretty_time_string(num) {")
            .Append(Environment.NewLine & "        return ( num < 10 ? '0' : '') + num;")
            .Append(Environment.NewLine & "    }")
            .Append(Environment.NewLine & "    var hours = Math.floor(total_seconds / 3600);")
            .Append(Environment.NewLine & "    total_seconds = total_seconds % 3600;")
            .Append(Environment.NewLine & "    var minutes = Math.floor(total_seconds / 60);")
            .Append(Environment.NewLine & "    total_seconds = total_seconds % 60;")
            .Append(Environment.NewLine & "    var seconds = Math.floor(total_seconds);")
            .Append(Environment.NewLine & "    hours = pretty_time_string(hours);")
            .Append(Environment.NewLine & "    minutes = pretty_time_string(minutes);")
            .Append(Environment.NewLine & "    seconds = pretty_time_string(seconds);")
            .Append(Environment.NewLine & "    var currentTimeString = hours + ':' + minutes + ':' + seconds;")
            .Append(Environment.NewLine & "    return currentTimeString;")
            .Append(Environment.NewLine & "}")

            .Append(Environment.NewLine & "var countdown_interval;")
            .Append(Environment.NewLine & "function stop_countdown() {")
            .Append(Environment.NewLine & "    clearInterval(countdown_interval);")
            .Append(Environment.NewLine & "}")

            .Append(Environment.NewLine & "    function start_countdown() {")
            ' Clears any earlier interval first, so repeated calls after AJAX responses never run
            ' two timers at once.
            .Append(Environment.NewLine & "        stop_countdown();")
            ' The start value uses the server's Session.Timeout in minutes times 60. Example: 20
            ' minutes gives 1200 seconds.
            .AppendFormat(Environment.NewLine & "  var orig_seconds = {0};", Session.Timeout * 60)
            .Append(Environment.NewLine & "        var elapsed_seconds = orig_seconds;")
            .Append(Environment.NewLine & "        var div_timer = $('<div/>').text(get_elapsed_time_string(elapsed_seconds));")
            .Append(Environment.NewLine & "        var div_bar = $('<div/>').css({")
            .Append(Environment.NewLine & "            'text-align':'center',")
            .Append(Environment.NewLine & "            'width':'80px',")
            .Append(Environment.NewLine & "            'height':'4px',")
            .Append(Environment.NewLine & "            'border':'solid 1px gray',")
            .AppendFormat(Environment.NewLine & "      'background':'url({0}) no-repeat 0px 0px'", Consts.URLs.Images.Others.bgTimer_100)
            .Append(Environment.NewLine & "        });")
            .AppendFormat(Environment.NewLine & "  $('#{0}').empty().append(div_timer).append(div_bar).css({{", divCountDown.ClientID)
            .Append(Environment.NewLine & "            'text-align':'center',")
            .Append(Environment.NewLine & "            'width':'80px',")
            .Append(Environment.NewLine & "            'margin':'0px auto',")
            .Append(Environment.NewLine & "            'display':'table',")
            .Append(Environment.NewLine & "            'padding':'0px 3px 3px 3px'")
            .Append(Environment.NewLine & "        });")
            .Append(Environment.NewLine & "        countdown_interval = setInterval(function() {")
            .Append(Environment.NewLine & "            elapsed_seconds -= 1;")
            ' Exact equality with zero. The dialog opens once and the interval is cleared, so the
            ' count does not go below zero.
            .Append(Environment.NewLine & "            if (elapsed_seconds==0) {")
            .AppendFormat(Environment.NewLine & "          $('.{0}').dialog('open');", _css_div_sessionTimeout)
            .Append(Environment.NewLine & "                clearInterval(countdown_interval);")
            .Append(Environment.NewLine & "            }")
            .Append(Environment.NewLine & "            div_timer.text(get_elapsed_time_string(elapsed_seconds));")
            ' percent runs from 0 down to -1 as time passes. Example with 1200 seconds: at 900
            ' left it is -0.25, at 600 it is -0.5, and at 240 it is -0.8, which picks bgTimer_000.
            .Append(Environment.NewLine & "            var percent = (elapsed_seconds-orig_seconds)/orig_seconds;")
            ' The strict comparisons keep the starting background until the value passes -0.25.
            ' bgTimer_066, bgTimer_033 and bgTimer_000 then follow in that order.
            .Append(Environment.NewLine & "            if (percent<-0.75) {")
            .AppendFormat(Environment.NewLine & "          div_bar.css('background-image', 'url({0})')", Consts.URLs.Images.Others.bgTimer_000)
            .Append(Environment.NewLine & "            } else if (percent<-0.5) {")
            .AppendFormat(Environment.NewLine & "          div_bar.css('background-image', 'url({0})')", Consts.URLs.Images.Others.bgTimer_033)
            .Append(Environment.NewLine & "            } else if (percent<-0.25) {")
            .AppendFormat(Environment.NewLine & "          div_bar.css('background-image', 'url({0})')", Consts.URLs.Images.Others.bgTimer_066)
            .Append(Environment.NewLine & "            }")
            ' Shifts the bar's background left in proportion to the elapsed time across the
            ' 80-pixel bar. Example: percent -0.5 gives -40px.
            .Append(Environment.NewLine & "            div_bar.css('background-position', percent*80 +'px');")
            .Append(Environment.NewLine & "        }, 1000);")
            .Append(Environment.NewLine & "    }")

            ' On page ready, the countdown starts and the hidden timeout dialog is created with
            ' the localized text.
            .Append(Environment.NewLine & "$(function(){")
            .Append(Environment.NewLine & "    start_countdown();")
            .Append(Environment.NewLine & "    $('<div/>')")
            .Append(Environment.NewLine & "        .appendTo('body')")
            .Append(Environment.NewLine & "        .empty()")
            .AppendFormat(Environment.NewLine & "  .addClass('{0}')", _css_div_sessionTimeout)
            .Append(Environment.NewLine & "        .css({'text-align':'center'})")
            ' The timeout text is inserted into a single-quoted script string as it is, so a quote
            ' in the resource text would break the script.
            .AppendFormat(Environment.NewLine & "  .html('{0}')", _t_sessionTimeout)
            .Append(Environment.NewLine & "        .dialog({")
            .Append(Environment.NewLine & "            autoOpen: false,")
            .Append(Environment.NewLine & "            modal: true,")
            .Append(Environment.NewLine & "            bgiframe: true,")
            .Append(Environment.NewLine & "            draggable: false,")
            .Append(Environment.NewLine & "            zIndex: 10000,")
            ' Closing the dialog in any way, not only through OK, replaces the current location
            ' with the error page.
            .AppendFormat(Environment.NewLine & "      close: function(e, ui) {{ window.location.replace('{0}') }},", "../../editor/builder/error.aspx")
            .Append(Environment.NewLine & "            buttons: {")
            .Append(Environment.NewLine & "            OK: function() {")
            .AppendFormat(Environment.NewLine & "          window.location.replace('{0}');", "../../editor/builder/error.aspx")
            .Append(Environment.NewLine & "                $(this).dialog('close');")
            .Append(Environment.NewLine & "            }")
            .Append(Environment.NewLine & "            }")
            .Append(Environment.NewLine & "        });")
            .Append(Environment.NewLine & "});")

        End With

        Scripts.RegStartupScript(script.ToString, "")
    End Sub

End Class
