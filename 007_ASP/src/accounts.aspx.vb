Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports HelpersObnorelTelerik
Imports Telerik.Web.UI
Imports HelpersAutoprov
Imports HelpersObnorelPublic
Imports AutoprovLibs
Imports AutoprovConsts
Imports AutoprovSharedLibs
Imports Helpers

''' <summary>
''' Lets an agent browse and maintain the groups of one scheme and the accounts inside them through
''' a two-level grid: groups form the master table, and each group's accounts form a detail table
''' loaded when the group is expanded. _initPage loads the session variables and right flags once,
''' from whichever Init handler fires first, and Page_Unload writes the variables back to session.
''' rGrid_Init defines the columns on every request. NeedDataSource, DetailTableDataBind and the
''' ItemCreated/ItemDataBound handlers fill and decorate rows, and ItemCommand dispatches row
''' commands. Hidden fields carry the scheme, expanded rows and dialog selections between the
''' browser script from LoadJS and the import, reassign and bulk-delete handlers.
''' </summary>
Public Class editor_phone_params_accounts
  Inherits System.Web.UI.Page
  Implements System.Web.SessionState.IRequiresSessionState

#Region "Controls"
  ''' <summary>
  ''' Scheme GUID taken from the "sid" query string on the first request. Every query, edit-window
  ''' URL and message-editor call on the page reads it from here, and an empty value makes Page_Load
  ''' clear the page and stop.
  ''' </summary>
  Protected WithEvents hid_SchemeGUID As HiddenField
  ''' <summary>
  ''' Alpha index from the query string, passed unchanged to Queries2.Groups.getGroups;
  ''' btn_setFilter_Click empties it, so a new text filter is queried without it.
  ''' </summary>
  Protected WithEvents hid_AlphaIndex As HiddenField
  ''' <summary>
  ''' Semicolon-terminated list of the GUIDs of expanded group rows, e.g. "g1;g2;". Page_Load
  ''' rebuilds it from the grid on each postback, and rGrid_PreRender applies it again so the rows
  ''' stay expanded after a rebind.
  ''' </summary>
  Protected WithEvents hid_gridExpands As HiddenField
  ''' <summary>
  ''' Filled in rGrid_NeedDataSource as "guid|description" pairs joined by ";". The client function
  ''' reassignAccounts splits it to build the target-group list, and the ajax setting in LoadAjax
  ''' refreshes it with every grid update.
  ''' </summary>
  Protected WithEvents hid_AvailableGroups As HiddenField
  ''' <summary>
  ''' Account chosen for the reassign dialog. The client function reassignAccounts writes it, and
  ''' btn_ReassignAccount_Click reads it back from Request.Form and empties it afterwards.
  ''' </summary>
  Protected WithEvents hid_AccountGUID As HiddenField
  ''' <summary>
  ''' Target group for an upload, written by the client function importAccounts and read by
  ''' btn_import_Click.
  ''' </summary>
  Protected WithEvents hid_AccountImportGroupGUID As HiddenField
  ''' <summary>
  ''' Client-side list of hierarchical row indexes kept by addExpandedIndex and removeExpandedIndex;
  ''' rGrid_OnRowCreated expands each row whose index appears in it.
  ''' </summary>
  Protected WithEvents hid_GridExpandedIndexes As HiddenField
  Protected WithEvents lbl_filter As Label
  Protected WithEvents dd_filter As DropDownList
  Protected WithEvents tBox_filter As TextBox
  Protected WithEvents btn_setFilter As ImageButton
  Protected WithEvents btn_clearFilter As ImageButton
  Protected WithEvents lbl_Groups As Label
  Protected WithEvents dd_Groups As DropDownList
  Protected WithEvents btn_ReassignAccount As ImageButton
  Protected WithEvents div_reassign As System.Web.UI.HtmlControls.HtmlGenericControl
  Protected WithEvents upl_import As FileUpload
  Protected WithEvents cBox_removeExisting As CheckBox
  Protected WithEvents btn_import As ImageButton
  Protected WithEvents lbl_ImportAccountsInfo As Label
  Protected WithEvents tbl_import As System.Web.UI.HtmlControls.HtmlTable
  Protected WithEvents div_import As System.Web.UI.HtmlControls.HtmlGenericControl
  Protected WithEvents alphaIndex As ASP.editor_builder_alphaindex_ascx
#End Region

#Region "Page support"
  ''' <summary>
  ''' Session object stored under "SessionVariables". _initPage loads it and Page_Unload writes it
  ''' back, so changes such as the account filter set by the filter buttons carry over into the next
  ''' request.
  ''' </summary>
  Protected vars As SessionVars
  Protected ReadOnly Property [Profile] As System.Web.Profile.DefaultProfile
    Get
      Return DirectCast(Context.Profile, System.Web.Profile.DefaultProfile)
    End Get
  End Property

  Protected ReadOnly Property ApplicationInstance As ASP.global_asax
    Get
      Return DirectCast(Context.ApplicationInstance, ASP.global_asax)
    End Get
  End Property
#End Region

#Region "Ajax support"
  ''' <summary>
  ''' These controls live on the master page; LoadAjax looks them up with FindControl on every
  ''' request before any ajax setting is added.
  ''' </summary>
  Protected WithEvents _rAjaxManager As RadAjaxManager
  Protected WithEvents _rAjaxLoadPanel As RadAjaxLoadingPanel
  Protected WithEvents _rAjaxLoadPanelSmall As RadAjaxLoadingPanel
  Private _hid_AjaxRequestArgs As HiddenField
