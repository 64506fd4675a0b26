Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports AutoprovConsts
Imports Telerik.Web.UI
Imports HelpersObnorelPublic.Common
Imports HelpersAutoprov.XLicense.Enums
Imports AutoprovSharedLibs.Enums.Services
Imports System.Text

''' <summary>
''' Lists provisioning schemes in a Telerik RadGrid, with a nested detail table for each scheme, and
''' acts on them through popups, duplicate, export, brand toggle, delete, restore and remove.
''' rGrid_Init fires before Page_Load and calls _initPage, which loads the session SessionVars, the
''' rights, the license and the labels that every later handler reads. Page_Load then wires Ajax,
''' builds the first-request controls and emits the client script. Rows come from
''' rGrid_NeedDataSource and are reshaped in rGrid_ItemCreated and rGridItemDataBound; commands
''' return through rGrid_ItemCommand or the duplicate button. Page_Unload writes vars back to the
''' session.
''' </summary>
Public Class editor_phone_params_schemes
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    'Controls
    Protected WithEvents hid_schemeGUID As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Filled from the alphaIndex query string on the first request only, then kept across
    ''' postbacks and passed to getSchemes as a filter on every rebind.
    ''' </summary>
    Protected WithEvents hid_AlphaIndex As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Agent filter copied from dd_Agents on each selection change; rGrid_NeedDataSource applies it
    ''' only when the agent type is admin or lower, and an empty value means no agent filter.
    ''' </summary>
    Protected WithEvents hid_AgentGUID As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Holds the GUID of the scheme chosen for duplication: showDuplicateScheme writes it on the
    ''' client, btn_DuplicateScheme_Click reads it back from Request.Form and then clears it.
    ''' </summary>
    Protected WithEvents hid_ExportSchemeGUID As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents alphaIndex As Global.ASP.editor_builder_alphaindex_ascx
    Protected WithEvents btn_Brands As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents td_brands As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents dd_Agents As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents td_agents As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents td_forSuperAdmin As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents rGrid As Global.Telerik.Web.UI.RadGrid
    ''' <summary>
    ''' Cell where showDuplicateScheme writes the chosen scheme's description inside the duplicate
    ''' dialog.
    ''' </summary>
    Protected WithEvents td_DuplicateSchemeDesc As Global.System.Web.UI.HtmlControls.HtmlTableCell
    ''' <summary>
    ''' Its three items are added in LoadObjects with the numeric enuDuplicateSchemeMethod values,
    ''' and the posted value picks what gets copied.
    ''' </summary>
    Protected WithEvents rad_DuplicateScheme As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents btn_DuplicateScheme As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' Registered as a jQuery UI dialog in LoadObjects and opened only by the client-side
    ''' showDuplicateScheme function.
    ''' </summary>
    Protected WithEvents tbl_DuplicateScheme As Global.System.Web.UI.HtmlControls.HtmlTable

    'Declarations
    Private Enum enuDuplicateSchemeMethod
        ''' <summary>
        ''' NotSet is never added to the radio list; a missing or unknown selection makes the
        ''' duplicate handler copy the scheme and params only, as with Schemes_Params.
        ''' </summary>
        NotSet = 0
        Schemes_Params = 1
        Schemes_Params_Groups = 2
        Schemes_Params_Groups_Accounts = 3
    End Enum
    ''' <summary>
    ''' The numeric values are written into the generated JavaScript (getUrl, getTitle, showDetails)
    ''' and into each row's popup links, so both sides always come from this single enum and stay in
    ''' step.
    ''' </summary>
    Private Enum enuShowDetailTypes
        scheme = 0
        schemeExtend = 1
        params = 2
        paramsEditor = 3
        accounts = 4
        logs = 5
        contacts = 6
        pollStats = 7
        brandFiles = 8
        brandSetups = 9
    End Enum
    ''' <summary>
    ''' Session-backed state loaded in _initPage and saved again in Page_Unload, so changes such as
    ''' toggling vars.Brands or adding a dealer scheme survive to the next request.
    ''' </summary>
    Protected vars As SessionVars
    ''' <summary>
    ''' Guards _initPage so its work (session read, rights check, license read, label loading) runs
    ''' at most once per request.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    Private _rightShow As Boolean = False
    Private _rightEdit As Boolean = False
    ''' <summary>
    ''' Application-wide license object; it decides column visibility, default poll timer, brand
    ''' names and the echo URL, so _initPage must run before it is read.
    ''' </summary>
    Private _license As HelpersAutoprov.XLicense.Lic
    Private _enableContacts As Boolean = False
    Private _enableACSProvisioning As Boolean = False
    ''' <summary>
    ''' Set in _initPage from the license's customer GUID and the agent type; it is the only thing
    ''' that shows the toggle-brand column.
    ''' </summary>
    Private _IsBribeRoSuperAdmin As Boolean = False

    Private Const _modalPopUpID As String = "ajax_popup"
    Private Const _modalEditorID As String = "ajax_editor"
    ''' <summary>
    ''' Column definitions for the master table, in display order; rGrid_ColumnCreated uses this
    ''' list for any table view that has detail tables.
    ''' </summary>
    Private pGridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
    ''' <summary>
    ''' Column definitions for the nested detail table, used by rGrid_ColumnCreated for the table
    ''' view without detail tables.
    ''' </summary>
    Private pGridColsBis As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
    ''' <summary>
    ''' The command names double as the unique names of their grid columns, so cells are looked up
    ''' with dItem(_commX) and rGrid_ItemCommand switches on the same strings.
    ''' </summary>
    Private Const _commEdit As String = "COMMAND_Edit"
    Private Const _comm_copyGUID As String = "COMMAND_CopyGUID"
    Private Const _commEditExtend As String = "COMMAND_EditExtend"
    Private Const _commToggleBrand As String = "COMMAND_ToggleBrand"
    Private Const _commDuplicate As String = "COMMAND_Duplicate"
    Private Const _commExport As String = "COMMAND_Export"
    Private Const _commDelete As String = "COMMAND_Delete"
    Private Const _commRestore As String = "COMMAND_Restore"
    Private Const _commRemove As String = "COMMAND_Remove"
    Private Const _commPollReload As String = "COMMAND_PollReload"
    Private Const _commSendMessage As String = "COMMAND_SendMessage"
    Private Const _commEcho As String = "COMMAND_Echo"

    ''' <summary>
    ''' Data field names from getSchemes, also used as column unique names and as DataKeyNames; a
    ''' rename must match the data source.
    ''' </summary>
    Private Const _i_GUID As String = "GUID"
    Private Const _i_Deleted As String = "Deleted"
    Private Const _i_showActions As String = "ShowActions"
    Private Const _i_ShowParams As String = "ShowParams"
    Private Const _i_ShowParamsEditor As String = "ShowParamsEditor"
    Private Const _i_ShowAccounts As String = "ShowAccounts"
    Private Const _i_ShowContacts As String = "ShowContacts"
    Private Const _i_ShowLogs As String = "ShowLogs"
    Private Const _i_ShowBrandFiles As String = "ShowBrandFiles"
    Private Const _i_ShowSetup As String = "ShowSetup"
    Private Const _i_ShowStats As String = "ShowStats"
    Private Const _i_Active As String = "active"
    Private Const _i_Description As String = "Description"
    Private Const _i_DisablePoll As String = "disablePoll"
    Private Const _i_pollTimer As String = "pollTimer"
    Private Const _i_ACSActive As String = "ACSActive"
    Private Const _i_ACSServer As String = "ACSServer"
    Private Const _i_PriorPoll As String = "priorPoll"
    Private Const _i_pollIndex As String = "pollIndex"
    Private Const _i_brandId As String = "brandId"
    Private Const _i_maxLicences As String = "maxLicences"
    Private Const _i_pollCount As String = "pollCount"
    Private Const _i_validUntil As String = "validUntil"
    Private Const _i_ForceDisplayName As String = "forceDisplayName"
    Private Const _i_ForceUsername As String = "forceUsername"
    Private Const _i_ForceAuthUsername As String = "forceAuthUsername"
    Private Const _i_ForcePassword As String = "forcePassword"
    Private Const _i_fetchUrlSequence As String = "fetchUrlSequence"
    Private Const _i_setupTemplate As String = "SetupTemplate"
    Private Const _i_compiledVersion As String = "CompiledVersion"
    Private Const _i_compiledOn As String = "CompiledOn"
    Private Const _i_hasAlternativeSetupTemplate As String = "hasAlternativeSetupTemplate"

    ''' <summary>
    ''' Popup width in pixels for the scheme and schemeExtend detail types, written into the
    ''' generated showDetails function.
    ''' </summary>
    Private Const pPopupWidthScheme As Integer = 640

    ''' <summary>
    ''' These text fields are filled by LoadLabels from the resource manager for the agent's
    ''' language; most are read later as column headers, tooltips or notification text.
    ''' </summary>
    Private _t_pageTitle As String
    Private _t_addNew As String
    Private _t_edit As String
    Private _t_setActivated As String
    Private _t_setDesactivated As String
    Private _t_delete As String
    Private _t_duplicate As String
    Private _a_duplicate As String
    Private _t_restore As String
    Private _t_remove As String
    Private _a_delete As String
    Private _a_remove As String
    Private _a_dataSaved As String
    Private _t_noRecords As String
    Private _t_export As String
    Private _a_export As String
    Private _t_sendMessage As String
    Private _a_schemeDuplicated As String
    Private _t_PollReload, _a_PollReload As String
    Private _h_active As String
    Private _h_setupTemplate As String
    Private _h_compiledVersion As String
    Private _h_compiledOn As String
    Private _h_description As String
    Private _h_phoneId As String
    Private _h_disablePoll As String
    Private _h_pollTimer As String
    Private _h_priorPoll As String
    Private _h_pollIndex As String
    Private _h_brandId As String
    Private _h_ACSActive As String
    Private _h_ACSServer As String
    Private _h_fetchUrlSequence As String
    Private _h_maxLicences As String
    Private _h_validUntil As String
    Private _h_force As String
    Private _h_forceDisplayName As String
    Private _h_forceUsername As String
    Private _h_forceAuthUsername As String
    Private _h_forcePassword As String
    Private _e_checkInput As String
    Private _e_emptyDescription As String
    Private _e_emptyPhoneID As String
    Private _e_invalidmMaxLicences As String
    Private _e_invalidDate As String
    Private _e_existingDescription As String
    Private _e_existingPhoneId As String
    Private _e_emptyParams As String
    Private _t_params As String
    Private _t_paramsEditor As String
    Private _t_accounts As String
    Private _t_logs As String
    Private _t_contacts As String
    Private _t_brandSetups As String
    Private _t_pollStats As String
    Private _t_echo As String
    Private _t_brandFiles As String
    Private _t_activeScheme As String
    Private _t_notActiveScheme As String
    Private _t_duplicateSchemesParams As String
    Private _t_duplicateSchemesParamsGroups As String
    Private _t_duplicateSchemesParamsGroupsAccounts As String
    Private _t_toggleBrand, _a_toggleBrand As String

    ''' <summary>
    ''' Loads everything that later handlers depend on: session vars, rights, license flags and
    ''' labels. It is called from rGrid_Init because the grid's Init fires before Page_Load, and the
    ''' columns built there already need these values.
    ''' </summary>
    Private Sub _initPage()
        If _pageInitialized <> True Then
            _pageInitialized = True
            vars = CType(Session("SessionVariables"), SessionVars)
            ' A missing session object or an agent with an empty GUID sends the user to the error
            ' page; Response.Redirect with one argument also ends the current response.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")
            With vars.agent
                'Rights
                _rightShow = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AgentRights.phoneParamsSchemes_show)
                _rightEdit = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AgentRights.phoneParamsSchemes_edit)
                ' Runs the page-level rights check with both flags and a fixed message, before any
                ' license or label work.
                HelpersObnorelPublic.PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
                _license = DirectCast(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
                ' Passes the license's customer GUID and the agent type to decide this flag, which
                ' later controls the toggle-brand column.
                _IsBribeRoSuperAdmin = HelpersAutoprov.Common.IsMelvaRexSuperAdmin(_license.customerGUID, vars.agent.AgentType)
                _enableContacts = HelpersAutoprov.XLicense.ModuleIsenabled(_license, HelpersAutoprov.XLicense.Enums.Modules.mod_contacts)
                _enableACSProvisioning = HelpersAutoprov.XLicense.ModuleIsenabled(_license, HelpersAutoprov.XLicense.Enums.Modules.mod_ACS)
                'Labels
                LoadLabels()
                'Page title
                Helpers.Common.SetPageTitle(_t_pageTitle)
            End With
        End If
    End Sub

    ''' <summary>
    ''' rGrid_Init has already run _initPage by the time this handler fires, so vars, _license and
    ''' the labels are in place.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        'Page initialization
        LoadAjax()
        ' Dropdown and radio items are built only on the first request; on postbacks they are kept
        ' by the controls' own state and are not added again.
        If Not IsPostBack Then
            'Objects
            LoadObjects()
        End If
        ' The script is emitted on every request, postbacks included, because it embeds ClientIDs
        ' and the grid's UniqueID that the row links call into.
        LoadJS()
        Helpers.RadWindow.RegisterShowMessageEditor(True)
    End Sub

    ''' <summary>
    ''' Writes the possibly changed vars back to the session at the end of each request; nothing is
    ''' written when _initPage never loaded them.
    ''' </summary>
    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
        If vars IsNot Nothing Then Session("SessionVariables") = vars
    End Sub

    ''' <summary>
    ''' Builds the page's client-side script: clipboard wiring, and getUrl, getTitle, showDetails
    ''' and showDuplicateScheme. The row links made in rGridItemDataBound call these functions by
    ''' name and pass numeric enuShowDetailTypes values.
    ''' </summary>
    Private Sub LoadJS()
        Dim sb As New Text.StringBuilder
        Dim nl As String = Environment.NewLine
        ' Both lookups depend on the master page: a hidden field for Ajax arguments and the first
        ' window of its RadWindowManager; a missing control would fail here with a null reference.
        Dim argsID As String = DirectCast(Master.FindControl("hid_AjaxRequestArgs"), HiddenField).ClientID 'This hiddenfield will be available in the masterpage of every page
        Dim windowID As String = DirectCast(Master.FindControl("rWinManager"), RadWindowManager).Windows(0).ClientID

        ' On DOM ready, every element with class clipboard copies its data-clipboard-text. The
        ' click default is cancelled so the buttons added in rGridItemDataBound do not submit the
        ' form.
        sb.Append(nl & "$(function(){")
        sb.Append(nl & "    var clipboard = new Clipboard('.clipboard');")
        sb.Append(nl & "    clipboard.on('success', function(e){")
        sb.Append(nl & "        akDialogShow('GUID ""<b><i>{0}</i></b>"" copied successfuly to clipboard'.format(e.text), true, 3);")
        sb.Append(nl & "    });")
        sb.Append(nl & "    $('.clipboard').click(function(e){ e.preventDefault() });")
        sb.Append(nl & "});")

        'Row details popup
        'popup_title() = [subTitle1][subTitle2][description]
        sb.Append(nl & "function getUrl(type, sid){")
        ' getUrl maps a detail type to its page and appends the scheme id and the current window
        ' width. Example: type 1, sid abc and a width of 1200 give
        ' ../../editor/phone_params/scheme.aspx?sid=abc&top_width=1200&type=1.
        sb.Append(nl & "    var url = '';")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.scheme), "../../editor/phone_params/scheme.aspx")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.schemeExtend), "../../editor/phone_params/scheme.aspx")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.params), "../../editor/phone_params/params.aspx")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.paramsEditor), "../../editor/phone_params/paramsEditor.aspx")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.accounts), "../../editor/phone_params/groups.v2.aspx")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.contacts), "../../editor/phone_params/contacts.aspx")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.logs), "../../editor/logs/logsScheme.aspx")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.brandFiles), "../../editor/phone_params/brandFiles.aspx")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.brandSetups), "../../editor/phone_params/setup.aspx")
        sb.AppendFormat(nl & "if (type=={0}) url = '{1}';", CInt(enuShowDetailTypes.pollStats), ResolveUrl("~/editor/stats/statsPollingScheme.aspx"))
        ' Types that match none of the lines above leave url empty, so the result starts with
        ' ?sid= and no page path.
        sb.Append(nl & "    url = url + '?sid=' + sid + '&top_width=' + $(window).width();")
        'If types 0 & 1 (schemes), we need to add a QS to know what we want to do
        sb.AppendFormat(nl & "if (type=={0}) url += '&type=0';", CInt(enuShowDetailTypes.scheme))
        sb.AppendFormat(nl & "if (type=={0}) url += '&type=1';", CInt(enuShowDetailTypes.schemeExtend))
        sb.Append(nl & "    return url;")
        sb.Append(nl & "}")

        'PopUp title
        sb.Append(nl & "function getTitle(type, desc){")
        sb.Append(nl & "    var title = '';")
        ' getTitle wraps the type's fixed title and the description in two spans styled subTitle2
        ' and description2; the description arrives already encoded by rGridItemDataBound.
        sb.AppendFormat(nl & "if (type=={0}) title = 'Profile';", CInt(enuShowDetailTypes.scheme))
        sb.AppendFormat(nl & "if (type=={0}) title = 'Profile Extend';", CInt(enuShowDetailTypes.schemeExtend))
        sb.AppendFormat(nl & "if (type=={0}) title = 'Params';", CInt(enuShowDetailTypes.params))
        sb.AppendFormat(nl & "if (type=={0}) title = 'Params editor';", CInt(enuShowDetailTypes.paramsEditor))
        sb.AppendFormat(nl & "if (type=={0}) title = 'Groups/Accounts';", CInt(enuShowDetailTypes.accounts))
        sb.AppendFormat(nl & "if (type=={0}) title = 'Contacts';", CInt(enuShowDetailTypes.contacts))
        sb.AppendFormat(nl & "if (type=={0}) title = 'Logs';", CInt(enuShowDetailTypes.logs))
        sb.AppendFormat(nl & "if (type=={0}) title = 'Brand files';", CInt(enuShowDetailTypes.brandFiles))
        sb.AppendFormat(nl & "if (type=={0}) title = 'Setup builder';", CInt(enuShowDetailTypes.brandSetups))
        sb.AppendFormat(nl & "if (type=={0}) title = 'Poll statistics';", CInt(enuShowDetailTypes.pollStats))
        ' Plain string concatenation, so desc is inserted as given; the caller makes it safe for
        ' both a JS literal and HTML.
        sb.Append(nl & "    title = ""<span class='subTitle2'>""+ title +""</span><span class='description2'>""+ desc +""</span>"";")
        sb.Append(nl & "    return title;")
        sb.Append(nl & "}")
        sb.Append(nl & "function showDetails(type, sid, desc){")
        ' The accounts type does not use the RadWindow at all: it opens a separate named browser
        ' window, reused by name on later clicks, then returns early.
        sb.AppendFormat(nl & "  if (type=={0}) {{", CInt(enuShowDetailTypes.accounts))
        sb.Append(nl & "            let specs = [];")
        ' The window is sized to the available screen minus fixed margins, for example 1920x1040
        ' gives width 1840 and height 820, placed at top 160 and left 30.
        sb.Append(nl & "            specs.push('width=' + (screen.availWidth - 80));")
        sb.Append(nl & "            specs.push('height=' + (screen.availHeight - 160 - 60));")
        sb.Append(nl & "            specs.push('top=160');")
        sb.Append(nl & "            specs.push('left=30');")
        sb.Append(nl & "            specs.push('menubar=0');")
        sb.Append(nl & "            specs.push('location=0');")
        sb.Append(nl & "            specs.push('titlebar=0');")
        sb.Append(nl & "            specs.push('resizable=1');")
        sb.Append(nl & "            specs.push('scrollbars=yes');")
        sb.Append(nl & "            specs.push('status=1');")
        sb.AppendFormat(nl & "      let popup = window.open('{0}?sid=' + sid, 'popup_groups_account', specs.join(','));", "../../editor/phone_params/groups.v2.aspx")
        sb.Append(nl & "            popup.focus();")
        sb.Append(nl & "            return;")
        sb.Append(nl & "        }")
        ' Default popup width is the browser window width minus 60; scheme and schemeExtend use
        ' pPopupWidthScheme, brandFiles 640 and brandSetups 520.
        sb.Append(nl & "    let width = $(window).width() - 60;")
        sb.AppendFormat(nl & "if (type=={0}) width = {1};", CInt(enuShowDetailTypes.scheme), pPopupWidthScheme)
        sb.AppendFormat(nl & "if (type=={0}) width = {1};", CInt(enuShowDetailTypes.schemeExtend), pPopupWidthScheme)
        sb.AppendFormat(nl & "if (type=={0}) width = 640;", CInt(enuShowDetailTypes.brandFiles))
        sb.AppendFormat(nl & "if (type=={0}) width = 520;", CInt(enuShowDetailTypes.brandSetups))
        ' Before the window opens, the grid's UniqueID is written into the master page's Ajax
        ' argument field, and the grid's client element is passed to radWin_Open.
        sb.AppendFormat(nl & "$('#{0}').val('{1}');", argsID, rGrid.UniqueID)
        sb.AppendFormat(nl & "radWin_Open(getUrl(type, sid), getTitle(type, desc), width, null, $('#{0}'));", rGrid.ClientID)
        sb.Append(nl & "}")

        'Animation to duplicate params&/accounts
        sb.Append(nl & "function showDuplicateScheme(sid, desc){")
        ' Stores the scheme GUID in the hidden field that btn_DuplicateScheme_Click reads, shows
        ' the description in the dialog, then opens the dialog registered in LoadObjects.
        sb.AppendFormat(nl & "  $('#{0}').val(sid);", hid_ExportSchemeGUID.ClientID)
        sb.AppendFormat(nl & "  $('#{0}').html(desc);", td_DuplicateSchemeDesc.ClientID)
        sb.AppendFormat(nl & "  $('#{0}').dialog('open')", tbl_DuplicateScheme.ClientID)
        sb.Append(nl & "}")

        ' Goes through ScriptManager so the block also reaches the client on partial (Ajax)
        ' postbacks; the fixed key keeps a single copy per page.
        ScriptManager.RegisterClientScriptBlock(Page, Page.GetType, "js_editor_phone_params_schemes", sb.ToString, True)
    End Sub

    ''' <summary>
    ''' Makes the grid refresh itself through the master's RadAjaxManager with its loading panel,
    ''' and installs a client hook that lets export requests skip Ajax.
    ''' </summary>
    Private Sub LoadAjax()
        Dim rAjaxManager As RadAjaxManager = DirectCast(Master.FindControl("rAjaxManager"), RadAjaxManager)
        Dim rAjaxLoadPanel As RadAjaxLoadingPanel = DirectCast(Master.FindControl("rAjaxLoadPanel"), RadAjaxLoadingPanel)
        ' Registers the grid as both the initiator and the updated control, so grid commands and
        ' rebinds run as partial postbacks.
        rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, rAjaxLoadPanel)
        rAjaxManager.ClientEvents.OnRequestStart = "rAjaxManager_OnRequestStart"

        Dim sb As New System.Text.StringBuilder
        sb.Append("function rAjaxManager_OnRequestStart(ajaxManager, eventArgs) {")
        ' An export writes a binary file to the response, which cannot be delivered through an
        ' Ajax partial update, so when the event target's id contains the export command name the
        ' request is sent as a full postback.
        sb.AppendFormat("   if (eventArgs.get_eventTarget().indexOf('{0}') >= 0)", _commExport)
        sb.Append("             eventArgs.set_enableAjax(false);")
        sb.Append("}")
        HelpersObnorelPublic.Scripts.RegisterClientScriptBlock(sb.ToString, "")
    End Sub

    ''' <summary>
    ''' Reads every label by its numeric index from one resource key for the agent's language; the
    ''' indexes are positional, so reordering the resource entries changes which text each field
    ''' gets.
    ''' </summary>
    Private Sub LoadLabels()
        Dim _g As String
        Dim _rm As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
        Dim _p As String = "editor_builder_phone_params_schemes"
        Dim _s As String = ""
        With _rm
            _g = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 1, False)
            ' Index 1 holds a shared string from which SetGridStrings fills the common grid texts
            ' (add, edit, duplicate, delete, restore, remove, activate, saved, no records) through
            ' ByRef arguments.
            HelpersObnorelPublic.Resources.SetGridStrings(_rm, _g, _t_addNew, _t_edit, _t_duplicate, _a_duplicate, _t_delete, _a_delete, _t_restore, _t_remove, _a_remove, _t_setActivated, _t_setDesactivated, _a_dataSaved, _t_noRecords)
            ' From here on, each field reads its own resource index, either with True or with
            ' False as the last argument.
            _t_pageTitle = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 2, True)
            _h_active = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 10, True)
            _h_description = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 11, True)
            _h_phoneId = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 12, True)
            _h_disablePoll = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 13, True)
            _h_pollTimer = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 14, True)
            _h_priorPoll = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 15, True)
            _h_pollIndex = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 16, True)
            _h_brandId = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 17, True)
            _h_ACSActive = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 18, True)
            _h_ACSServer = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 19, True)
            _h_maxLicences = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 20, True)
            _h_validUntil = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 21, True)
            _h_force = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 22, True)
            _h_forceDisplayName = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 23, True)
            _h_forceUsername = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 24, True)
            _h_forceAuthUsername = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 25, True)
            _h_forcePassword = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 26, True)
            _h_fetchUrlSequence = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 27, True)
            _h_setupTemplate = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 28, True)
            _h_compiledVersion = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 29, True)
            _h_compiledOn = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 30, True)
            _t_export = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 31, False)
            _a_export = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 32, False)
            _t_sendMessage = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 33, False)
            _t_PollReload = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 34, False)
            _a_PollReload = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 35, False)
            _a_schemeDuplicated = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 36, False)
            _e_checkInput = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 37, False)
            _e_emptyDescription = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 38, False)
            _e_emptyPhoneID = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 39, False)
            _e_existingDescription = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 40, False)
            _e_existingPhoneId = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 41, False)
            _e_emptyParams = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 42, False)
            _e_invalidDate = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 43, False)
            _e_invalidmMaxLicences = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 44, False)
            _t_toggleBrand = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 47, False)
            _a_toggleBrand = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 48, False)
            _t_params = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 50, False)
            _t_paramsEditor = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 51, False)
            _t_accounts = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 52, False)
            _t_contacts = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 53, False)
            _t_logs = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 54, False)
            _t_brandSetups = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 55, False)
            _t_brandFiles = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 56, False)
            _t_activeScheme = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 57, False)
            _t_notActiveScheme = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 58, False)
            _t_echo = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 59, False)
            _t_pollStats = HelpersObnorelPublic.Resources.GetString(_rm, _p, _s, 60, False)
        End With
        ' The three duplicate-option captions are fixed English text and do not follow the agent's
        ' language.
        _t_duplicateSchemesParams = "Schemes & params"
        _t_duplicateSchemesParamsGroups = "Schemes, params & groups"
        _t_duplicateSchemesParamsGroupsAccounts = "Schemes, params, groups & accounts"
    End Sub

    ''' <summary>
    ''' First-request setup: brand button, alpha filter, agent dropdown for higher agent types, and
    ''' the duplicate dialog's options and registration.
    ''' </summary>
    Private Sub LoadObjects()

        'Objects
        setBrandButton()
        ' Read only on the first request; later requests keep the value in the hidden field, so a
        ' changed query string on a postback has no effect.
        hid_AlphaIndex.Value = Request.QueryString("alphaIndex")
        'Get agents list, only for super-admin & admin
        If vars.agent.AgentType < HelpersObnorelPublic.Enums.AgentType.dealer Then
            ' The agent dropdown is hidden when the name list is empty, and also for agent types
            ' from dealer upward.
            Dim _dtSource As DataTable = Queries2.Agents.GetAgents_NamesList
            If _dtSource.Rows.Count = 0 Then
                td_agents.Visible = False
            Else
                td_agents.Visible = True
                With dd_Agents
                    .AutoPostBack = True
                    .DataSource = _dtSource
                    .DataTextField = "Name"
                    .DataValueField = _i_GUID
                    .DataBind()
                    ' A blank first item is inserted after binding, so the dropdown can return to
                    ' "no agent filter" and hid_AgentGUID then becomes empty.
                    .Items.Insert(0, New ListItem("", ""))
                End With
            End If
        Else
            td_agents.Visible = False
        End If
        With rad_DuplicateScheme
            .CellPadding = 0
            .CellSpacing = 0
            ' CStr of each enum member gives the item's value, and btn_DuplicateScheme_Click
            ' compares the posted value with the same CStr form, so both sides always match.
            .Items.Add(New ListItem(_t_duplicateSchemesParams, CStr(enuDuplicateSchemeMethod.Schemes_Params)))
            .Items.Add(New ListItem(_t_duplicateSchemesParamsGroups, CStr(enuDuplicateSchemeMethod.Schemes_Params_Groups)))
            .Items.Add(New ListItem(_t_duplicateSchemesParamsGroupsAccounts, CStr(enuDuplicateSchemeMethod.Schemes_Params_Groups_Accounts)))
            ' The first option (scheme and params only) is preselected, so a plain confirm copies
            ' neither groups nor accounts.
            .Items(0).Selected = True
        End With
        btn_DuplicateScheme.ImageUrl = Consts.URLs.Images.Icons.x32.duplicate
        ' Turns the duplicate table into a jQuery UI dialog inside the page form; the dialog opens
        ' only when showDuplicateScheme is called.
        HelpersObnorelPublic.jQueryUI.RegisterDialogControl(tbl_DuplicateScheme.ClientID, Form.ClientID, _t_duplicate, 0, "")
    End Sub

    ''' <summary>
    ''' Syncs the brand toggle button with vars.Brands; it is called on the first load and after
    ''' each toggle, so the icon and tooltip describe the view the next click will switch to.
    ''' </summary>
    Private Sub setBrandButton()
        ' The cell is shown only when the license enables branding and the agent type is exactly
        ' admin; the icon is still updated when branding is on but the cell is hidden.
        td_brands.Visible = (_license.enableBranding And vars.agent.AgentType = HelpersObnorelPublic.Enums.AgentType.admin)
        If _license.enableBranding Then
            If vars.Brands Then
                btn_Brands.ImageUrl = Consts.URLs.Images.Icons.x16.brandX
                btn_Brands.AlternateText = "Click to show auto-provisioning schemes"
            Else
                btn_Brands.ImageUrl = Consts.URLs.Images.Icons.x16.brand_
                btn_Brands.AlternateText = "Click to show brand schemes"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flips between the brand and non-brand scheme lists: vars.Brands is passed to getSchemes on
    ''' rebind and decides the per-row toggle-brand icon in rGrid_ItemCreated.
    ''' </summary>
    Protected Sub btn_Brands_Click(sender As Object, e As ImageClickEventArgs) Handles btn_Brands.Click
        vars.Brands = Not vars.Brands
        setBrandButton()
        rGrid.Rebind()

    End Sub

    Protected Sub dd_Agents_SelectedIndexChanged(sender As Object, e As EventArgs) Handles dd_Agents.SelectedIndexChanged
        ' Takes the selection straight from the posted form and keeps it in the hidden field,
        ' because rGrid_NeedDataSource reads the filter from there on every later rebind.
        hid_AgentGUID.Value = Request.Form(dd_Agents.UniqueID)
        rGrid.Rebind()
    End Sub

    ''' <summary>
    ''' Handles the dialog confirmation opened by showDuplicateScheme: it reads the scheme GUID and
    ''' the option from the posted form, duplicates through Queries2 and refreshes the grid.
    ''' </summary>
    Protected Sub btn_DuplicateScheme_Click(sender As Object, e As ImageClickEventArgs) Handles btn_DuplicateScheme.Click
        Dim _sid As String = Request.Form(hid_ExportSchemeGUID.UniqueID)
        ' Requires a non-empty GUID and the edit right; a dealer may duplicate only a scheme
        ' already in the agent's own scheme list, while other agent types have no such limit.
        If _sid > "" AndAlso _rightEdit AndAlso (vars.agent.AgentType <> HelpersObnorelPublic.Enums.AgentType.dealer OrElse vars.agent.Schemes.Contains(_sid)) Then
            Dim _selection As String

            Dim _newSID As String = ""
            Dim _incGroups, _incAccounts As Boolean

            _incGroups = False
            _incAccounts = False
            ' The posted value is "1", "2" or "3"; "2" adds groups and "3" adds groups and
            ' accounts, and any other value keeps both flags False.
            _selection = Request.Form(rad_DuplicateScheme.UniqueID)
            Select Case _selection
                Case CStr(enuDuplicateSchemeMethod.Schemes_Params)
                    _incGroups = False
                    _incAccounts = False
                Case CStr(enuDuplicateSchemeMethod.Schemes_Params_Groups)
                    _incGroups = True
                    _incAccounts = False
                Case CStr(enuDuplicateSchemeMethod.Schemes_Params_Groups_Accounts)
                    _incGroups = True
                    _incAccounts = True
            End Select
            ' duplicateScheme returns success and hands back the new scheme's GUID through
            ' _newSID; on failure nothing is added and no success dialog is shown.
            If Queries2.Schemes.duplicateScheme(_sid, _newSID, _incGroups, _incAccounts) Then
                'We must add the new scheme to the agent's available schemes
                If vars.agent.AgentType = HelpersObnorelPublic.Enums.AgentType.dealer Then
                    ' A dealer only sees schemes in the agent's list, so the new GUID is added to
                    ' it and the whole list is saved joined with ";", for example "a;b;new".
                    vars.agent.Schemes.Add(_newSID)
                    Queries2.Agents.UpdateSchemes(vars.agent.GUID, HelpersObnorelPublic.Common.ArrayToString(vars.agent.Schemes, ";"))
                End If
                HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(_a_schemeDuplicated, True, 3)
            End If
            ' The hidden GUID is cleared and the grid rebound whether or not the duplication
            ' succeeded, as long as the guard above passed.
            hid_ExportSchemeGUID.Value = ""
            rGrid.Rebind()
        End If
    End Sub

    ''' <summary>
    ''' Builds the grid's structure on each request: shared settings, master columns, data keys,
    ''' paging and the nested detail table. It calls _initPage first because every visibility flag
    ''' below needs vars and the license.
    ''' </summary>
    Protected Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init
        _initPage()
        'Set defaults
        HelpersObnorelTelerik.RadGrid.SetGeneralSettings(rGrid, True, "Default", 0, 0)
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()
        HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
        HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
        HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"

        'Grid design
        Dim _showParams As Boolean = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AgentRights.phoneParams_show)
        ' Each popup column is visible only when the agent holds the matching right; contacts also
        ' need the contacts module in the license.
        Dim _showParamsEditor As Boolean = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AgentRights.phoneParams_edit)
        Dim _showAccounts As Boolean = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AgentRights.groups_show)
        Dim _showStats As Boolean = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AgentRights.statsSchemes_show)
        Dim _showBrandSetups As Boolean = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AgentRights.brandSetups_show)
        Dim _showBrandFiles As Boolean = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AgentRights.brandFiles_show)
        Dim _showContacts As Boolean = _enableContacts And HelpersObnorelPublic.PageRights.HasRight(vars.agent, AgentRights.contacts_show)
        Dim _showACS As Boolean = _license.activatePollTimer
        Dim _allowDisablePolling As Boolean = _license.allowDisablePolling
        ' Brand IDs are shown only when the license lists more than one brand and the one at index
        ' 1 is enabled.
        Dim _showBrandIDs As Boolean = (_license.Brands.Count > 1 AndAlso _license.Brands.Item(1).Enabled)
        ' The fetch URL sequence column appears for hosted servers, or when the license has a
        ' non-empty fallback autoprov URL.
        Dim _showFetchURLSequence As Boolean = ((_license.serverType = HelpersAutoprov.XLicense.Enums.ServerType.Hosted) Or (_license.fallbackAutoprovURL > ""))
        ' The order of these entries is the column order; every name here is also used to find
        ' cells in rGrid_ItemCreated and rGridItemDataBound, so a column removed here breaks those
        ' lookups.
        With pGridCols
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commEdit, _rightEdit, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ShowParams, _showParams, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ShowParamsEditor, _showParamsEditor, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ShowAccounts, _showAccounts, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ShowContacts, _showContacts, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ShowLogs, True, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet)) 'Always show logs even when power user has no rights to them
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ShowBrandFiles, _showBrandFiles, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ShowSetup, _showBrandSetups, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ShowStats, _showStats, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_comm_copyGUID, True, "", 1, HorizontalAlign.NotSet, HorizontalAlign.Center))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_Active, True, _h_active, 1))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_brandId, _showBrandIDs, _h_brandId, 50, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_setupTemplate, True, _h_setupTemplate, 70, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commEditExtend, _rightEdit, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_compiledVersion, True, _h_compiledVersion, 70, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_compiledOn, True, _h_compiledOn, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_Description, True, _h_description, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_DisablePoll, _allowDisablePolling, _h_disablePoll, 1))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_pollTimer, True, _h_pollTimer, 1, HorizontalAlign.NotSet, HorizontalAlign.Right))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_PriorPoll, True, _h_priorPoll, 1))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_pollIndex, True, _h_pollIndex, 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            ' Image-button columns carry their own tooltip, confirm text and icon; the poll reload
            ' column is shown only when the license turns on the poll timer.
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commPollReload, _showACS, "", 1, GridButtonColumnType.ImageButton, _t_PollReload, _a_PollReload, "ico16_reload.png"))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commSendMessage, _rightEdit, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_maxLicences, True, _h_maxLicences, 0, HorizontalAlign.Center, HorizontalAlign.Center))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_validUntil, True, _h_validUntil, 0, HorizontalAlign.Center, HorizontalAlign.Center))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_fetchUrlSequence, _showFetchURLSequence, _h_fetchUrlSequence, 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            'Echos
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commEcho, _license.enableXWCGEchos, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            ' The toggle-brand icon is left empty here because rGrid_ItemCreated sets it per row
            ' from vars.Brands.
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commToggleBrand, _IsBribeRoSuperAdmin, "", 1, GridButtonColumnType.ImageButton, _t_toggleBrand, _a_toggleBrand, ""))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commDuplicate, _rightEdit, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commExport, True, "", 1, GridButtonColumnType.ImageButton, _t_export, _a_export, "ico16_export.png"))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commDelete, _rightEdit, "", 1, GridButtonColumnType.ImageButton, _t_delete, _a_delete, "ico16_delete.png"))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_commRemove, _rightEdit, "", 1, GridButtonColumnType.ImageButton, _t_remove, _a_remove, "ico16_remove.png"))
        End With

        ' Creates the master table's columns from pGridCols; rGrid_ColumnCreated then applies the
        ' same list to columns the grid creates itself.
        HelpersObnorelTelerik.RadGrid.RenderTableView(rGrid.MasterTableView, pGridCols)
        With rGrid.MasterTableView
            ' These four keys are what the handlers read back per row: GUID for commands, Deleted
            ' for restore and remove, the alternative-setup flag for the template cell, and the
            ' raw poll timer for poll reload.
            .DataKeyNames = New String() {_i_GUID, _i_Deleted, _i_hasAlternativeSetupTemplate, _i_pollTimer}
            ' The insert command row (with the add-new link) appears only for agents with the edit
            ' right.
            .CommandItemDisplay = CType(IIf(_rightEdit, GridCommandItemDisplay.Top, GridCommandItemDisplay.None), GridCommandItemDisplay)
            .EditFormSettings.ColumnNumber = 3
            .EditMode = GridEditMode.InPlace
            .AllowPaging = True
            .PagerStyle.Mode = GridPagerMode.NextPrevAndNumeric
            .PagerStyle.Position = GridPagerPosition.Top
            ' Detail rows are loaded with the master data and expanded on the client, so no extra
            ' server round trip is made per expand.
            .HierarchyLoadMode = GridChildLoadMode.Client
        End With

        'Add the table views
        Dim _tv_acs As New GridTableView(rGrid)
        ' The detail table is added to the master table on every Init, so it exists before the
        ' grid restores its state and binds.
        rGrid.MasterTableView.DetailTables.Add(_tv_acs)
        With _tv_acs
            .DataKeyNames = {_i_GUID}
            .CommandItemDisplay = GridCommandItemDisplay.None

            ' The detail table is 50% wide when ACS provisioning is licensed (its two ACS columns
            ' are visible) and 30% otherwise.
            .Width = Unit.Percentage(IIf(_enableACSProvisioning, 50, 30))
        End With
        With pGridColsBis
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ACSActive, _enableACSProvisioning, _h_ACSActive, 1))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ACSServer, _enableACSProvisioning, _h_ACSServer, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ForceDisplayName, True, _h_forceDisplayName, 1))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ForceUsername, True, _h_forceUsername, 1))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ForceAuthUsername, True, _h_forceAuthUsername, 1))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ForcePassword, True, _h_forcePassword, 1))
        End With
        ' Renders the detail columns from pGridColsBis; the ACS columns follow the module flag,
        ' and the four force columns are always shown.
        HelpersObnorelTelerik.RadGrid.RenderTableView(_tv_acs, pGridColsBis)

        ' Each detail row is tied to its master row through the same GUID field on both sides.
        Dim masterRelationFields As GridRelationFields = New GridRelationFields()
        masterRelationFields.MasterKeyField = _i_GUID
        masterRelationFields.DetailKeyField = _i_GUID
        _tv_acs.ParentTableRelation.Add(masterRelationFields)
    End Sub

    ''' <summary>
    ''' Supplies data for every bind and rebind; the filters come from vars, the hidden fields and
    ''' the license.
    ''' </summary>
    Protected Sub rGrid_NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        Dim _agentGUID As String = ""
        ' Only agent types up to admin pass the agent filter from hid_AgentGUID; other types send
        ' an empty agent GUID and filter by their own vars.agent.Schemes.
        Dim _onlyMine As Boolean = vars.agent.AgentType <= HelpersObnorelPublic.Enums.AgentType.admin
        If _onlyMine Then _agentGUID = hid_AgentGUID.Value

        ' Path.Combine adds the Setups subfolder under the software folder, for example C:\soft
        ' plus Setups\ gives C:\soft\Setups\.
        Dim setupsFolder As String = IO.Path.Combine(vars.sys_softwareFolderPath, "Setups\")
        ' The False argument is passed as is; the alpha index, the license poll timer, the brand
        ' list and the setups folder go to getSchemes on every rebind.
        rGrid.DataSource = Queries2.SchemesV2.getSchemes(_onlyMine, vars.agent.Schemes, _agentGUID, vars.Brands, False, hid_AlphaIndex.Value, _license.pollTimer, _license.Brands, setupsFolder)
        ' Page size comes from the session vars and is set on each data request.
        rGrid.PageSize = vars.sys_recordsetCountSchemes
    End Sub

    Protected Sub rGrid_ColumnCreated(sender As Object, e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        ' A table view that has detail tables is the master, so it gets pGridCols; the nested
        ' detail view has none and gets pGridColsBis.
        If e.OwnerTableView.HasDetailTables Then
            HelpersObnorelTelerik.RadGrid.RenderColumnCreated(pGridCols, e.OwnerTableView.Columns, True)
        Else
            HelpersObnorelTelerik.RadGrid.RenderColumnCreated(pGridColsBis, e.OwnerTableView.Columns, True)
        End If
    End Sub

    Protected Sub rGrid_ItemCreated(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemCreated
        ' Only master-table items are changed here; detail-table items keep their defaults.
        If e.Item.OwnerTableView.HasDetailTables Then
            If TypeOf e.Item Is GridCommandItem Then
                ' The add-new link calls showDetails with type 0 (scheme) and empty id and
                ' description, opening scheme.aspx with an empty sid.
                Dim detailHref As String = String.Format("showDetails({0}, '', '');", 0)
                HelpersObnorelTelerik.RadGrid.RenderCommandRow(DirectCast(e.Item, GridCommandItem), _t_addNew, detailHref, "ico32_add.png")
            ElseIf TypeOf e.Item Is GridDataItem Then
                Dim dItem As GridDataItem = CType(e.Item, GridDataItem)
                ' Header and other non-data items have an ItemIndex of -1 and are skipped.
                If dItem.ItemIndex > -1 Then
                    'To remove deleted items
                    If CBool(HelpersObnorelTelerik.RadGrid.GetKeyValue(dItem, _i_Deleted)) Then
                        ' On a deleted row the delete button turns into a restore button: its
                        ' attributes are cleared, its icon and tooltip are replaced, and the row
                        ' gets the deleted style.
                        Dim imgBtn As ImageButton = CType(dItem(_commDelete).Controls(0), ImageButton)
                        imgBtn.Attributes.Clear()
                        imgBtn.ImageUrl = Consts.URLs.Images.Icons.x16.restore
                        ' Changing CommandName makes the click reach rGrid_ItemCommand as
                        ' _commRestore instead of _commDelete.
                        imgBtn.CommandName = _commRestore
                        imgBtn.ToolTip = _t_restore
                        dItem.CssClass = "rgRow rgRowDeleted"
                    Else
                        ' The remove button stays visible only on deleted rows, so removal is
                        ' offered only after a scheme has first been marked deleted.
                        Dim imgBtn As ImageButton = CType(dItem(_commRemove).Controls(0), ImageButton)
                        imgBtn.Visible = False
                    End If
                    ' In the brand view (vars.Brands True) the row icon is brand_, otherwise
                    ' brandX: the opposite pairing to the header button in setBrandButton.
                    With CType(dItem(_commToggleBrand).Controls(0), ImageButton)
                        .ImageUrl = CType(IIf(vars.Brands, Consts.URLs.Images.Icons.x16.brand_, Consts.URLs.Images.Icons.x16.brandX), String)
                    End With
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Master rows go to rGridItemDataBound for full formatting and detail rows to
    ''' rGridItemDataBoundBis; other item types are ignored.
    ''' </summary>
    Protected Sub rGrid_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            If e.Item.OwnerTableView.HasDetailTables Then
                rGridItemDataBound(CType(e.Item, GridDataItem))
            Else
                rGridItemDataBoundBis(CType(e.Item, GridDataItem))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every row command comes through here. The first group of cases does its own work and
    ''' notification; toggle brand, delete, restore and remove set _ok, which leads to a rebind, a
    ''' service reload and a saved dialog.
    ''' </summary>
    Protected Sub rGrid_ItemCommand(source As Object, e As GridCommandEventArgs) Handles rGrid.ItemCommand

        'Fields
        Dim _sid As String = ""
        Dim _ok As Boolean = False
        ' The scheme GUID is read from the row's data keys; commands from items without an index
        ' (such as the command row) leave _sid empty.
        If Not e.Item Is Nothing AndAlso e.Item.ItemIndex > -1 Then _sid = CStr(CType(e.Item.OwnerTableView.DataKeyValues.Item(e.Item.ItemIndex), Hashtable).Item(_i_GUID))

        Select Case e.CommandName
            Case "InitInsert"
                CType(e.Item.OwnerTableView, GridTableView).OwnerGrid.EditIndexes.Clear() 'On initinsert, remove every possible edititem, else the throbber remains active (undesired)
            Case _commPollReload
                ' Uses the raw pollTimer data key, not the display value from rGridItemDataBound,
                ' which swaps 0 for the license default.
                Dim _poll As Integer = CType(CType(e.Item.OwnerTableView.DataKeyValues.Item(e.Item.ItemIndex), Hashtable).Item(_i_pollTimer), Integer)
                AutoprovLibs.v2.Queries.PollReload.SetReloadPoll(_sid, "", "", _poll)
                HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(_a_PollReload, True, 3)
                'Do nothing else in _ok
            Case _commDuplicate

            ' Export fills a DataSet for the scheme, serializes it to bytes and streams them as a
            ' download; Ajax is turned off for this command by the hook set in LoadAjax.
            Case _commExport
                Dim _xFolderPath As String = ""
                Dim ds As New DataSet
                Dim _b As Byte()
                Dim _schemeName As String
                Queries2.ImportExport.ExportSchemes(ds, _sid)
                _b = HelpersObnorelPublic.Data.SerializeDataset(ds, True, "YOUR_EXPORT_KEY")
                ' An empty byte array means nothing is sent and the page renders normally.
                If _b.Length > 0 Then
                    ' The file name gets a timestamp in yyyyMMdd_HHmmss form, so repeated exports
                    ' do not share a name.
                    _schemeName = String.Format("export_scheme_{0}_{1}.bin", _xFolderPath, Format(Now, "yyyyMMdd_HHmmss"))
                    HelpersObnorelPublic.HTTP.ResponseBYTE(_b, _schemeName, HelpersObnorelPublic.HTTP.ResponseType.attachment, Nothing)
                End If
                'Do nothing else in _ok
            Case _commToggleBrand
                ' Each of these four cases reports success through _ok; a False result skips the
                ' rebind, the service reload and the notification.
                _ok = Queries2.Schemes.ToggleIsBrand(_sid)
            Case _commDelete
                _ok = Queries2.Common.SetAsDeleted(dbTables.schemes, _sid, _i_GUID)
            Case _commRestore
                _ok = Queries2.Common.SetAsRestored(dbTables.schemes, _sid, _i_GUID)
            Case _commRemove
                _ok = Queries2.Schemes.RemoveScheme(_sid)
        End Select

        ' After a change, the grid is rebound and the poll and profile services are asked to
        ' reload, so the change reaches them before the dialog is shown.
        If _ok Then
            'Rebind
            CType(e.Item.OwnerTableView, GridTableView).OwnerGrid.Rebind()
            'Reload data
            If HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(ServiceType.PollKeeper) Then _a_dataSaved &= "<br>Poll data reloaded... OK"
            ' Each successful reload appends a status line to the saved message, so the dialog
            ' lists only the reloads that worked.
            If HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(ServiceType.ProfileKeeper) Then _a_dataSaved &= "<br>Profiles reloaded... OK"
            'Notify the user
            HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(_a_dataSaved, True, 3)
        End If

    End Sub

    Private Sub rGridItemDataBoundBis(dItem As GridDataItem)
    End Sub

    ''' <summary>
    ''' Formats one master row: clipboard button, poll values, brand name, every popup link, the
    ''' echo URL, license values and build info. The popup links call the JavaScript from LoadJS
    ''' with the row's encoded GUID and description.
    ''' </summary>
    Private Sub rGridItemDataBound(dItem As GridDataItem)

        'For copy GUID to clipboard
        Dim _guid As String = CStr(CType(dItem.OwnerTableView.DataKeyValues.Item(dItem.ItemIndex), Hashtable).Item(_i_GUID))
        ' These read the bound cell text, so the columns must hold parseable values: CDate and
        ' CInt throw on text that is not a date or an integer.
        Dim _desc As String = dItem(_i_Description).Text
        Dim _validUntil As Date = CDate(dItem(_i_validUntil).Text)
        Dim _maxLicences As Integer = CInt(dItem(_i_maxLicences).Text)
        ' Adds a small button with class clipboard that holds the GUID; the script from LoadJS
        ' copies it on click and cancels the postback.
        Dim _btn_clipboard As New HtmlGenericControl("button")
        With _btn_clipboard
            .InnerHtml = _i_GUID
            .Attributes.Add("class", "clipboard")
            .Attributes.Add("data-clipboard-text", _guid)
            .Style.Add("font-size", "80%")
        End With
        dItem(_comm_copyGUID).Controls.Add(_btn_clipboard)

        'Convert DisablePoll checkbox
        If dItem(_i_DisablePoll).HasControls AndAlso TypeOf dItem(_i_DisablePoll).Controls(0) Is CheckBox Then
            ' The displayed checkbox shows the opposite of the stored disablePoll value, but only
            ' when the cell really contains a CheckBox control.
            With CType(dItem(_i_DisablePoll).Controls(0), CheckBox)
                .Checked = Not .Checked
            End With
        End If
        'Poll timer
        Dim _pTimer As Integer = 0
        ' Text that does not parse leaves 0, and 0 falls back to the license's default poll timer.
        Integer.TryParse(dItem(_i_pollTimer).Text, _pTimer)
        If _pTimer = 0 Then
            _pTimer = _license.pollTimer
        End If
        ' The value is followed by a double-quote mark, for example 0 with a license default of 60
        ' shows 60".
        dItem(_i_pollTimer).Text = String.Format("{0}""", _pTimer)
        'Poll Index
        Dim _pollIndex As Polls = CType(-1, Polls)
        [Enum].TryParse(dItem(_i_pollIndex).Text, _pollIndex)
        If _pollIndex = -1 Then
            dItem(_i_pollIndex).Text = "&nbsp;"
        Else
            dItem(_i_pollIndex).Text = [Enum].GetName(GetType(Polls), _pollIndex)
        End If

        'Convert BrandID
        Dim _brandID As Integer = 0
        ' A numeric brand ID is replaced by the matching license brand name; unknown IDs or
        ' non-numeric text stay as they are.
        If Integer.TryParse(dItem(_i_brandId).Text, _brandID) Then
            Dim licBrand As HelpersAutoprov.XLicense.LicBrand = _license.Brands.Find(Function(x) x.BrandID = _brandID)
            If licBrand IsNot Nothing Then
                dItem(_i_brandId).Text = licBrand.BrandName
            End If
        End If
        ' Brand text containing either of two fixed substrings gets its own colour, steelblue or
        ' mediumseagreen; other brands keep the default colour.
        If HelpersObnorelPublic.Common.StringsContains(dItem(_i_brandId).Text, "juggler") Then
            dItem(_i_brandId).Style.Add("color", "steelblue")
        ElseIf HelpersObnorelPublic.Common.StringsContains(dItem(_i_brandId).Text, "ninja") Then
            dItem(_i_brandId).Style.Add("color", "mediumseagreen")
        End If

        'Other columns stuff
        Dim _descJs As String = System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.HtmlEncode(System.Web.HttpUtility.HtmlDecode(_desc)))
        Dim _guidJs As String = System.Web.HttpUtility.JavaScriptStringEncode(_guid)
        ' popupHref is a template for a second String.Format: {{0}} stays as {0}, the detail type
        ' slot, and braces in the description are doubled. Example: GUID abc and description x{y}
        ' give return showDetails({0}, 'abc', 'x{{y}}'); formatting it with 3 gives return
        ' showDetails(3, 'abc', 'x{y}').
        Dim popupHref As String = String.Format("return showDetails({{0}}, '{0}', '{1}')", _guidJs, _descJs.Replace("{", "{{").Replace("}", "}}"))
        ' Formatted only once, so the description's braces need no doubling here.
        Dim popupDuplicateScheme As String = String.Format("showDuplicateScheme('{0}', '{1}')", _guidJs, _descJs)

        'Fetch test url
        Dim _sb As New Text.StringBuilder
        ' Builds the echo query string from the base, SIP user-data and SIP password name/value
        ' pairs, then adds the echo flag.
        HelpersAutoprov.Software.BuildFetchUrlQS(_sb, AutoprovConsts.Software.FetchURL.Names.Base, AutoprovConsts.Software.FetchURL.Values.Base)
        HelpersAutoprov.Software.BuildFetchUrlQS(_sb, AutoprovConsts.Software.FetchURL.Names.SipUserData, AutoprovConsts.Software.FetchURL.Values.SipUserData)
        HelpersAutoprov.Software.BuildFetchUrlQS(_sb, AutoprovConsts.Software.FetchURL.Names.SipUserPwd, AutoprovConsts.Software.FetchURL.Values.SipUserPwd)
        _sb.Append("&echo")
        ' The echo URL is the license's autoprov URL plus xwcg.aspx plus the query string built
        ' above; the placeholders in it are replaced next.
        Dim _echoUrl As String = _license.autoprovURL
        _echoUrl &= "xwcg.aspx"
        _echoUrl &= _sb.ToString
        ' Each %%name%% placeholder is replaced with a fixed test value encrypted with the license
        ' salt key, so the echo request is a test call and uses no real user data.
        _echoUrl = _echoUrl.Replace("%%winuser%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_winuser", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%winworkgroup%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_workgroup", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%windomain%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_domain", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%wincomputername%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_computername", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%winlocalip%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("192.168.0.99", _license.saltKey))
        ' Both license id placeholders get a freshly generated GUID, so each row's echo URL
        ' differs on every render.
        _echoUrl = _echoUrl.Replace("%%license_id%%", HelpersAutoprov.HelpersNinjaTools.EncryptString(Guid.NewGuid.ToString, _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%oldlicense_id%%", HelpersAutoprov.HelpersNinjaTools.EncryptString(Guid.NewGuid.ToString, _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%lcid%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("1033", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%intusername%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_intuser", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%intpassword%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_intpass", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%userid%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_user", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%authusername%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_authuser", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%displayname%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_display", _license.saltKey))
        _echoUrl = _echoUrl.Replace("%%password%%", HelpersAutoprov.HelpersNinjaTools.EncryptString("test_pass", _license.saltKey))
        ' The tag placeholder carries this row's scheme GUID, which ties the echo request to the
        ' scheme.
        _echoUrl = _echoUrl.Replace("%%tagstr%%", HelpersAutoprov.HelpersNinjaTools.EncryptString(_guid, _license.saltKey))
        Dim _timg As String = String.Format("<img src=""{0}"" alt=""{1}"" border=""0"" />", Consts.URLs.Images.Icons.x16.download, _t_echo)

        'Popup images
        dItem(_commEdit).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.edit, _t_edit, String.Format(popupHref, CInt(enuShowDetailTypes.scheme)), "")
        ' Each popup image calls showDetails through popupHref, filled with its own
        ' enuShowDetailTypes value; edit and edit-extend both open scheme.aspx, told apart by the
        ' type query value that getUrl adds.
        dItem(_commEditExtend).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.compile, _t_edit, String.Format(popupHref, CInt(enuShowDetailTypes.schemeExtend)), "")
        dItem(_i_ShowParams).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.params, _t_params, String.Format(popupHref, CInt(enuShowDetailTypes.params)), "")
        dItem(_i_ShowParamsEditor).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.paramsEditor, _t_paramsEditor, String.Format(popupHref, CInt(enuShowDetailTypes.paramsEditor)), "")
        dItem(_i_ShowAccounts).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.accounts, _t_accounts, String.Format(popupHref, CInt(enuShowDetailTypes.accounts)), "")
        dItem(_i_ShowContacts).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.contacts, _t_contacts, String.Format(popupHref, CInt(enuShowDetailTypes.contacts)), "")
        dItem(_i_ShowLogs).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.logs, _t_logs, String.Format(popupHref, CInt(enuShowDetailTypes.logs)), "")
        dItem(_i_ShowBrandFiles).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.folder, _t_brandFiles, String.Format(popupHref, CInt(enuShowDetailTypes.brandFiles)), "")
        dItem(_i_ShowSetup).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.setup, _t_brandSetups, String.Format(popupHref, CInt(enuShowDetailTypes.brandSetups)), "")
        dItem(_i_ShowStats).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.stats, _t_pollStats, String.Format(popupHref, CInt(enuShowDetailTypes.pollStats)), "")
        ' The echo link opens the test URL in a new browser tab through a download icon.
        dItem(_commEcho).Text = HelpersObnorelPublic.HTML.LinkTag(_echoUrl, _timg, "", HelpersObnorelPublic.HTML.LinkTarget.Blank)
        ' Duplicate calls showDuplicateScheme instead of showDetails, opening the dialog whose
        ' button posts back to btn_DuplicateScheme_Click.
        dItem(_commDuplicate).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.duplicate, _t_duplicate, popupDuplicateScheme, "")

        'If _maxLicences is 0 then infinite (do this here instead of in the grid to avoid problems with sorting)
        If _maxLicences > 0 Then
            ' Only positive counts are shown as numbers; 0 and negative values show the infinity
            ' sign.
            dItem(_i_maxLicences).Text = CStr(_maxLicences)
        Else
            dItem(_i_maxLicences).Text = "&infin;"
        End If

        'Format valid until
        If _validUntil.Year > 1899 Then
            ' Dates from year 1900 onward are shown and get the lbl_alert class when earlier than
            ' today; dates in 1899 or before leave the cell blank.
            dItem(_i_validUntil).Text = FormatDate(_validUntil, False)
            dItem(_i_validUntil).CssClass = CStr(IIf(_validUntil < Today, "lbl_alert", ""))
        Else
            dItem(_i_validUntil).Text = "&nbsp;"
        End If

        ' The string array fills the six placeholders of the format below, giving for example
        ' showMessageEditor(false, <channel number>, 'abc', '', '', 'desc').
        Dim sendMessageParams() As String = {"false", CStr(CInt(Channel.MessageNotification)), _guidJs, "", "", _descJs}
        Dim sendMessage As String = String.Format("showMessageEditor({0}, {1}, '{2}', '{3}', '{4}', '{5}')", sendMessageParams)
        dItem(_commSendMessage).Text = HelpersObnorelPublic.HTML.ImageTag(Consts.URLs.Images.Icons.x16.sendMessage, _t_sendMessage, sendMessage, "")

        'Get current build version infos & date
        Helpers.BrandSetups.NoVersionInfoText = "---/---"
        ' getBuildVersionNumber works on shared BrandSetups members: the text and format must be
        ' set before the call, and BuildInfo and BuildDate are read right after it for this row's
        ' GUID.
        Helpers.BrandSetups.VersionInfoFormat = "{0}/{1}"
        Helpers.BrandSetups.getBuildVersionNumber(vars.sys_softwareFolderPath, _guid, True)
        dItem(_i_compiledVersion).Text = Helpers.BrandSetups.BuildInfo
        dItem(_i_compiledOn).Text = FormatDate(Helpers.BrandSetups.BuildDate, True)
        ' Rows flagged by the hasAlternativeSetupTemplate data key show *Alt.Setup in alert style
        ' in place of the template name; the others keep the bound name coloured darkmagenta.
        If CBool(HelpersObnorelTelerik.RadGrid.GetKeyValue(dItem, _i_hasAlternativeSetupTemplate)) Then
            dItem(_i_setupTemplate).Text = "*Alt.Setup"
            dItem(_i_setupTemplate).CssClass = "lbl_alert"
        Else
            dItem(_i_setupTemplate).Style.Add("color", "darkmagenta")
        End If

    End Sub

End Class