#End Region

  Private _rWinManager As RadWindowManager
  ''' <summary>
  ''' Guards _initPage, which both rGrid_Init and Page_Init call. The grid's Init event fires before
  ''' the page's, so the first caller does the work and the second returns at once.
  ''' </summary>
  Private _pageInitialized As Boolean = False
  Private _license As HelpersAutoprov.XLicense.Lic
  ''' <summary>
  ''' Set once in _initPage from the session agent and passed to the column definitions, command-row
  ''' settings and server handlers. _rightReassignAccounts is the exception: it is recomputed in
  ''' rGrid_NeedDataSource on every bind.
  ''' </summary>
  Private _rightShowGroups As Boolean = False
  Private _rightEditGroups As Boolean = False
  Private _rightEditGroupsParams As Boolean = False
  Private _rightShowGroupsParams As Boolean = False
  Private _rightEditAccounts As Boolean = False
  Private _rightShowAccounts As Boolean = False
  Private _rightReassignAccounts As Boolean = False
  ''' <summary>
  ''' Column definitions for the group and account tables, built in rGrid_Init and used twice.
  ''' RenderTableView creates the columns, and rGrid_ColumnCreated applies the same list again to
  ''' whichever table view raised the event, picked by DataMember.
  ''' </summary>
  Private _gridColsGRO As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
  Private _gridColsACC As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
  ''' <summary>
  ''' Account edit window URL: {0} is the account GUID (empty when the command row adds a new
  ''' account), {1} is the parent group GUID and {2} is the scheme GUID.
  ''' </summary>
  Private Const _editFormURL As String = "~/editor/phone_params/account.aspx?guid={0}&group={1}&scheme={2}"
  Private _editAccountWidth As Integer = 680
  Private _editAccountHeight As Integer = 220
  ''' <summary>
  ''' DataMember values tell the master table (groups) from the detail table (accounts) in every
  ''' event handler. "Groups" must also be a table name in the dataset from
  ''' Queries2.Groups.getGroups, because rGrid_NeedDataSource indexes it directly. "Polls" is the
  ''' lookup member for the poll index drop-down columns.
  ''' </summary>
  Private Const _dataMemberAccounts As String = "Accounts"
  Private Const _dataMemberGroups As String = "Groups"
  Private Const _dataMemberPolls As String = "Polls"
  ''' <summary>
  ''' Command names double as column unique names, so they index grid cells and also arrive as
  ''' CommandName in rGrid_ItemCommand. The export name is also matched by the client ajax start
  ''' handler registered in LoadAjax.
  ''' </summary>
  Private Const _c_Edit As String = "COMMAND_Edit"
  Private Const _c_copyGUID As String = "COMMAND_CopyGUID"
  Private Const _c_DeleteGroup As String = "COMMAND_DeleteGroup"
  Private Const _c_DeleteAccount As String = "COMMAND_DeleteAccount"
  Private Const _c_DuplicateGroup As String = "COMMAND_DuplicateGroup"
  Private Const _c_DuplicateAccount As String = "COMMAND_DuplicateAccount"
  Private Const _c_SetIsActive As String = "COMMAND_SetIsActive"
  Private Const _c_ReassignAccount As String = "COMMAND_ReassignAccount"
  Private Const _c_SelectAccounts As String = "COMMAND_SelectAccounts"
  Private Const _c_ImportAccounts As String = "COMMAND_ImportAccounts"
  Private Const _c_ExportAccounts As String = "COMMAND_ExportAccounts"
  Private Const _c_PollReloadGroup As String = "COMMAND_PollReloadGroup"
  Private Const _c_PollReloadAccount As String = "COMMAND_PollReloadAccount"
  Private Const _c_SendMessageGroup As String = "COMMAND_SendMessageGroup"
  Private Const _c_SendMessageAccount As String = "COMMAND_SendMessageAccount"
  ''' <summary>
  ''' Field names used as data keys and column names. GUID is the key read back by GetKeyValue in
  ''' the command, binding, expansion and delete handlers.
  ''' </summary>
  Private Const _i_GUID As String = "GUID"
  Private Const _i_Deleted As String = "Deleted"
  Private Const _i_Active As String = "Active"
  Private Const _i_boolPriorPoll As String = "boolPriorPoll"
  Private Const _i_PollIndex As String = "pollIndex"
  Private Const _i_description As String = "description"
  Private Const _i_params As String = "params"

  Private Const _i_pcInfo As String = "pcInfo"
  Private Const _i_intUsername As String = "intUsername"
  Private Const _i_intPassword As String = "intPassword"
  Private Const _i_costUnit As String = "costUnit"
  Private Const _i_GroupGUID As String = "GroupGUID"

  ''' <summary>
  ''' Import column layout: sixteen field names with a trailing ";", so Split gives 17 entries.
  ''' btn_import_Click takes 17 - 10 = 7 as the smallest allowed column count and the position of
  ''' "account0" (6) as the first credential column.
  ''' </summary>
  Private Const _importAccountFormat As String = "active;description;pcInfo;intUsername;intPassword;costUnit;account0;account1;account2;account3;account4;account5;account6;account7;account8;account9;"

  ''' <summary>
  ''' Text fields filled by LoadLabels from resources. Names ending in G belong to the group table
  ''' and those ending in C to the account table; they serve as tooltips, confirmation texts, saved
  ''' notices and headers.
  ''' </summary>
  Private _t_addNewG, _t_editG, _t_setActivatedG, _t_setDesactivatedG, _t_deleteG, _t_duplicateG, _a_duplicateG, _t_restoreG, _t_removeG, _a_deleteG, _a_removeG, _a_dataSavedG, _t_noRecordsG As String
  Private _t_addNewC, _t_editC, _t_setActivatedC, _t_setDesactivatedC, _t_deleteC, _t_duplicateC, _a_duplicateC, _t_restoreC, _t_removeC, _a_deleteC, _a_removeC, _a_dataSavedC, _t_noRecordsC As String
  Private _t_exportAccounts, _t_pollReloadGroup, _a_pollReloadGroup, _t_pollReloadAccount, _a_pollReloadAccount, _t_import, _t_reassign, _t_sendMessageGroup, _t_sendMessageAccount As String
  Private _t_reassignAccount, _a_accountReassigned, _t_accountsImportedFormat As String
  Private _t_Description, _t_DisplayName, _t_Username, _t_IntUsername As String
  Private _h_active, _h_description, _h_priorPoll, _h_pollIndex, _h_params, _h_pcInfo, _h_intUsername, _h_intPassword, _h_costUnit As String
  Private _t_removeAccounts, _a_removeAccounts, _a_accountsRemoved, _t_confirmOK, _t_confirmCancel As String
  Private _t_openWindowTitleAccount As String
  Private _a_pollReloadGroupSent, _a_pollReloadAccountSent As String

#Region "Page load"
  ''' <summary>
  ''' Loads per-request state: session variables, the agent's right flags, the license from
  ''' application state and the resource texts. Code after the redirect check relies on vars and
  ''' vars.agent being set. rGrid_Init depends on vars for page sizes and on the flags for command
  ''' rows and columns.
  ''' </summary>
  Protected Sub _initPage()
    If Not _pageInitialized Then
      _pageInitialized = True
      vars = DirectCast(Session("SessionVariables"), SessionVars)
      If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")
      With vars.agent
        _rightShowGroups = PageRights.HasRight(vars.agent, Rights.GroupsShow) '33
        _rightEditGroups = PageRights.HasRight(vars.agent, Rights.GroupsEdit) '34
        _rightShowGroupsParams = PageRights.HasRight(vars.agent, Rights.GroupParamsShow) '35
        _rightEditGroupsParams = PageRights.HasRight(vars.agent, Rights.GroupParamsEdit) '36
        _rightShowAccounts = PageRights.HasRight(vars.agent, Rights.AccountsShow) '31
        _rightEditAccounts = PageRights.HasRight(vars.agent, Rights.AccountsEdit) '32
        PageRights.HasPageRights(vars.agent, _rightShowGroups, _rightEditGroups, "You are not allowed to see this page!")
      End With
      _license = DirectCast(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
      ' LoadLabels needs vars.Language, so it runs only after the session object is loaded.
      Call LoadLabels()
    End If
  End Sub

  Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
    _initPage()
  End Sub

  ''' <summary>
  ''' Ajax wiring and client script are registered on every request. The scheme and alpha index are
  ''' read from the query string only on the first request; afterwards they come back with the
  ''' posted hidden fields.
  ''' </summary>
  Protected Sub Page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Call LoadAjax()
    If Not IsPostBack Then
      hid_SchemeGUID.Value = Request.QueryString("sid")
      hid_AlphaIndex.Value = Request.QueryString("alphaIndex")
      If hid_SchemeGUID.Value = "" Then
        ' With no scheme there is nothing to show: page controls are cleared, and the dialogs,
        ' scripts and message editor below are not registered.
        PageRights.ClearPageControls("")
        Exit Sub
      Else
        LoadObjects()
      End If
    Else
      ' On postback, the GUID of each expanded group row on the current page is collected, e.g.
      ' two expanded groups give "g1;g2;". The trailing separator leaves an empty last entry,
      ' which rGrid_PreRender skips.
      Dim exp As New StringBuilder
      For Each gDI As GridDataItem In rGrid.MasterTableView.Items
        If gDI.Expanded Then
          exp.AppendFormat("{0};", HelpersObnorelTelerik.RadGrid.GetKeyValue(gDI, _i_GUID))
        End If
      Next
      hid_gridExpands.Value = exp.ToString()
    End If
    ' Turns the import and reassign panels into jQuery UI dialogs, 600 and 440 pixels wide,
    ' registered with the form's client ID. The client functions importAccounts and
    ' reassignAccounts open them.
    HelpersObnorelPublic.jQueryUI.RegisterDialogControl(div_import.ClientID, Form.ClientID, _t_import, 600, "")
    HelpersObnorelPublic.jQueryUI.RegisterDialogControl(div_reassign.ClientID, Form.ClientID, _t_reassign, 440, "")
    LoadJS()
    Helpers.RadWindow.RegisterShowMessageEditor(False)
  End Sub

  ''' <summary>
  ''' Written back only when _initPage has loaded the object, so a request without session variables
  ''' stores nothing.
  ''' </summary>
  Protected Sub Page_Unload(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
    If vars IsNot Nothing Then Session("SessionVariables") = vars
  End Sub

  ''' <summary>
  ''' Looks up the master page's ajax manager, loading panels and argument field, then makes the
  ''' grid refresh both itself and hid_AvailableGroups on ajax requests. The client start handler
  ''' turns ajax off for any request whose event target contains the export command name. That way
  ''' the CSV written by that command arrives as a normal response and can be downloaded.
  ''' </summary>
  Private Sub LoadAjax()
    _rAjaxManager = DirectCast(Master.FindControl("rAjaxManager"), RadAjaxManager)
    _rAjaxLoadPanel = DirectCast(Master.FindControl("rAjaxLoadPanel"), RadAjaxLoadingPanel)
    _rAjaxLoadPanelSmall = DirectCast(Master.FindControl("rAjaxLoadPanelSmall"), RadAjaxLoadingPanel)
    _hid_AjaxRequestArgs = DirectCast(Master.FindControl("hid_AjaxRequestArgs"), HiddenField)

    'Add ajax settings
    _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, hid_AvailableGroups, Nothing)
    _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, _rAjaxLoadPanel)
    _rAjaxManager.ClientEvents.OnRequestStart = "rAjaxManager_OnRequestStart"

    Dim js As New StringBuilder
    js.Append("function rAjaxManager_OnRequestStart(ajaxManager, eventArgs) {")
    js.AppendFormat("   if (eventArgs.get_eventTarget().indexOf('{0}') >= 0)", _c_ExportAccounts)
    js.Append("             eventArgs.set_enableAjax(false);")
    js.Append("}")
    HelpersObnorelPublic.Scripts.RegisterClientScriptBlock(js.ToString(), "")
  End Sub

  ''' <summary>
  ''' Resolves every text from the resource manager for vars.Language under the page key, using
  ''' numbered entries. The two SetGridStrings calls fill the group and account text sets from the
  ''' resource keys read at entries 1 and 2, and GetControlString sets label and button texts
  ''' directly on the controls.
  ''' </summary>
  Private Sub LoadLabels()
    Dim resMan As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
    Const _page As String = "editor_builder_phone_params_accounts"
    Const fileAdditionSection As String = ""
    Dim resKeyGroups As String = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 1, False)
    Dim resKeyAccounts As String = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 2, False)
    HelpersObnorelPublic.Resources.SetGridStrings(resMan, resKeyGroups, _t_addNewG, _t_editG, _t_duplicateG, _a_duplicateG, _t_deleteG, _a_deleteG, _t_restoreG, _t_removeG, _a_removeG, _t_setActivatedG, _t_setDesactivatedG, _a_dataSavedG, _t_noRecordsG)
    HelpersObnorelPublic.Resources.SetGridStrings(resMan, resKeyAccounts, _t_addNewC, _t_editC, _t_duplicateC, _a_duplicateC, _t_deleteC, _a_deleteC, _t_restoreC, _t_removeC, _a_removeC, _t_setActivatedC, _t_setDesactivatedC, _a_dataSavedC, _t_noRecordsC)

    HelpersObnorelPublic.Resources.GetControlString(resMan, _page, fileAdditionSection, True, lbl_filter)
    HelpersObnorelPublic.Resources.GetControlString(resMan, _page, fileAdditionSection, False, btn_setFilter)
    HelpersObnorelPublic.Resources.GetControlString(resMan, _page, fileAdditionSection, False, btn_clearFilter)
    HelpersObnorelPublic.Resources.GetControlString(resMan, _page, fileAdditionSection, True, lbl_Groups)
    HelpersObnorelPublic.Resources.GetControlString(resMan, _page, fileAdditionSection, False, btn_ReassignAccount)
    HelpersObnorelPublic.Resources.GetControlString(resMan, _page, fileAdditionSection, False, btn_clearFilter)
    HelpersObnorelPublic.Resources.GetControlString(resMan, _page, fileAdditionSection, False, btn_import)
    HelpersObnorelPublic.Resources.GetControlString(resMan, _page, fileAdditionSection, True, cBox_removeExisting)

    _t_confirmOK = HelpersObnorelPublic.Resources.GetGeneralString(resMan, HelpersObnorelPublic.Resources.GeneralStrings.OK, "", False)
    _t_confirmCancel = HelpersObnorelPublic.Resources.GetGeneralString(resMan, HelpersObnorelPublic.Resources.GeneralStrings.Cancel, "", False)
    _t_openWindowTitleAccount = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 3, True)

    _t_Description = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 5, True)
    _t_DisplayName = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 6, False)
    _t_Username = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 7, False)
    _t_IntUsername = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 8, False)
    'Add header text
    _h_active = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 11, True)
    _h_description = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 12, True)
    _h_priorPoll = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 13, True)
    _h_pollIndex = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 14, True)
    _h_params = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 15, True)

    _h_pcInfo = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 21, True)
    _h_intUsername = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 22, True)
    _h_intPassword = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 23, True)
    _h_costUnit = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 24, True)

    _t_import = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 31, False)
    _t_exportAccounts = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 32, False)
    _t_pollReloadGroup = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 33, False)
    _a_pollReloadGroup = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 34, True)
    _t_pollReloadAccount = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 35, False)
    _a_pollReloadAccount = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 36, True)
    _t_sendMessageGroup = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 37, False)
    _t_sendMessageAccount = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 38, False)

    _t_accountsImportedFormat = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 39, True)

    _t_removeAccounts = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 40, False)
    _a_removeAccounts = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 41, True)
    _a_accountsRemoved = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 42, True)
    _t_reassignAccount = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 43, False)
    _a_accountReassigned = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 44, True)

    _a_pollReloadGroupSent = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 51, True)
    _a_pollReloadAccountSent = HelpersObnorelPublic.Resources.GetString(resMan, _page, fileAdditionSection, 52, True)

    ' The import dialog's help text is built here from literal strings, not resources, so it does
    ' not follow vars.Language. Its field order matches _importAccountFormat, and its PC-Info and
    ' credential formats are the ones btn_import_Click parses.
    Dim sBox As New StringBuilder
    With sBox
      .Append("For importing account data create for each recordset a row. Use following structure:")
      .Append("<br><br>")
      .Append("Active[1/0];Description[String];PC-Info[String];Int-Username[String];Int-Password[String];CostUnit[String];Account0[String];Account1[String];...;Account9[String]")
      .Append("<br><br>")
      .Append("The field PC-Info has to be formatted as follows:")
      .Append("<br><br>")
      .Append("PC-Info criteria[Integer]|Value[String]")
      .AppendFormat("<br>{0}{0}{0}{0}0 = Disabled", "&nbsp;")
      .AppendFormat("<br>{0}{0}{0}{0}1 = WindowsUser", "&nbsp;")
      .AppendFormat("<br>{0}{0}{0}{0}2 = WindowsWorkgroup", "&nbsp;")
      .AppendFormat("<br>{0}{0}{0}{0}3 = WindowsDomain", "&nbsp;")
      .AppendFormat("<br>{0}{0}{0}{0}4 = WindowsComputerName", "&nbsp;")
      .AppendFormat("<br>{0}{0}{0}{0}5 = ComputerIPAddress", "&nbsp;")
      .Append("<br><br>")
      .Append("The account field has to be formatted as follows:")
      .Append("<br><br>")
      .Append("Display name[String]|Username[String]|Auth.username[String]|Password[String]")
      .Append("<br><br>")
      .Append("Examples:")
      .Append("<br><br>")
      .Append("1;Frank Murray;;testuser;testpwd;;Murray|4382||3773")
      .Append("<br>")
      .Append("1;Merry Goodwill;0|;testuser2;testpwd2;;Marry01|324501||112301;Marry02|324502||112302;Marry03|324503||112303")
      .Append("<br>")
      .Append("1;Christine Stampford;1|PC-8378;;;;Christine|2454||2455")
      .Append("<br><br>")
      .Append("The rows 1 and 2 show the same result for the value PC-INFO.")
    End With
    lbl_ImportAccountsInfo.Text = sBox.ToString()

  End Sub

  ''' <summary>
  ''' Runs only on the first request that has a scheme: it styles the import table, adds client-side
  ''' guards to the buttons and restores the account filter saved in vars.
  ''' </summary>
  Private Sub LoadObjects()
    tbl_import.Style.Add("font-size", "75%")
    upl_import.Attributes.Add("size", "40")
    btn_import.ImageUrl = Consts.URLs.Images.Icons.x32.import
    ' The import button posts only when the file input has a value.
    btn_import.OnClientClick = String.Format("return $('#{0}').val().length>0", upl_import.ClientID)

    btn_setFilter.ImageUrl = Consts.URLs.Images.Icons.x16.filter
    btn_clearFilter.ImageUrl = Consts.URLs.Images.Icons.x16.filter_
    ' The filter posts only when a field other than the blank first item is chosen and the text is
    ' not empty; the string comparison value>'' is true for any non-empty text.
    btn_setFilter.OnClientClick = String.Format("return (document.getElementById('{0}').selectedIndex>0 && document.getElementById('{1}').value>'')", dd_filter.ClientID, tBox_filter.ClientID)
    ' Filter field codes 1 to 4 are stored in vars.filterAccounts.field and passed to the queries;
    ' 0 is the blank entry.
    With dd_filter.Items
      .Clear()
      .Add(New ListItem("", 0))
      .Add(New ListItem(_t_Description, 1))
      .Add(New ListItem(_t_DisplayName, 2))
      .Add(New ListItem(_t_Username, 3))
      .Add(New ListItem(_t_IntUsername, 4))
    End With
    HelpersObnorelPublic.Controls.SetSelectedItem(dd_filter, vars.filterAccounts.field)
    tBox_filter.Text = vars.filterAccounts.value

    btn_ReassignAccount.ImageUrl = Consts.URLs.Images.Icons.x32.[True]

  End Sub

  ''' <summary>
  ''' Registers the page's client functions in the header. The IDs of hidden fields, dialogs and the
  ''' ajax manager are baked in with AppendFormat, so this must run after LoadAjax has set
  ''' _rAjaxManager.
  ''' </summary>
  Private Sub LoadJS()
    Dim js As New StringBuilder
    Dim sp As String = Environment.NewLine
    ' The clipboard buttons built in dataBoundGroup carry the GUID in data-clipboard-text. A
    ' successful copy shows a short notice, and the default click is cancelled so the button does
    ' not submit the form.
    js.Append(sp & "$(function(){")
    js.Append(sp & "    var clipboard = new Clipboard('.clipboard');")
    js.Append(sp & "    clipboard.on('success', function(e){")
    js.Append(sp & "        akDialogShow('GUID ""<b><i>{0}</i></b>"" copied successfuly to clipboard'.format(e.text), true, 3);")
    js.Append(sp & "    });")
    js.Append(sp & "    $('.clipboard').click(function(e){ e.preventDefault() });")
    js.Append(sp & "});")

    ' Stores the account for the server and empties the group list. It then refills the list from
    ' hid_AvailableGroups without the account's current group: with "a|Sales;b|Support" and
    ' groupId "a", only Support (value b) is offered.
    js.Append(sp & "function reassignAccounts(accId, groupId){")
    js.AppendFormat(sp & "$('#{0}').val(accId);", hid_AccountGUID.ClientID)
    js.AppendFormat(sp & "var availableGroups = $('#{0}').val();", hid_AvailableGroups.ClientID)
    js.AppendFormat(sp & "var dd_groups = $('#{0}')[0];", dd_Groups.ClientID)
    js.Append(sp & "      while (dd_groups.length>0){")
    js.Append(sp & "          dd_groups.options[0] = null;")
    js.Append(sp & "      }")
    js.Append(sp & "      var splAvailableGroups = availableGroups.split("";"");")
    js.Append(sp & "      for (var i=0; i<splAvailableGroups.length; i++){")
    js.Append(sp & "          var splGroup = splAvailableGroups[i].split(""|"");")
    js.Append(sp & "          if (splGroup[0] != groupId){")
    js.Append(sp & "              dd_groups.options[dd_groups.length] = new Option(splGroup[1], splGroup[0]);")
    js.Append(sp & "          }")
    js.Append(sp & "      }")
    js.AppendFormat(sp & "$('#{0}').dialog('open');", div_reassign.ClientID)
    js.Append(sp & "}")

    ' Remembers the target group in hid_AccountImportGroupGUID before opening the upload dialog.
    js.Append(sp & "function importAccounts(groupId){")
    js.Append(sp & "        radWin_ResizeFrameTo(500);")
    js.AppendFormat(sp & "  $('#{0}').val(groupId);", hid_AccountImportGroupGUID.ClientID)
    js.AppendFormat(sp & "  $('#{0}').dialog('open');", div_import.ClientID)
    js.Append(sp & "}")

    ' Sends "Rebind" as an ajax request through the master page's ajax manager, or
    ' "RebindAndNavigate" when an argument is given.
    js.Append(sp & "function refreshGrid(arg) {")
    js.Append(sp & "    if (!arg) {")
    js.AppendFormat(sp & "  $find('{0}').ajaxRequest('Rebind');", _rAjaxManager.ClientID)
    js.Append(sp & "    } else {")
    js.AppendFormat(sp & "  $find('{0}').ajaxRequest('RebindAndNavigate');", _rAjaxManager.ClientID)
    js.Append(sp & "    }")
    js.Append(sp & "}")

    ' Runs for each client row creation and expands the row whose hierarchical index is stored in
    ' hid_GridExpandedIndexes.
    js.Append(sp & "function rGrid_OnRowCreated(sender, eventArgs) {")
    js.AppendFormat(sp & "  var splValue = $('#{0}').val().split(';');", hid_GridExpandedIndexes.ClientID)
    js.Append(sp & "        for (var i=0; i<splValue.length; i++) {")
    js.Append(sp & "            if (splValue[i].length>0) {")
    js.Append(sp & "                if (eventArgs.get_itemIndexHierarchical() == splValue[i]) eventArgs.get_gridDataItem().set_expanded(true);")
    js.Append(sp & "            }")
    js.Append(sp & "        }")
    js.Append(sp & "}")

    js.Append(sp & "function rGrid_OnHierarchyExpanding(sender, eventArgs){")
    js.Append(sp & "    addExpandedIndex(eventArgs.get_itemIndexHierarchical());")
    js.Append(sp & "}")

    js.Append(sp & "function rGrid_OnHierarchyCollapsing(sender, eventArgs){")
    js.Append(sp & "    removeExpandedIndex(eventArgs.get_itemIndexHierarchical());")
    js.Append(sp & "}")

    ' Appends the index only if it is absent, and drops empty entries: "0;2" plus 3 gives "0;2;3",
    ' while "0;2" plus 2 stays "0;2". Each kept entry is prefixed with ";", and substr(1) cuts off
    ' the first one.
    js.Append(sp & "function addExpandedIndex(itemIndex){")
    js.AppendFormat(sp & "  var splValue = $('#{0}').val().split(';');", hid_GridExpandedIndexes.ClientID)
    js.Append(sp & "        var newValue = '';")
    js.Append(sp & "        var foundIndex = false;")
    js.Append(sp & "        for (var i=0; i<splValue.length; i++) {")
    js.Append(sp & "            if (splValue[i].length>0) {")
    js.Append(sp & "                newValue += ';' + splValue[i];")
    js.Append(sp & "                if (itemIndex == splValue[i]) foundIndex = true;")
    js.Append(sp & "            }")
    js.Append(sp & "        }")
    js.Append(sp & "        if (!foundIndex) newValue += ';' + itemIndex;")
    js.AppendFormat(sp & "  $('#{0}').val(newValue.substr(1));", hid_GridExpandedIndexes.ClientID)
    js.Append(sp & "}")

    ' Rebuilds the list without the given index: "0;2;3" minus 2 gives "0;3", and an index that is
    ' not present leaves the list unchanged.
    js.Append(sp & "function removeExpandedIndex(itemIndex){")
    js.AppendFormat(sp & "  var splValue = $('#{0}').val().split(';');", hid_GridExpandedIndexes.ClientID)
    js.Append(sp & "        var newValue = '';")
    js.Append(sp & "        for (var i=0; i<splValue.length; i++) {")
    js.Append(sp & "            if (splValue[i].length>0) {")
    js.Append(sp & "                if (itemIndex != splValue[i]) newValue += ';' + splValue[i];")
    js.Append(sp & "            }")
    js.Append(sp & "        }")
    js.AppendFormat(sp & "  $('#{0}').val(newValue.substr(1));", hid_GridExpandedIndexes.ClientID)
    js.Append(sp & "}")

    HelpersObnorelPublic.Scripts.RegisterBlockHeader(js.ToString(), "")
  End Sub

  ''' <summary>
  ''' Reads the field and text straight from the posted form and stores them as the session filter.
  ''' It then drops the alpha index and rebinds so NeedDataSource queries with the new filter;
  ''' afterwards the clear button is allowed to post.
  ''' </summary>
  Protected Sub btn_setFilter_Click(sender As Object, e As ImageClickEventArgs) Handles btn_setFilter.Click
    vars.filterAccounts = New Consts.Filter.Accounts(CInt(Request.Form(dd_filter.UniqueID)), Request.Form(tBox_filter.UniqueID))
    hid_AlphaIndex.Value = ""
    rGrid.Rebind()
    btn_clearFilter.OnClientClick = "return true"
  End Sub

  ''' <summary>
  ''' Resets the session filter and the controls to the blank state, then rebinds. The clear
  ''' button's client click then returns false, so the button stays inert until a filter is set
  ''' again.
  ''' </summary>
  Protected Sub btn_clearFilter_Click(sender As Object, e As ImageClickEventArgs) Handles btn_clearFilter.Click
    vars.filterAccounts = New Consts.Filter.Accounts
    tBox_filter.Text = ""
    dd_filter.SelectedIndex = 0
    rGrid.Rebind()
    btn_clearFilter.OnClientClick = "return false"
  End Sub

#End Region

#Region "GRIDS"
  Protected WithEvents rGrid As Telerik.Web.UI.RadGrid
  Protected WithEvents _btn_DeleteAccounts As ImageButton
  ''' <summary>
  ''' The delete-selected button in an account table header gets this prefix plus the parent group
  ''' GUID as its ID; _btn_DeleteAccounts_Click strips the prefix to find the group.
  ''' </summary>
  Private Const _btn_DeleteAccounts_idPrefix As String = "btn_deleteAccounts_"

  ''' <summary>
  ''' Builds the whole grid structure on every request, because the columns and the detail table are
  ''' created in code and must exist before view state and postback events are processed. It calls
  ''' _initPage first, since vars and the right flags are read here before Page_Init has run.
  ''' </summary>
  Protected Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init
    _initPage()
    'Set general grid's settings
    HelpersObnorelTelerik.RadGrid.SetGeneralSettings(rGrid, True, "Default", 0, 0)
    'Set specific grid style
    HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()
    HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
    HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
    HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
    HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"

    With rGrid
      .AllowPaging = True
      .PagerStyle.Position = GridPagerPosition.Top
      .PagerStyle.Mode = GridPagerMode.NextPrevAndNumeric
      .AllowMultiRowSelection = True
      .SelectedItemStyle.ForeColor = Drawing.Color.Gray

      With .ClientSettings
        .AllowExpandCollapse = True
        .ClientEvents.OnHierarchyExpanded = "radWin_ResizeFrame"
        .ClientEvents.OnHierarchyCollapsed = "radWin_ResizeFrame"
        .ClientEvents.OnHierarchyExpanding = "rGrid_OnHierarchyExpanding"
        .ClientEvents.OnHierarchyCollapsing = "rGrid_OnHierarchyCollapsing"
        .ClientEvents.OnRowCreated = "rGrid_OnRowCreated"
        .Selecting.AllowRowSelect = True
        .Selecting.UseClientSelectColumnOnly = False
        .Selecting.EnableDragToSelectRows = False
      End With

      With .MasterTableView
        ' These keys are what GetKeyValue and DataKeyValues read later: GUID identifies the group
        ' in commands and expansion, and Active feeds the active toggle and the edit-form
        ' checkbox.
        .DataKeyNames = New String() {_i_GUID, _i_Deleted, _i_Active, _i_boolPriorPoll, _i_PollIndex}
        .DataMember = _dataMemberGroups
        ' The add command row appears only with the edit-groups right. Groups are edited in an
        ' inline form, accounts in a popup window.
        .CommandItemDisplay = IIf(_rightEditGroups, GridCommandItemDisplay.Top, GridCommandItemDisplay.None)
        .EditFormSettings.ColumnNumber = 3
        .EditMode = GridEditMode.EditForms
        ' With conditional loading, a group's accounts are fetched through
        ' rGrid_DetailTableDataBind when the group is expanded.
        .HierarchyLoadMode = GridChildLoadMode.Conditional
        .PageSize = vars.sys_recordsetCountGroups
      End With
    End With

    ' Group columns. Their unique names, either command names or field names, are later used as
    ' cell indexers in dataBoundGroup, rGrid_PreRender and rGridSave.
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_Edit, _rightEditGroups, 1, GridButtonColumnType.ImageButton, _t_editG))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_SetIsActive, _rightEditGroups, _h_active, 1, GridButtonColumnType.ImageButton, _t_setActivatedG, "", ""))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_copyGUID, True, "", 1, HorizontalAlign.NotSet, HorizontalAlign.Center))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_description, True, _h_description, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_boolPriorPoll, True, _h_priorPoll, 1))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_PollIndex, True, _h_pollIndex, 1, _dataMemberPolls, "value", "name", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_PollReloadGroup, True, "", 1, GridButtonColumnType.ImageButton, _t_pollReloadGroup, _a_pollReloadGroup, "ico16_reload.png"))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_SendMessageGroup, True, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_params, True, _h_params, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_ImportAccounts, True, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_ExportAccounts, True, "", 1, GridButtonColumnType.ImageButton, _t_exportAccounts, "", "ico16_export.png"))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_DuplicateGroup, _rightEditGroups, "", 1, GridButtonColumnType.ImageButton, _t_duplicateG, _a_duplicateG, "ico16_duplicate.png"))
    _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_DeleteGroup, _rightEditGroups, "", 1, GridButtonColumnType.ImageButton, _t_deleteG, _a_deleteG, "ico16_delete.png"))

    ' The account table is attached as the master table's detail table. Its keys add GroupGUID,
    ' and it takes its own page size from vars.
    Dim GridAccounts As New GridTableView(rGrid)
    rGrid.MasterTableView.DetailTables.Add(GridAccounts)
    With GridAccounts
      .DataMember = _dataMemberAccounts
      .DataKeyNames = New String() {_i_GUID, _i_GroupGUID, _i_Active, _i_Deleted}
      .CommandItemDisplay = IIf(_rightEditAccounts, GridCommandItemDisplay.Top, GridCommandItemDisplay.None)
      .Width = Unit.Percentage(100)
      .PageSize = vars.sys_recordsetCountAccounts
    End With

    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_Edit, _rightEditAccounts, "", 20, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_ReassignAccount, _rightEditAccounts, "", 20, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_SetIsActive, _rightEditAccounts, _h_active, 1, GridButtonColumnType.ImageButton, _t_setActivatedC, "", ""))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_description, True, _h_description, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_pcInfo, True, _h_pcInfo, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_intUsername, True, _h_intUsername, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_intPassword, True, _h_intPassword, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_costUnit, True, _h_costUnit, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_PollIndex, True, _h_pollIndex, 1, _dataMemberPolls, "value", "name", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_PollReloadAccount, True, "", 1, GridButtonColumnType.ImageButton, _t_pollReloadAccount, _a_pollReloadAccount, "ico16_reload.png"))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_SendMessageAccount, True, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_DuplicateAccount, _rightEditAccounts, "", 1, GridButtonColumnType.ImageButton, _t_duplicateC, _a_duplicateC, "ico16_duplicate.png"))
    _gridColsACC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_DeleteAccount, _rightEditAccounts, "", 1, GridButtonColumnType.ImageButton, _t_deleteC, _a_deleteC, "ico16_delete.png"))

    HelpersObnorelTelerik.RadGrid.RenderTableView(rGrid.MasterTableView, _gridColsGRO)
    HelpersObnorelTelerik.RadGrid.RenderTableView(GridAccounts, _gridColsACC)

    'select Account rows
    If _rightEditAccounts Then
      ' A row-selection column is added only with the edit-accounts right. rGrid_ItemCreated finds
      ' its header cell by _c_SelectAccounts and places the delete-selected button there.
      Dim gridColSelector As New GridClientSelectColumn With {.UniqueName = _c_SelectAccounts}
      gridColSelector.ItemStyle.Width = Unit.Pixel(36)
      GridAccounts.Columns.Add(gridColSelector)
    End If

  End Sub

  ''' <summary>
  ''' Loads the scheme's groups with the alpha index and account filter, and records each group as
  ''' "guid|description", e.g. "g1|Sales;g2|Support" once the trailing ";" is removed. Reassigning
  ''' is possible only with the edit-accounts right and at least two groups, since an account needs
  ''' another group to move to.
  ''' </summary>
  Protected Sub rGrid_NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
    Dim ds As DataSet = Queries2.Groups.getGroups(hid_SchemeGUID.Value, False, False, hid_AlphaIndex.Value, vars.filterAccounts)
    Dim groups As New StringBuilder
    For Each dr As DataRow In ds.Tables(_dataMemberGroups).Rows
      groups.AppendFormat("{0}|{1};", dr(_i_GUID), dr(_i_description))
    Next
    If groups.Length > 0 Then
      groups.Remove(groups.Length - 1, 1)
    End If
    hid_AvailableGroups.Value = groups.ToString()
    _rightReassignAccounts = _rightEditAccounts And ds.Tables(_dataMemberGroups).Rows.Count > 1
    rGrid.DataSource = ds
  End Sub

  ''' <summary>
  ''' Supplies one group's accounts when its detail table binds, using the parent row's GUID key
  ''' together with the scheme and the session account filter.
  ''' </summary>
  Private Sub rGrid_DetailTableDataBind(sender As Object, e As GridDetailTableDataBindEventArgs) Handles rGrid.DetailTableDataBind
    'need to read the parentItem.index because it differs from the dataitem.index!!
    Dim groupGUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(e.DetailTableView.ParentItem, _i_GUID)
    e.DetailTableView.DataSource = Queries2.Accounts.getAccounts(hid_SchemeGUID.Value, groupGUID, True, False, "", vars.filterAccounts)
  End Sub

  ''' <summary>
  ''' First re-expands the group rows listed in hid_gridExpands by key value, so expansion follows
  ''' the GUID rather than the row position; GUIDs that are not on the current page are not found
  ''' and are skipped. Then each poll-reload button is registered as its own ajax trigger with the
  ''' small loading panel.
  ''' </summary>
  Protected Sub rGrid_PreRender(sender As Object, e As EventArgs) Handles rGrid.PreRender
    For Each gridIndex As String In Split(hid_gridExpands.Value, ";")
      If gridIndex > "" Then
        Dim gDI As GridDataItem = rGrid.MasterTableView.FindItemByKeyValue(_i_GUID, gridIndex)
        If gDI IsNot Nothing Then
          gDI.Expanded = True
        End If
      End If
    Next

    Dim btn As ImageButton
    For Each gDI As GridDataItem In rGrid.Items
      ' A row whose reload cell has no first control throws on Controls(0), for example a group in
      ' edit mode whose cell dataBoundGroup cleared; the empty Catch skips such rows.
      Try
        btn = Nothing
        If gDI.OwnerTableView.DataMember = _dataMemberGroups Then
          btn = DirectCast(gDI(_c_PollReloadGroup).Controls(0), ImageButton)
        ElseIf gDI.OwnerTableView.DataMember = _dataMemberAccounts Then
          btn = DirectCast(gDI(_c_PollReloadAccount).Controls(0), ImageButton)
        End If
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn, btn, _rAjaxLoadPanelSmall)
      Catch

      End Try
    Next
  End Sub

  ''' <summary>
  ''' Applies the stored definitions as columns are created, choosing the group or account list by
  ''' the DataMember of the table view that raised the event.
  ''' </summary>
  Protected Sub rGrid_ColumnCreated(sender As Object, e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
    If e.OwnerTableView.DataMember = _dataMemberGroups Then
      HelpersObnorelTelerik.RadGrid.RenderColumnCreated(_gridColsGRO, e.OwnerTableView.Columns, True)
    ElseIf e.OwnerTableView.DataMember = _dataMemberAccounts Then
      HelpersObnorelTelerik.RadGrid.RenderColumnCreated(_gridColsACC, e.OwnerTableView.Columns, True)
    End If
  End Sub

  ''' <summary>
  ''' Runs whenever an item is created, including postbacks without data binding. That way the
  ''' controls added here (the delete-selected button, the edit-form checkbox, the reassign icon)
  ''' exist again before their events fire or their values are read.
  ''' </summary>
  Protected Sub rGrid_ItemCreated(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemCreated
    Dim _isMaster As Boolean = e.Item.OwnerTableView.DataMember = _dataMemberGroups
    Dim _isDetail As Boolean = e.Item.OwnerTableView.DataMember = _dataMemberAccounts
    If TypeOf e.Item Is GridCommandItem Then
      If _isMaster Then
        HelpersObnorelTelerik.RadGrid.RenderCommandRow(e.Item, _t_addNewG, "", "ico32_add.png")
      ElseIf _isDetail Then
        ' For accounts, the add button opens the edit window with an empty account GUID and the
        ' parent group's GUID.
        Dim parentGUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item.OwnerTableView.ParentItem, _i_GUID)
        Dim url As String = String.Format(_editFormURL, "", parentGUID, hid_SchemeGUID.Value)
        Dim js As String = HelpersObnorelTelerik.Scripts.RadWindow.OpenWindow(url, _t_openWindowTitleAccount, _editAccountWidth, _editAccountHeight, _hid_AjaxRequestArgs, rGrid, "")
        HelpersObnorelTelerik.RadGrid.RenderCommandRow(e.Item, True, _t_addNewC, "ico32_add.png", js, Nothing)
      End If

    ElseIf TypeOf e.Item Is GridHeaderItem Then
      If _isDetail AndAlso _rightEditAccounts Then
        Dim headerItem As GridHeaderItem = DirectCast(e.Item, GridHeaderItem)
        ' Created for each account table header, confirmed through a dialog before it posts, and
        ' tied to its group through the ID suffix.
        _btn_DeleteAccounts = New ImageButton
        headerItem(_c_SelectAccounts).Controls.Add(_btn_DeleteAccounts)
        With _btn_DeleteAccounts
          .ImageUrl = Consts.URLs.Images.Icons.x16.deleteAll
          .ToolTip = _t_removeAccounts
          .Style.Add("cursor", "hand")
          .ID = _btn_DeleteAccounts_idPrefix & HelpersObnorelTelerik.RadGrid.GetKeyValue(headerItem.OwnerTableView.ParentItem, _i_GUID)
        End With
        jQueryUI.RegisterDialogConfirm(_btn_DeleteAccounts, _a_removeAccounts, _t_confirmOK, _t_confirmCancel, True, "", "", True)
        AddHandler _btn_DeleteAccounts.Click, AddressOf _btn_DeleteAccounts_Click
      End If
    ElseIf TypeOf e.Item Is GridDataItem Then
      Dim gridItem As GridDataItem = DirectCast(e.Item, GridDataItem)
      If _isMaster Then
        If gridItem.IsInEditMode Then
          Dim isActive As Boolean = True
          ' ItemIndex is -1 for the insert form, so a new group starts active, while an existing
          ' group starts from its Active key. rGridSave reads this checkbox back.
          If gridItem.ItemIndex > -1 Then
            isActive = CBool(HelpersObnorelTelerik.RadGrid.GetKeyValue(gridItem, _i_Active))
          End If
          Dim cb As New CheckBox With {.Checked = isActive}
          gridItem(_c_SetIsActive).Controls.Add(cb)
        End If
      ElseIf _isDetail Then
        ' The reassign icon passes the account GUID and its current group to reassignAccounts,
        ' which leaves that group out of the choice.
        Dim GUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item, _i_GUID)
        Dim parentGUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item.OwnerTableView.ParentItem, _i_GUID)
        Dim js As String = String.Format("reassignAccounts('{0}', '{1}')", GUID, parentGUID)
        gridItem(_c_ReassignAccount).Text = HTML.ImageTag(Consts.URLs.Images.Icons.x16.reassign, _t_reassignAccount, js, "")
      End If
    End If
  End Sub

  ''' <summary>
  ''' Sends each bound data row to dataBoundGroup or dataBoundAccount according to the DataMember of
  ''' its table.
  ''' </summary>
  Protected Sub rGrid_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemDataBound
    If TypeOf e.Item Is GridDataItem Then
      Dim dItem As GridDataItem = DirectCast(e.Item, GridDataItem)
      If dItem.OwnerTableView.DataMember = _dataMemberGroups Then
        Call dataBoundGroup(dItem)
      ElseIf dItem.OwnerTableView.DataMember = _dataMemberAccounts Then
        Call dataBoundAccount(dItem)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Handles every grid command. For a data row, the GUID key fills groupGUID or accountGUID and
  ''' picks the table the active toggle writes to; header and command rows have ItemIndex -1 and
  ''' leave both empty. When triggerReload ends up true, the raising table is rebound, the
  ''' application data is reloaded and the saved notice is shown.
  ''' </summary>
  Protected Sub rGrid_ItemCommand(source As Object, e As GridCommandEventArgs) Handles rGrid.ItemCommand
    Dim schemeGUID As String = hid_SchemeGUID.Value
    Dim groupGUID As String = ""
    Dim accountGUID As String = ""
    Dim triggerReload As Boolean = False

    Dim dataMember As String = e.Item.OwnerTableView.DataMember
    Dim tblPoll As dbTables = dbTables.Accounts
    Dim tblPollGuid As String = ""
    If e.Item.ItemIndex > -1 Then
      If dataMember = _dataMemberGroups Then
        groupGUID = HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item, _i_GUID)
        tblPoll = dbTables.Groups
        tblPollGuid = groupGUID
      ElseIf dataMember = _dataMemberAccounts Then
        accountGUID = HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item, _i_GUID)
        tblPoll = dbTables.Accounts
        tblPollGuid = accountGUID
      End If
    End If
    Select Case e.CommandName
      Case "InitInsert"
        ' Closing all edit forms before the insert form opens keeps only one group form open.
        CType(e.Item.OwnerTableView, GridTableView).OwnerGrid.EditIndexes.Clear()
      Case _c_Edit
        ' Leaving insert mode when an edit starts keeps the insert and edit forms from showing
        ' together.
        e.Item.OwnerTableView.IsItemInserted = False
      Case "PerformInsert", "Update"
        If dataMember = _dataMemberGroups Then
          Dim savedMessages As New ArrayList
          ' Group rows are saved here. If rGridSave reports messages, the update is cancelled so
          ' the form stays open, and the messages are shown joined by "<br>".
          rGridSave(groupGUID, DirectCast(e.Item, GridDataItem), savedMessages)
          triggerReload = savedMessages.Count = 0
          If savedMessages.Count > 0 Then
            e.Canceled = True
            Notification.DialogBox.ShowDialogBox(HelpersObnorelPublic.Common.ArrayToString(savedMessages, "<br>"), False, 0)
          End If
        ElseIf dataMember = _dataMemberAccounts Then
          ' Account edits happen in a user control. Its hidden field hid_PageValidator holding
          ' "cancel" cancels the command; any other value only triggers the reload.
          Dim c As UserControl = CType(e.Item.FindControl("EditFormControl"), UserControl)
          Dim hid_PageValidator As HiddenField = CType(c.FindControl("hid_PageValidator"), HiddenField)
          If hid_PageValidator.Value = "cancel" Then
            e.Canceled = True
          Else
            triggerReload = True
          End If
        End If
      Case _c_SetIsActive
        ' Flips the Active key: 1 becomes (1+1) Mod 2 = 0 and 0 becomes 1. The result is written
        ' as "active" on the group or account table picked above.
        Dim isActive As Integer = CInt(HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item, _i_Active))
        isActive = (isActive + 1) Mod 2
        triggerReload = Queries2.Common.SetSingleValue(tblPoll, tblPollGuid, "active", isActive)
      Case _c_PollReloadGroup
        ' Both poll reloads read the scheme's poll timer and schedule the reload either for the
        ' group (empty account GUID) or for the account (empty group GUID). They leave
        ' triggerReload false, so the grid is not rebound.
        Dim scheme As AutoprovLibs.v2.Structures.DB.Scheme = AutoprovLibs.v2.Queries.Scheme.GetScheme(schemeGUID, False, False)
        AutoprovLibs.v2.Queries.PollReload.SetReloadPoll(schemeGUID, groupGUID, "", scheme.pollTimer)
        Notification.DialogBox.ShowDialogBox(_a_pollReloadGroupSent, True, 3)
      Case _c_PollReloadAccount
        Dim scheme As AutoprovLibs.v2.Structures.DB.Scheme = AutoprovLibs.v2.Queries.Scheme.GetScheme(schemeGUID, False, False)
        AutoprovLibs.v2.Queries.PollReload.SetReloadPoll(schemeGUID, "", accountGUID, scheme.pollTimer)
        Notification.DialogBox.ShowDialogBox(_a_pollReloadAccountSent, True, 3)
      Case _c_ExportAccounts
        ' Writes one line per account: active;description;pcInfo;intUsername;intPassword;CostUnit,
        ' then the credentials in CredentialsIndex order. Each credential is
        ' "DisplayName|Username|AuthUsername|Password", separated by ";", in the same column order
        ' the import reads. Without the edit-accounts right, both password fields become "*****",
        ' and nothing is sent when the group has no accounts.
        Dim sb As New StringBuilder
        Dim ds As DataSet = Queries2.Accounts.getAcounts(groupGUID)
        For Each dRAccounts As DataRow In ds.Tables(0).Rows
          If sb.Length > 0 Then sb.Append(Environment.NewLine)
          Dim sb1 As New StringBuilder
          For Each dRAuth As DataRow In ds.Tables(1).Select(String.Format("AccountGUID='{0}'", dRAccounts(_i_GUID)), "CredentialsIndex ASC")
            If sb1.Length > 0 Then sb1.Append(";")
            sb1.AppendFormat("{0}|{1}|{2}|{3}", New String() {dRAuth("DisplayName"), dRAuth("Username"), dRAuth("AuthUsername"), IIf(_rightEditAccounts, dRAuth("Password"), "*****")})
          Next
          Dim spl As String() = {dRAccounts("active"), dRAccounts(_i_description), dRAccounts(_i_pcInfo), dRAccounts(_i_intUsername), IIf(_rightEditAccounts, dRAccounts(_i_intPassword), "*****"), dRAccounts("CostUnit"), sb1.ToString()}
          sb.AppendFormat("{0};{1};{2};{3};{4};{5};{6}", spl)
        Next
        If sb.Length > 0 Then
          HTTP.ResponseBYTE(sb, "accounts.csv", HTTP.ResponseType.PlainText, Nothing, False)
          triggerReload = True
        End If
      Case _c_DuplicateGroup
        triggerReload = Queries2.Groups.duplicateGroup(groupGUID)
      Case _c_DeleteGroup
        triggerReload = Queries2.Groups.RemoveGroup(groupGUID)
      Case _c_DuplicateAccount
        triggerReload = Queries2.Accounts.duplicateAccount(accountGUID)
      Case _c_DeleteAccount
        triggerReload = Queries2.Accounts.RemoveAccount(accountGUID)
    End Select
    If triggerReload Then
      e.Item.OwnerTableView.Rebind()
      Dim msg As String = IIf(dataMember = _dataMemberGroups, _a_dataSavedG, _a_dataSavedC)
      HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(AutoprovSharedLibs.Enums.Services.ServiceType.Autoprov)
      Notification.DialogBox.ShowDialogBox(msg, True, 3)
    End If
  End Sub

  ''' <summary>
  ''' In edit mode, shapes the inline form. The GUID editor is read-only, the description is limited
  ''' to 120 characters with an input filter, and params becomes an 8-row text area only with the
  ''' params-edit right. Cells that do not apply while editing are emptied. Outside edit mode, plain
  ''' values are turned into icons and client actions.
  ''' </summary>
  Private Sub dataBoundGroup(ByVal dItem As GridDataItem)
    If dItem.IsInEditMode Then
      dItem(_c_Edit).Width = Unit.Pixel(35)
      Dim editedItem As GridEditableItem = dItem
      Dim editMan As GridEditManager = editedItem.EditManager

      Dim groupGUID As String = ""
      Dim description As String = ""
      If dItem.ItemIndex > -1 Then
        ' ItemIndex is -1 on the insert form, so a new group keeps an empty GUID here.
        groupGUID = DirectCast(dItem.OwnerTableView.DataKeyValues(dItem.ItemIndex), Hashtable)(_i_GUID)
      End If

      With DirectCast(editMan.GetColumnEditor(_c_copyGUID), GridTextBoxColumnEditor).TextBoxControl
        .Visible = False
      End With
      With DirectCast(editMan.GetColumnEditor(_c_copyGUID), GridTextBoxColumnEditor).TextBoxControl
        .Text = groupGUID
        .ReadOnly = True
        .Style.Add("font-size", "80%")
        .Columns = 34
      End With
      With DirectCast(editMan.GetColumnEditor(_i_description), GridTextBoxColumnEditor).TextBoxControl
        .Columns = 32
        .MaxLength = 120
        description = .Text
        Helpers.Scripts.RegisterInputFilterAJAX(.ClientID, Helpers.Scripts.InputFilterType.Text)
      End With
      With DirectCast(editMan.GetColumnEditor(_i_PollIndex), GridDropDownListColumnEditor).DropDownListControl
      End With
      With DirectCast(editMan.GetColumnEditor(_i_params), GridTextBoxColumnEditor).TextBoxControl
        If _rightEditGroupsParams Then
          .TextMode = TextBoxMode.MultiLine
          .Columns = 100
          .Rows = 8
        Else
          .Visible = False
          .Parent.Controls.Add(Helpers.Common.ctrl_addLiteral("&nbsp;"))
        End If
      End With
      With DirectCast(editMan.GetColumnEditor(_c_ImportAccounts), GridTextBoxColumnEditor).TextBoxControl
        .Visible = False
        .Parent.Controls.Add(Helpers.Common.ctrl_addLiteral("&nbsp;"))
      End With
      With DirectCast(editMan.GetColumnEditor(_c_SendMessageGroup), GridTextBoxColumnEditor).TextBoxControl
        .Visible = False
        .Parent.Controls.Add(Helpers.Common.ctrl_addLiteral("&nbsp;"))
      End With
      ' Export, reload, duplicate and delete buttons are removed from the row being edited, which
      ' is why rGrid_PreRender has to allow for a missing reload button.
      editedItem(_c_ExportAccounts).Controls.Clear()
      editedItem(_c_ExportAccounts).CssClass = ""
      editedItem(_c_PollReloadGroup).Controls.Clear()
      editedItem(_c_PollReloadGroup).CssClass = ""
      editedItem(_c_DuplicateGroup).Controls.Clear()
      editedItem(_c_DuplicateGroup).CssClass = ""
      editedItem(_c_DeleteGroup).Controls.Clear()
      editedItem(_c_DeleteGroup).CssClass = ""
    Else
      Dim GUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(dItem, _i_GUID)
      HelpersObnorelTelerik.RadGrid.SetActivateButton(dItem, _c_SetIsActive, _i_Active, Consts.URLs.Images.Icons.x16.true_false, _t_setActivatedG, _t_setDesactivatedG, _rAjaxManager, _rAjaxLoadPanelSmall)
      ' A button with class "clipboard" whose data-clipboard-text holds the GUID; the clipboard
      ' handler registered in LoadJS copies it on click.
      Dim btnCopy As New HtmlControls.HtmlGenericControl("button")
      With btnCopy
        .InnerHtml = _i_GUID
        .Attributes.Add("class", "clipboard")
        .Attributes.Add("data-clipboard-text", GUID)
        .Style.Add("font-size", "80%")
      End With
      dItem(_c_copyGUID).Controls.Add(btnCopy)
      ' An empty or Undefined poll index is shown as a non-breaking space instead of text.
      If dItem(_i_PollIndex).Text = "" Or dItem(_i_PollIndex).Text = AutoprovConsts.Polls.Undefined.ToString Then dItem(_i_PollIndex).Text = "&nbsp;"
      Dim str As String = dItem(_i_params).Text
      ' Params become an icon whose title attribute holds the encoded text, so the parameter block
      ' appears only as a tooltip.
      If str <> "" And str <> "&nbsp;" Then
        Dim strHTML As String = "<img src=""" & Consts.URLs.Images.Icons.x16.params & """ title=""" & HttpUtility.HtmlAttributeEncode(str) & """>"
        dItem(_i_params).Text = strHTML
      End If

      Dim js As String = String.Format("importAccounts('{0}')", GUID)
      dItem(_c_ImportAccounts).Text = HTML.ImageTag(Consts.URLs.Images.Icons.x16.import, _t_import, js, "")

      ' The description is JavaScript-encoded because it is placed inside a single-quoted script
      ' argument. The group variant passes 1, the scheme and group GUIDs and an empty account
      ' GUID, where the account rows pass 0 and their own GUID.
      Dim templates() As String = {"true", 1, hid_SchemeGUID.Value, GUID, "", HttpUtility.JavaScriptStringEncode(dItem(_i_description).Text)}
      js = String.Format("showMessageEditor({0}, {1}, '{2}', '{3}', '{4}', '{5}')", templates)
      dItem(_c_SendMessageGroup).Text = HTML.ImageTag(Consts.URLs.Images.Icons.x16.sendMessage, _t_sendMessageGroup, js, "")

    End If

  End Sub

  ''' <summary>
  ''' Builds the account row's edit-window link from the account key and the parent group's key. It
  ''' then sets the active button, the readable PC-Info, the password mask, and the reassign and
  ''' message icons.
  ''' </summary>
  Private Sub dataBoundAccount(ByVal dItem As GridDataItem)
    Dim accountGUID As String = DirectCast(dItem.OwnerTableView.DataKeyValues(dItem.ItemIndex), Hashtable)(_i_GUID)
    Dim groupGUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(dItem.OwnerTableView.ParentItem, _i_GUID)
    Dim url As String = String.Format(_editFormURL, accountGUID, groupGUID, hid_SchemeGUID.Value)
    Dim js As String = HelpersObnorelTelerik.Scripts.RadWindow.OpenWindow(url, _t_openWindowTitleAccount, _editAccountWidth, _editAccountHeight, _hid_AjaxRequestArgs, rGrid, "")
    dItem(_c_Edit).Text = HTML.ImageTag(Consts.URLs.Images.Icons.x16.edit, _t_editC, js, "")
    HelpersObnorelTelerik.RadGrid.SetActivateButton(dItem, _c_SetIsActive, _i_Active, Consts.URLs.Images.Icons.x16.true_false, _t_setActivatedC, _t_setDesactivatedC, _rAjaxManager, _rAjaxLoadPanelSmall)

    Dim sb1 As New StringBuilder
    ' Stored PC-Info holds entries separated by "||", each "type|value". Each numeric type becomes
    ' its PcInfoTypes name plus ":", with the value on a new line, and entries are separated by
    ' "<br>"; "1|PC-8378" shows the name for 1 with "PC-8378" below it. Entries with a non-numeric
    ' type are skipped, and an empty result shows a non-breaking space.
    Dim pcInfos() As String = Split(dItem(_i_pcInfo).Text, "||")
    For Each pcInfo As String In pcInfos
      If pcInfo > "" Then
        Dim pcInfoSplit() As String = Split(pcInfo, "|")
        Dim start As String = ""
        If sb1.Length > 0 Then start = "<br>"
        If pcInfoSplit.Length > 0 AndAlso IsNumeric(pcInfoSplit(0)) Then
          sb1.AppendFormat("{0}{1}:", start, System.Enum.GetName(GetType(PcInfoTypes), CInt(pcInfoSplit(0))))
          If pcInfoSplit.Length > 1 Then
            sb1.AppendFormat("<br>{0}", pcInfoSplit(1))
          End If
        End If
      End If
    Next
    If sb1.Length = 0 Then sb1.Append("&nbsp;")
    dItem(_i_pcInfo).Text = sb1.ToString
    If dItem(_i_PollIndex).Text = "" Or dItem(_i_PollIndex).Text = AutoprovConsts.Polls.Undefined.ToString Then dItem(_i_PollIndex).Text = "&nbsp;"
    If dItem.OwnerTableView.ParentItem Is Nothing AndAlso dItem(_i_GroupGUID).Text = "" Then dItem(_i_GroupGUID).Text = "&nbsp;"

    ' Without the edit-accounts right the password cell is masked, as in the export.
    If Not _rightEditAccounts Then
      dItem(_i_intPassword).Text = "*****"
    End If
    js = String.Format("reassignAccounts('{0}', '{1}')", accountGUID, groupGUID)
    dItem(_c_ReassignAccount).Text = HTML.ImageTag(Consts.URLs.Images.Icons.x16.reassign, _t_reassignAccount, js, "")

    Dim templates() As String = {"true", 0, hid_SchemeGUID.Value, groupGUID, accountGUID, HttpUtility.JavaScriptStringEncode(dItem(_i_description).Text)}
    js = String.Format("showMessageEditor({0}, {1}, '{2}', '{3}', '{4}', '{5}')", templates)
    dItem(_c_SendMessageAccount).Text = HTML.ImageTag(Consts.URLs.Images.Icons.x16.sendMessage, _t_sendMessageAccount, js, "")

  End Sub

  ''' <summary>
  ''' Reads the inline editor values into a hashtable and saves the group; an empty groupGUID means
  ''' an insert and gets a new GUID. Active comes from the checkbox that rGrid_ItemCreated put in
  ''' the active cell, and stays 0 when none is found.
  ''' </summary>
  Private Sub rGridSave(ByVal groupGUID As String, ByVal gItem As GridDataItem, ByRef errors As ArrayList)
    Dim edited As Boolean = False
    Dim KeysValues As New Hashtable
    gItem.OwnerTableView.ExtractValuesFromItem(KeysValues, gItem)

    If groupGUID = "" Then groupGUID = HelpersObnorelPublic.Common.NewGUID(32)
    Dim schemeGUID As String = hid_SchemeGUID.Value
    Dim description As String = KeysValues(_i_description)
    Dim boolPriorPoll As Integer = IIf(CBool(KeysValues(_i_boolPriorPoll)), 1, 0)
    Dim pollIndex As Polls = CInt(KeysValues(_i_PollIndex))
    Dim params As String = CStr(KeysValues(_i_params))
    Dim isActive As Integer = 0
    For Each button As WebControl In gItem(_c_SetIsActive).Controls
      If TypeOf button Is CheckBox Then
        isActive = CInt(IIf(DirectCast(button, CheckBox).Checked, 1, 0))
      End If
    Next
    ' Normalises params to one entry per line with the server's line break and drops blank lines:
    ' "a" CRLF CRLF "b" LF becomes "a", newline, "b".
    If params > "" Then
      Dim lines() As String = params.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
      params = String.Join(Environment.NewLine, lines)
    End If
    ' Saving happens only while the caller's error list is empty.
    If errors.Count = 0 Then
      Queries2.Groups.Save(groupGUID, schemeGUID, isActive, description, boolPriorPoll, pollIndex, params, 0, False)
    End If
  End Sub

  ''' <summary>
  ''' Moves one account to the group picked in the dialog. The target is read from Request.Form
  ''' because the drop-down options were added in the browser and are unknown to the server-side
  ''' control. The hidden account field is cleared and the grid rebound whether or not the move
  ''' succeeded.
  ''' </summary>
  Protected Sub btn_ReassignAccount_Click(sender As Object, e As ImageClickEventArgs) Handles btn_ReassignAccount.Click
    If Not _rightEditAccounts Then Exit Sub
    Dim accountGUID As String = Request.Form(hid_AccountGUID.UniqueID)
    Dim groupGUID As String = Request.Form(dd_Groups.UniqueID)
    If Queries2.Accounts.reassignAccount(accountGUID, groupGUID) Then
      Notification.DialogBox.ShowDialogBox(_a_accountReassigned, True, 3)
    End If
    hid_AccountGUID.Value = ""
    rGrid.Rebind()
  End Sub

  ''' <summary>
  ''' Imports accounts from the first uploaded file into the group stored by importAccounts; an
  ''' empty upload does nothing. Each valid row becomes an account with an undefined poll index,
  ''' plus its credentials. Problems are collected per row and shown together with the stored count,
  ''' after which the application data is reloaded.
  ''' </summary>
  Protected Sub btn_import_Click(sender As Object, e As ImageClickEventArgs) Handles btn_import.Click
    If Not _rightEditAccounts Then Exit Sub
    Dim content As String = ""
    Dim files As HttpFileCollection = Request.Files
    If files.Count > 0 AndAlso files(0).FileName > "" Then
      content = InOut.StreamToString(files(0).InputStream)
    End If
    If content = "" Then
    Else
      Dim schemeGUID As String = hid_SchemeGUID.Value
      Dim groupGUID As String = hid_AccountImportGroupGUID.Value
      Dim rows() As String = Split(Replace(content, vbCrLf, vbLf), vbLf)
      Dim nrOfStrSplits As Integer = Split(_importAccountFormat, ";").Length
      Dim errors As New StringBuilder
      Dim countStored As Integer = 0
      ' Existing accounts are removed before any row is checked, so the group is emptied even if
      ' every row then fails.
      If HelpersObnorelPublic.Controls.GetCheckBoxValue(cBox_removeExisting) = 1 Then
        Queries2.Accounts.RemoveAccounts_FromGroup(groupGUID)
      End If
      ' Line numbers in error messages are the zero-based row position after CRLF is turned into
      ' LF; blank rows are skipped but still counted.
      For r As Integer = 0 To rows.Length - 1
        If rows(r) > "" Then
          'active;description;pcInfo;intUsername;intPassword;CostUnit;account0;account1;account2;account3;account4;account5;account6;account7;account8;account9
          Dim cols() As String = Split(rows(r), ";")
          ' A row needs at least 7 columns (up to account0, since nrOfStrSplits is 17) and an
          ' "active" value of 0 or 1. IsNumeric runs first through OrElse, so CInt sees only
          ' numeric text.
          If cols.Length = 0 Then
            errors.AppendFormat("<br>Error on line {0}: No data found.", CStr(r))
          ElseIf cols.Length < nrOfStrSplits - 10 Then
            errors.AppendFormat("<br>Error on line {0}: split does not match.", CStr(r))
          ElseIf Not IsNumeric(cols(0)) OrElse Not (CInt(cols(0)) = 0 Or CInt(cols(0)) = 1) Then
            errors.AppendFormat("<br>Error on line {0}: ""active"" must be 1 or 0.", CStr(r))
          Else
            ' PC-Info is checked by splitting it into "||" entries and each entry into
            ' "type|value"; a non-numeric type or a missing "|" throws and rejects the row. An
            ' entry of type Disabled clears the whole field, so, as the help text states, "0|"
            ' stores the same value as an empty column.
            Dim pcInfo As String = cols(2)
            Dim pcInfoOK As Boolean = True
            If pcInfo > "" Then
              Try
                Dim spls() As String = Split(pcInfo, "||")
                For Each spl As String In spls
                  Dim sp2() As String = Split(spl, "|")
                  Dim infoType As PcInfoTypes = CInt(sp2(0))
                  Dim infoValue As String = sp2(1)
                  If infoType = PcInfoTypes.Disabled Then
                    pcInfo = ""
                    Exit For
                  End If
                Next
              Catch ex As Exception
                pcInfoOK = False
                errors.AppendFormat("<br>Error on line {0}: invalid ""PC-Info"" data", CStr(r))
              End Try
            End If
            If pcInfoOK Then
              Dim accountGUID As String = HelpersObnorelPublic.Common.NewGUID(32)
              Dim active As Integer = CInt(cols(0))
              Dim description As String = cols(1)
              Dim intUsername As String = cols(3)
              Dim intPassword As String = cols(4)
              Dim CostUnit As String = cols(5)
              ' Credentials are stored only after the account itself was saved, and countStored
              ' counts accounts, not credentials.
              If Queries2.Accounts.Save(accountGUID, schemeGUID, groupGUID, active, description, AutoprovConsts.Polls.Undefined, intUsername, intPassword, pcInfo, CostUnit, True, 0, True) Then
                countStored += 1
                Dim credIndex As Integer = -1
                ' Credential columns run from index 6 to the smaller of 16 and the row's last
                ' column. credIndex advances for every column, so a column without exactly four
                ' "|" parts is skipped but its index slot stays unused.
                For i As Integer = Array.IndexOf(Split(_importAccountFormat, ";"), "account0") To Math.Min(nrOfStrSplits - 1, cols.Length - 1)
                  credIndex += 1
                  Dim credSplit() As String = Split(cols(i), "|")
                  If credSplit.Length = 4 Then
                    Queries2.Accounts.SaveCredentials(HelpersObnorelPublic.Common.NewGUID(32), accountGUID, credIndex, credSplit(0), credSplit(1), credSplit(2), credSplit(3))
                  End If
                Next
              End If
            End If
          End If
        End If
      Next
      ' The dialog gets code 3 and the success flag when no row failed, otherwise 0. Leading
      ' "<br>" strings are stripped so the message does not start with blank lines.
      Dim resultCode As Integer = CInt(IIf(errors.Length = 0, 3, 0))
      If countStored > 0 Then
        errors.Append("<br><br>")
        errors.AppendFormat(_t_accountsImportedFormat, countStored)
      End If
      Dim errorsString As String = errors.ToString()
      Do While errorsString > "" AndAlso errorsString.StartsWith("<br>")
        errorsString = errorsString.Remove(0, "<br>".Length())
      Loop
      Notification.DialogBox.ShowDialogBox(errorsString, errors.Length = 0, resultCode)
      HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(AutoprovSharedLibs.Enums.Services.ServiceType.Autoprov)
      rGrid.Rebind()
    End If
  End Sub

  ''' <summary>
  ''' Deletes the grid's selected accounts for the group encoded in the button's ID. Nothing is
  ''' removed when no row is selected. The application data is reloaded and a notice shown only when
  ''' the removal reports success, and the grid is rebound in every case.
  ''' </summary>
  Protected Sub _btn_DeleteAccounts_Click(sender As Object, e As ImageClickEventArgs) Handles _btn_DeleteAccounts.Click
    Dim guid As String = DirectCast(sender, ImageButton).ID.Substring(_btn_DeleteAccounts_idPrefix.Length)
    Dim accounts As New ArrayList
    For Each gr As GridItem In rGrid.SelectedItems
      accounts.Add(HelpersObnorelTelerik.RadGrid.GetKeyValue(gr, _i_GUID))
    Next
    If accounts.Count > 0 Then
      If Queries2.Accounts.RemoveAccounts_FromGroup(guid, accounts) Then
        HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(AutoprovSharedLibs.Enums.Services.ServiceType.Autoprov)
        Notification.DialogBox.ShowDialogBox(_a_accountsRemoved, True, 3)
      End If
    End If
    rGrid.Rebind()
  End Sub


#End Region
End Class
