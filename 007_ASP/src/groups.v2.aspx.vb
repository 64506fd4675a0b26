#Region " IMPORTS "
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports System.Drawing
Imports HelpersObnorelTelerik.RadGrid
Imports HelpersAutoprov.XLicense
Imports HelpersObnorelPublic
Imports AutoprovLibs.v2.Structures
Imports System.Text
Imports HelpersAutoprov
Imports Helpers


#End Region

''' <summary>
''' Serves a page that lists the account groups of one scheme in a Telerik RadGrid and lets the user
''' edit, toggle, duplicate, delete, export and import them. The scheme GUID comes from the query
''' string on the first load and is kept in a hidden field for every later postback. Start-up runs
''' once through _initPage, which both the grid's Init and the page's Init call; it loads session
''' variables, rights, the license and the localized texts. The grid events then build the columns,
''' bind groups and their child accounts, and route row commands through rGrid_ItemCommand. Account
''' import is a separate postback from a jQuery UI dialog, which receives the target group GUID from
''' client script.
''' </summary>
Public Class editor_phone_params_groups_v2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " CONTROLS "
    Protected WithEvents hid_SchemeGUID As HiddenField
    Protected WithEvents hid_AccountImportGroupGUID As HiddenField
    Protected WithEvents rGrid As RadGrid
    Protected WithEvents upl_import As FileUpload
    Protected WithEvents cBox_removeExisting As CheckBox
    Protected WithEvents btn_import As ImageButton
    Protected WithEvents lbl_ImportAccountsInfo As Label
    Protected WithEvents tbl_import As HtmlControls.HtmlTable
    Protected WithEvents div_import As HtmlControls.HtmlGenericControl
#End Region

#Region " PRIVATE / PROTECTED VARS "
    ''' <summary>
    ''' Session state for this request; it is read in _initPage and written back to the session in
    ''' Page_Unload.
    ''' </summary>
    Protected vars As SessionVars
    Protected WithEvents _rAjaxManager As RadAjaxManager
    Protected WithEvents _rAjaxLoadPanel As RadAjaxLoadingPanel
    Protected WithEvents _rAjaxLoadPanelSmall As RadAjaxLoadingPanel
    Private _hid_AjaxRequestArgs As HiddenField
    Private _rWinManager As RadWindowManager
    ''' <summary>
    ''' Guards _initPage: the grid's Init event fires before the page's Init, so both call it and
    ''' only the first call does the work.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    Private _license As Lic
    Private _rightShowGroups As Boolean = False
    Private _rightEditGroups As Boolean = False
    Private _rightEditGroupsParams As Boolean = False
    Private _rightShowGroupsParams As Boolean = False
    ''' <summary>
    ''' Column definitions for the group table, filled in rGrid_Init and reused by
    ''' rGrid_ColumnCreated; their order is the order of the grid columns.
    ''' </summary>
    Private _gridColsGRO As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
    Private Const _dataMemberGroups As String = "Groups"
    Private Const _dataMemberPolls As String = "Polls"
    ''' <summary>
    ''' Each COMMAND_ constant is a column unique name and, for button columns, also the command
    ''' name that rGrid_ItemCommand matches on.
    ''' </summary>
    Private Const _c_Edit As String = "COMMAND_Edit"
    Private Const _c_Accounts As String = "COMMAND_Accounts"
    Private Const _c_copyGUID As String = "COMMAND_CopyGUID"
    Private Const _c_DeleteGroup As String = "COMMAND_DeleteGroup"
    Private Const _c_DuplicateGroup As String = "COMMAND_DuplicateGroup"
    Private Const _c_SetIsActive As String = "COMMAND_SetIsActive"
    Private Const _c_ImportAccounts As String = "COMMAND_ImportAccounts"
    Private Const _c_ExportAccounts As String = "COMMAND_ExportAccounts"
    Private Const _c_PollReloadGroup As String = "COMMAND_PollReloadGroup"
    Private Const _c_SendMessageGroup As String = "COMMAND_SendMessageGroup"
    ''' <summary>
    ''' These names are data key fields of the master table view, read back through GetKeyValue and
    ''' DataKeyValues.
    ''' </summary>
    Private Const _i_GUID As String = "GUID"
    Private Const _i_Deleted As String = "Deleted"
    Private Const _i_Active As String = "Active"
    Private Const _i_boolPriorPoll As String = "boolPriorPoll"
    Private Const _i_PollIndex As String = "pollIndex"
    Private Const _i_description As String = "description"
    Private Const _i_params As String = "params"
    Private Const _i_GroupGUID As String = "GroupGUID"
    ''' <summary>
    ''' Field layout of one import line; with the trailing ";" Split gives 17 elements, so the
    ''' import code computes fmatLength as 17 and finds "account0" at index 6.
    ''' </summary>
    Private Const _importAccountFormat As String = "active;description;pcInfo;intUsername;intPassword;costUnit;account0;account1;account2;account3;account4;account5;account6;account7;account8;account9;"
    Private _t_addNewG As String
    Private _t_editG As String
    Private _t_accounts As String
    Private _t_setActivatedG As String
    Private _t_setDesactivatedG As String
    Private _t_deleteG As String
    Private _t_duplicateG As String
    Private _a_duplicateG As String
    Private _t_restoreG As String
    Private _t_removeG As String
    Private _a_deleteG As String
    Private _a_removeG As String
    Private _a_dataSavedG As String
    Private _t_noRecordsG As String
    Private _t_exportAccounts As String
    Private _t_pollReloadGroup As String
    Private _a_pollReloadGroup As String
    Private _t_import As String
    Private _t_sendMessageGroup As String
    Private _t_accountsImportedFormat As String
    Private _h_active As String
    Private _h_description As String
    Private _h_priorPoll As String
    Private _h_pollIndex As String
    Private _h_params As String
    Private _t_removeAccounts As String
    Private _a_removeAccounts As String
    Private _a_accountsRemoved As String
    Private _t_confirmOK As String
    Private _t_confirmCancel As String
    Private _t_openWindowTitleAccount As String
    Private _a_pollReloadGroupSent As String
#End Region

    ''' <summary>
    ''' Loads the per-request state needed by both the grid setup and the page; it must run before
    ''' rGrid_Init reads vars or the translated strings.
    ''' </summary>
    Protected Sub _initPage()
        If _pageInitialized Then Exit Sub
        _pageInitialized = True
        vars = Me.Session("SessionVariables")
        ' Without a session agent the request is redirected to the error page, so the code below
        ' it does not run for anonymous sessions.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then
            Response.Redirect("../../editor/builder/error.aspx?is_popup_window=true")
        End If
        ' The four rights set the grid's edit features, the visibility of the params editor and
        ' the server-side guard on import.
        With vars.agent
            _rightShowGroups = PageRights.HasRight(vars.agent, PageRights.UserRights.Groups_ShowGroups)
            _rightEditGroups = PageRights.HasRight(vars.agent, PageRights.UserRights.Groups_EditGroups)
            _rightShowGroupsParams = PageRights.HasRight(vars.agent, PageRights.UserRights.Groups_ShowGroupsParams)
            _rightEditGroupsParams = PageRights.HasRight(vars.agent, PageRights.UserRights.Groups_EditGroupsParams)
            PageRights.HasPageRights(vars.agent, _rightShowGroups, _rightEditGroups, "You are not allowed to see this page!")
        End With
        ' The license object is taken from application state, which is shared by every session.
        _license = CType(Me.Application("AppVarName_License"), Lic)
        LoadLabels()
    End Sub

#Region " PAGE EVENTS "
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        _initPage()
    End Sub

    ''' <summary>
    ''' Ajax settings and client scripts are registered on every request, postbacks included,
    ''' because registrations do not persist between requests.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadAjax()
        If Not Me.IsPostBack Then
            ' The scheme id is read only on the first load; later postbacks take it from the
            ' hidden field, so a changed query string has no effect until a fresh GET.
            hid_SchemeGUID.Value = Me.Request.QueryString("sid")
            LoadObjects()
        End If
        ' Turns div_import into a jQuery UI dialog 600 pixels wide; importAccounts in LoadJS opens
        ' it.
        HelpersObnorelPublic.jQueryUI.RegisterDialogControl(div_import.ClientID, Form.ClientID, _t_import, 600, "")
        LoadJS()
        Helpers.RadWindow.RegisterShowMessageEditor(False)
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        ' Puts any changes made to vars during this request back into the session.
        If Not vars Is Nothing Then Me.Session("SessionVariables") = vars
    End Sub
#End Region

#Region " PAGE FUNCTIONS "
    ''' <summary>
    ''' Takes the shared Ajax manager, loading panels and argument field from the master page, so
    ''' this page only works inside a master that defines those IDs.
    ''' </summary>
    Private Sub LoadAjax()
        _rAjaxManager = CType(Master.FindControl("rAjaxManager"), RadAjaxManager)
        _rAjaxLoadPanel = CType(Master.FindControl("rAjaxLoadPanel"), RadAjaxLoadingPanel)
        _rAjaxLoadPanelSmall = CType(Master.FindControl("rAjaxLoadPanelSmall"), RadAjaxLoadingPanel)
        _hid_AjaxRequestArgs = CType(Master.FindControl("hid_AjaxRequestArgs"), HiddenField)

        ' Grid postbacks run through Ajax and update only the grid, with the large loading panel
        ' shown.
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, _rAjaxLoadPanel)
        _rAjaxManager.ClientEvents.OnRequestStart = "rAjaxManager_OnRequestStart"
        Dim js As New System.Text.StringBuilder
        ' The client hook turns Ajax off for any request whose event target contains the export
        ' command name, so the CSV file can be sent back as a normal full-page response.
        js.Append("function rAjaxManager_OnRequestStart(ajaxManager, eventArgs) {")
        js.AppendFormat("   if (eventArgs.get_eventTarget().indexOf('{0}') >= 0)", _c_ExportAccounts)
        js.Append("             eventArgs.set_enableAjax(false);")
        js.Append("}")
        HelpersObnorelPublic.Scripts.RegisterClientScriptBlock(js.ToString, "")
    End Sub

    ''' <summary>
    ''' Fills the label, header and confirmation fields from the resource set for the session
    ''' language; rGrid_Init and the data-bound code depend on these values being set first.
    ''' </summary>
    Private Sub LoadLabels()
        Dim res As System.Resources.ResourceManager = Resources.GetResourceManager(vars.Language)
        Dim _sectionKey As String = "editor_builder_phone_params_accounts"
        Dim extensionsKey As String = ""
        Dim _gridTitle As String = Resources.GetString(res, _sectionKey, extensionsKey, 1, False)
        Dim _gridSubTitle As String = Resources.GetString(res, _sectionKey, extensionsKey, 2, False)

        ' Sets the shared grid texts (add, edit, duplicate, delete, restore, remove, activate,
        ' saved, no records) through the ByRef arguments.
        Resources.SetGridStrings(res, _gridTitle, _t_addNewG, _t_editG, _t_duplicateG, _a_duplicateG, _t_deleteG, _a_deleteG, _t_restoreG, _t_removeG, _a_removeG, _t_setActivatedG, _t_setDesactivatedG, _a_dataSavedG, _t_noRecordsG)

        Resources.GetControlString(res, _sectionKey, extensionsKey, True, cBox_removeExisting)

        _t_confirmOK = Resources.GetGeneralString(res, Resources.GeneralStrings.ConfirmOK, "", False)
        _t_confirmCancel = Resources.GetGeneralString(res, Resources.GeneralStrings.ConfirmCancel, "", False)

        _t_openWindowTitleAccount = Resources.GetString(res, _sectionKey, extensionsKey, 3, True)

        _h_active = Resources.GetString(res, _sectionKey, extensionsKey, 11, True)
        _h_description = Resources.GetString(res, _sectionKey, extensionsKey, 12, True)
        _h_priorPoll = Resources.GetString(res, _sectionKey, extensionsKey, 13, True)
        _h_pollIndex = Resources.GetString(res, _sectionKey, extensionsKey, 14, True)
        _h_params = Resources.GetString(res, _sectionKey, extensionsKey, 15, True)

        _t_accounts = "Edit group accounts"
        _t_import = Resources.GetString(res, _sectionKey, extensionsKey, 31, False)
        _t_exportAccounts = Resources.GetString(res, _sectionKey, extensionsKey, 32, False)
        _t_pollReloadGroup = Resources.GetString(res, _sectionKey, extensionsKey, 33, False)
        _a_pollReloadGroup = Resources.GetString(res, _sectionKey, extensionsKey, 34, True)
        _t_sendMessageGroup = Resources.GetString(res, _sectionKey, extensionsKey, 37, False)
        _t_accountsImportedFormat = Resources.GetString(res, _sectionKey, extensionsKey, 39, True)
        _t_removeAccounts = Resources.GetString(res, _sectionKey, extensionsKey, 40, False)
        _a_removeAccounts = Resources.GetString(res, _sectionKey, extensionsKey, 41, True)
        _a_accountsRemoved = Resources.GetString(res, _sectionKey, extensionsKey, 42, True)
        _a_pollReloadGroupSent = Resources.GetString(res, _sectionKey, extensionsKey, 51, True)

        ' Builds the HTML help shown inside the import dialog; it describes the same layout that
        ' btn_import_Click parses and the export writes.
        Dim sb As New System.Text.StringBuilder
        With sb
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
            .Append("1;Peter Sample;;testuser;testpwd;;Sample|4382||3773")
            .Append("<br>")
            .Append("1;Merry Goodwill;0|;testuser2;testpwd2;;Marry01|324501||112301;Marry02|324502||112302;Marry03|324503||112303")
            .Append("<br>")
            .Append("1;Laura Example;1|PC-8378;;;;Laura|2454||2455")
            .Append("<br><br>")
            ' Rows 1 and 2 match because a PC-Info of type 0 (Disabled) is reduced to an empty
            ' string during import, just like an empty field.
            .Append("The rows 1 and 2 show the same result for the value PC-INFO.")
        End With
        lbl_ImportAccountsInfo.Text = sb.ToString
    End Sub

    ''' <summary>
    ''' Runs only on the first load; the style and attributes persist through view state on later
    ''' postbacks.
    ''' </summary>
    Private Sub LoadObjects()
        tbl_import.Style.Add("font-size", "75%")
        upl_import.Attributes.Add("size", "40")
        btn_import.ImageUrl = Consts.URLs.Images.Icons.x32.import
        ' The client click returns false when no file is chosen, so the import postback is sent
        ' only when the upload box has a value.
        btn_import.OnClientClick = String.Format("return $('#{0}').val().length>0", upl_import.ClientID)
    End Sub

    ''' <summary>
    ''' Registers the page's client functions: the clipboard hook for the GUID buttons,
    ''' importAccounts, which stores the group GUID and opens the dialog, and refreshGrid.
    ''' </summary>
    Private Sub LoadJS()
        Dim js As New StringBuilder
        Dim nL As String = Environment.NewLine
        js.Append(nL & "$(function(){")
        ' Any element with class "clipboard" copies its data-clipboard-text value; dataBoundGroup
        ' creates these buttons with the group GUID.
        js.Append(nL & "    var clipboard = new Clipboard('.clipboard');")
        js.Append(nL & "    clipboard.on('success', function(e){")
        js.Append(nL & "        akDialogShow('GUID ""<b><i>{0}</i></b>"" copied successfuly to clipboard'.format(e.text), true, 3);")
        js.Append(nL & "    });")
        ' Stops the default action so clicking the copy button does not submit the form.
        js.Append(nL & "    $('.clipboard').click(function(e){ e.preventDefault() });")
        js.Append(nL & "});")
        js.Append(nL & "function importAccounts(groupId){")
        ' The group GUID goes into a server hidden field so btn_import_Click knows which group
        ' receives the imported accounts.
        js.AppendFormat(nL & "  $('#{0}').val(groupId);", hid_AccountImportGroupGUID.ClientID)
        js.AppendFormat(nL & "  $('#{0}').dialog('open');", div_import.ClientID)
        js.Append(nL & "}")
        ' With no argument it sends "Rebind" to the Ajax manager; with any argument it sends
        ' "RebindAndNavigate".
        js.Append(nL & "function refreshGrid(arg) {")
        js.Append(nL & "    if (!arg) {")
        js.AppendFormat(nL & "  $find('{0}').ajaxRequest('Rebind');", _rAjaxManager.ClientID)
        js.Append(nL & "    } else {")
        js.AppendFormat(nL & "  $find('{0}').ajaxRequest('RebindAndNavigate');", _rAjaxManager.ClientID)
        js.Append(nL & "    }")
        js.Append(nL & "}")
        HelpersObnorelPublic.Scripts.RegisterBlockHeader(js.ToString, "")
    End Sub
#End Region

#Region " RADGRID - EVENTS "
    ''' <summary>
    ''' Configures the grid and declares its columns; _initPage is called here because this event
    ''' runs before Page_Init, and vars and the labels are needed now.
    ''' </summary>
    Protected Sub rGrid_Init(ByVal sender As Object, ByVal e As EventArgs) Handles rGrid.Init
        _initPage()

        SetGeneralSettings(rGrid, True, "Default", 0, 0)
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()
        ImgFolder = Consts.URLs.Images.FolderPath
        ImgURLEdit = "ico16_edit.png"
        ImgURLUpdate = "ico16_update.png"
        ImgURLCancel = "ico16_cancel.png"

        With rGrid
            .AllowPaging = True
            .PagerStyle.Position = GridPagerPosition.TopAndBottom
            .PagerStyle.Mode = GridPagerMode.NextPrevAndNumeric
            .AllowMultiRowSelection = True
            .SelectedItemStyle.ForeColor = Color.Gray
            With .ClientSettings
                .AllowExpandCollapse = True
                .Selecting.AllowRowSelect = True
                .Selecting.UseClientSelectColumnOnly = False
                .Selecting.EnableDragToSelectRows = False
            End With

            With .MasterTableView
                ' These keys let later handlers read the GUID, deleted, active, prior-poll and
                ' poll-index values of a row without a database call.
                .DataKeyNames = New String() {_i_GUID, _i_Deleted, _i_Active, _i_boolPriorPoll, _i_PollIndex}
                .DataMember = _dataMemberGroups
                ' The "add new" command row appears only for users with the edit-groups right.
                .CommandItemDisplay = IIf(_rightEditGroups, GridCommandItemDisplay.Top, GridCommandItemDisplay.None)
                .EditFormSettings.ColumnNumber = 3
                .EditMode = GridEditMode.InPlace
                ' Child account tables are bound on the server when a group row is expanded,
                ' through rGrid_DetailTableDataBind.
                .HierarchyLoadMode = GridChildLoadMode.ServerBind
                ' Page size comes from the session settings.
                .PageSize = vars.sys_recordsetCountGroups
            End With
        End With

        ' Edit, active, duplicate and delete columns are shown only with the edit right; the other
        ' columns are always shown.
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_Edit, _rightEditGroups, 1, GridButtonColumnType.ImageButton, _t_editG))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_Accounts, True, "", 16, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_SetIsActive, _rightEditGroups, _h_active, 1, GridButtonColumnType.ImageButton, _t_setActivatedG, "", ""))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_copyGUID, True, "", 1, HorizontalAlign.NotSet, HorizontalAlign.Center))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_description, True, _h_description, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_boolPriorPoll, True, _h_priorPoll, 1))
        ' The poll index column is a dropdown filled from the "Polls" table of the data set, with
        ' "value" as the stored value and "name" as the text.
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_PollIndex, True, _h_pollIndex, 1, _dataMemberPolls, "value", "name", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_PollReloadGroup, True, "", 1, GridButtonColumnType.ImageButton, _t_pollReloadGroup, _a_pollReloadGroup, "ico16_reload.png"))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_SendMessageGroup, True, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_params, True, _h_params, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_ImportAccounts, True, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_ExportAccounts, True, "", 1, GridButtonColumnType.ImageButton, _t_exportAccounts, "", "ico16_export.png"))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_DuplicateGroup, _rightEditGroups, "", 1, GridButtonColumnType.ImageButton, _t_duplicateG, _a_duplicateG, "ico16_duplicate.png"))
        _gridColsGRO.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_DeleteGroup, _rightEditGroups, "", 1, GridButtonColumnType.ImageButton, _t_deleteG, _a_deleteG, "ico16_delete.png"))
        ' Builds the master table's columns from the list above.
        RenderTableView(rGrid.MasterTableView, _gridColsGRO)
    End Sub

    ''' <summary>
    ''' Called by the grid whenever it needs data, such as on first bind, paging and Rebind; it
    ''' returns the data set whose "Groups" member the master view binds.
    ''' </summary>
    Protected Sub rGrid_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        Dim dsData As DataSet = Queries2.Groups.getGroups(hid_SchemeGUID.Value, False, False, Nothing, vars.filterAccounts)
        rGrid.DataSource = dsData
    End Sub

    Private Sub rGrid_DetailTableDataBind(ByVal sender As Object, ByVal e As GridDetailTableDataBindEventArgs) Handles rGrid.DetailTableDataBind
        Dim groupGUID As String = GetKeyValue(e.DetailTableView.ParentItem, _i_GUID)
        ' Child rows are the accounts of the parent row's group, read from its GUID data key and
        ' filtered by the session account filter.
        e.DetailTableView.DataSource = Queries2.Accounts.getAccounts(hid_SchemeGUID.Value, groupGUID, True, False, "", vars.filterAccounts)
    End Sub

    ''' <summary>
    ''' Registers each group row's poll-reload button with the Ajax manager so its postback shows
    ''' the small loading panel; an exception on any row is caught so the loop goes on to the next
    ''' row.
    ''' </summary>
    Protected Sub rGrid_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles rGrid.PreRender
        For Each dItem As GridDataItem In rGrid.Items
            Try
                Dim ibPollReload As ImageButton = Nothing
                If CType(dItem.OwnerTableView, GridTableView).DataMember = _dataMemberGroups Then
                    ibPollReload = dItem(_c_PollReloadGroup).Controls(0)
                End If
                _rAjaxManager.AjaxSettings.AddAjaxSetting(ibPollReload, ibPollReload, _rAjaxLoadPanelSmall)
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Applies the column settings from _gridColsGRO only to columns of the group table, not to
    ''' those of the child account tables.
    ''' </summary>
    Protected Sub rGrid_ColumnCreated(ByVal sender As Object, ByVal e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        If CType(e.OwnerTableView, GridTableView).DataMember = _dataMemberGroups Then
            RenderColumnCreated(_gridColsGRO, e.OwnerTableView.Columns, True)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request, postbacks included, so the checkbox added here exists again when
    ''' rGridSave reads its posted state.
    ''' </summary>
    Protected Sub rGrid_ItemCreated(ByVal sender As Object, ByVal e As GridItemEventArgs) Handles rGrid.ItemCreated
        If TypeOf (e.Item) Is GridCommandItem Then
            RenderCommandRow(e.Item, _t_addNewG, "", "ico32_add.png")
        ElseIf TypeOf (e.Item) Is GridDataItem Then
            With CType(e.Item, GridDataItem)
                If .IsInEditMode Then
                    Dim _isActive As Boolean = True
                    ' An insert row has ItemIndex -1 and no data key, so new groups start as
                    ' active; existing rows take their stored active flag.
                    If .ItemIndex > -1 Then _isActive = GetKeyValue(e.Item, _i_Active)
                    Dim _cBoxActive As New CheckBox
                    _cBoxActive.Checked = _isActive
                    ' The checkbox goes into the active column cell, where rGridSave looks for it
                    ' by type.
                    .Item(_c_SetIsActive).Controls.Add(_cBoxActive)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Only group rows get the extra rendering; account rows in child tables are left as the grid
    ''' binds them.
    ''' </summary>
    Protected Sub rGrid_ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf (e.Item) Is GridDataItem Then
            With CType(e.Item, GridDataItem)
                If CType(.OwnerTableView, GridTableView).DataMember = _dataMemberGroups Then dataBoundGroup(CType(e.Item, GridDataItem))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Dispatches all grid commands; any branch that sets _rebindGrid leads to the rebind, the
    ''' application data reload and the "saved" dialog at the end.
    ''' </summary>
    Protected Sub rGrid_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs) Handles rGrid.ItemCommand
        Dim _schemeGUID As String = hid_SchemeGUID.Value
        Dim _groupGUID As String = ""
        Dim _accountGUID As String = ""
        Dim _rebindGrid As Boolean = False
        Dim _dataMember As String = CType(e.Item.OwnerTableView, GridTableView).DataMember
        Dim _tbl As AutoprovConsts.dbTables
        Dim _val As String = ""

        ' Only existing group rows carry a GUID; for the insert row _groupGUID stays empty, which
        ' makes rGridSave create a new GUID.
        If e.Item.ItemIndex > -1 AndAlso _dataMember = _dataMemberGroups Then
            _groupGUID = GetKeyValue(e.Item, _i_GUID)
            _tbl = AutoprovConsts.dbTables.dbTable_accountsGroups_params
            _val = _groupGUID
        End If

        Select Case e.CommandName
            Case RadGrid.InitInsertCommandName
                ' Clearing the edit indexes closes any row being edited before the insert row
                ' opens.
                CType(e.Item.OwnerTableView, GridTableView).OwnerGrid.EditIndexes.Clear()
            Case _c_Edit
                ' Starting an edit cancels a pending insert, so one editor is open at a time.
                e.Item.OwnerTableView.IsItemInserted = False
            Case RadGrid.PerformInsertCommandName, RadGrid.UpdateCommandName
                If _dataMember = _dataMemberGroups Then
                    Dim errorsGrp As New ArrayList
                    rGridSave(_groupGUID, CType(e.Item, GridDataItem), errorsGrp)
                    ' The grid is rebound only when no errors were collected; otherwise the edit
                    ' stays open (e.Canceled) and the errors are shown joined by line breaks.
                    _rebindGrid = errorsGrp.Count = 0
                    If errorsGrp.Count > 0 Then
                        e.Canceled = True
                        Notification.DialogBox.ShowDialogBox(HelpersObnorelPublic.Common.ArrayToString(errorsGrp, "<br>"), False, DialogBoxType.None)
                    End If
                End If
            Case _c_Accounts
                ' Navigates to the accounts page of this group in the same window.
                Response.Redirect(String.Format("../../editor/phone_params/accounts.v2.aspx?sid={0}&gid={1}", _schemeGUID, _groupGUID))
            Case _c_SetIsActive
                Dim _state As Integer = GetKeyValue(e.Item, _i_Active)
                ' Toggles the flag: 0 becomes 1 and 1 becomes 0, and the new value is written to
                ' the active column of the group params table.
                _state = (_state + 1) Mod 2
                _rebindGrid = Queries2.Common.SetSingleValue(_tbl, _val, "active", _state)
            Case _c_PollReloadGroup
                ' The scheme is loaded only for its poll timer, which goes with the reload
                ' request; the empty third argument leaves out any single account.
                Dim scheme As AutoprovLibs.v2.Structures.DB.Scheme = AutoprovLibs.v2.Queries.Scheme.GetScheme(_schemeGUID, False, False)
                AutoprovLibs.v2.Queries.PollReload.SetReloadPoll(_schemeGUID, _groupGUID, "", scheme.pollTimer)
                Notification.DialogBox.ShowDialogBox(_a_pollReloadGroupSent, True, DialogBoxType.Success)
            Case _c_ExportAccounts
                ' Writes one line per account in the import layout, so the file can be imported
                ' again.
                Dim sb As New StringBuilder
                Dim dsAcc As DataSet = Queries2.Accounts.getAcounts(_groupGUID)
                For Each rAcc As DataRow In dsAcc.Tables(0).Rows
                    If sb.Length > 0 Then sb.Append(Environment.NewLine)
                    Dim acc As New StringBuilder
                    ' Credentials of the current account are taken from the second table and
                    ' sorted by index; for two credentials the tail of the line becomes
                    ' "A|a|b|c;B|d|e|f".
                    For Each rCred As DataRow In dsAcc.Tables(1).Select(String.Format("AccountGUID='{0}'", rAcc(_i_GUID)), "CredentialsIndex ASC")
                        If acc.Length > 0 Then acc.Append(";")
                        acc.AppendFormat("{0}|{1}|{2}|{3}", New String() {rCred.Item("DisplayName"), rCred.Item("Username"), rCred.Item("AuthUsername"), rCred.Item("Password")})
                    Next
                    ' The first six fields follow the import format, and the joined credentials
                    ' make up the rest of the line.
                    Dim s() As String = {rAcc.Item("active"), rAcc.Item(_i_description), rAcc.Item("pcInfo"), rAcc.Item("intUsername"), rAcc.Item("intPassword"), rAcc.Item("CostUnit"), acc.ToString}
                    sb.AppendFormat("{0};{1};{2};{3};{4};{5};{6}", s)
                Next
                If sb.Length > 0 Then
                    ' The file is sent only when at least one account exists; a group without
                    ' accounts produces no download and no rebind.
                    HTTP.ResponseBYTE(sb, "accounts.csv", 15, Nothing, False)
                    _rebindGrid = True
                End If
            Case _c_DuplicateGroup
                ' Duplicate and delete rebind only when the query reports success.
                _rebindGrid = Queries2.Groups.duplicateGroup(_groupGUID)
            Case _c_DeleteGroup
                _rebindGrid = Queries2.Groups.RemoveGroup(_groupGUID)
        End Select
        If _rebindGrid Then
            ' Rebinds only the table that owns the row, then reloads the cached application data
            ' and confirms the save.
            e.Item.OwnerTableView.Rebind()
            HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(15)
            Notification.DialogBox.ShowDialogBox(_a_dataSavedG, True, DialogBoxType.Success)
        End If
    End Sub

    ''' <summary>
    ''' Renders one group row; edit mode adjusts the editors, while view mode replaces cell text
    ''' with buttons, icons and client-side script links.
    ''' </summary>
    Private Sub dataBoundGroup(ByVal dItem As GridDataItem)
        With dItem
            If .IsInEditMode Then
                .Item(_c_Edit).Width = Unit.Pixel(35)
                Dim eItem As GridEditableItem = CType(dItem, GridEditableItem)
                Dim eManager As GridEditManager = CType(eItem, GridEditableItem).EditManager
                Dim groupGUID As String = ""
                Dim _description As String = ""
                ' The GUID exists only for existing rows; the insert row keeps an empty string.
                If .ItemIndex > -1 Then groupGUID = CType(.OwnerTableView.DataKeyValues(.ItemIndex), Hashtable).Item(_i_GUID)
                ' The GUID editor is hidden; the following block still gives it the GUID as
                ' read-only text.
                With CType(eManager.GetColumnEditor(_c_copyGUID), GridTextBoxColumnEditor).TextBoxControl
                    .Visible = False
                End With
                With CType(eManager.GetColumnEditor(_c_copyGUID), GridTextBoxColumnEditor).TextBoxControl
                    .Text = groupGUID
                    .ReadOnly = True
                    .Style.Add("font-size", "80%")
                    .Columns = 34
                End With
                With CType(eManager.GetColumnEditor(_i_description), GridTextBoxColumnEditor).TextBoxControl
                    .Columns = 32
                    .MaxLength = 120
                    _description = .Text
                    ' Attaches the client-side input filter to the description box.
                    Helpers.Scripts.RegisterInputFilterAJAX(.ClientID, Helpers.Scripts.InputFilterType.MinMax32)
                End With
                With CType(eManager.GetColumnEditor(_i_PollIndex), GridDropDownListColumnEditor).DropDownListControl
                End With
                With CType(eManager.GetColumnEditor(_i_params), GridTextBoxColumnEditor).TextBoxControl
                    ' Without the params-edit right the params editor is hidden and a non-breaking
                    ' space keeps the cell from collapsing.
                    If _rightEditGroupsParams Then
                        .TextMode = TextBoxMode.MultiLine
                        .Columns = 100
                        .Rows = 8
                    Else
                        .Visible = False
                        .Parent.Controls.Add(Helpers.Common.ctrl_addLiteral("&nbsp;"))
                    End If
                End With
                With CType(eManager.GetColumnEditor(_c_ImportAccounts), GridTextBoxColumnEditor).TextBoxControl
                    .Visible = False
                    .Parent.Controls.Add(Helpers.Common.ctrl_addLiteral("&nbsp;"))
                End With
                With CType(eManager.GetColumnEditor(_c_SendMessageGroup), GridTextBoxColumnEditor).TextBoxControl
                    .Visible = False
                    .Parent.Controls.Add(Helpers.Common.ctrl_addLiteral("&nbsp;"))
                End With
                ' Action buttons are removed from the row being edited, so export, reload,
                ' duplicate and delete cannot fire from an open editor.
                With eItem
                    .Item(_c_ExportAccounts).Controls.Clear()
                    .Item(_c_ExportAccounts).CssClass = ""
                    .Item(_c_PollReloadGroup).Controls.Clear()
                    .Item(_c_PollReloadGroup).CssClass = ""
                    .Item(_c_DuplicateGroup).Controls.Clear()
                    .Item(_c_DuplicateGroup).CssClass = ""
                    .Item(_c_DeleteGroup).Controls.Clear()
                    .Item(_c_DeleteGroup).CssClass = ""
                End With
            Else
                Dim groupGUID As String = GetKeyValue(dItem, _i_GUID)
                ' Draws the active toggle as an image button that posts the SetIsActive command,
                ' with the tooltip that matches the current state.
                SetActivateButton(dItem, _c_SetIsActive, _i_Active, Consts.URLs.Images.Icons.x16.true_false, _t_setActivatedG, _t_setDesactivatedG, _rAjaxManager, _rAjaxLoadPanelSmall)
                ' A plain button element with class "clipboard" is picked up by the clipboard
                ' script in LoadJS, which copies data-clipboard-text.
                Dim btnCopy As New HtmlControls.HtmlGenericControl("button")
                With btnCopy
                    .InnerHtml = _i_GUID
                    .Attributes.Add("class", "clipboard")
                    .Attributes.Add("data-clipboard-text", groupGUID)
                    .Style.Add("font-size", "80%")
                End With
                dItem(_c_copyGUID).Controls.Add(btnCopy)
                ' An empty poll index, or one equal to the name of the "None" member, is shown as
                ' a blank cell.
                If dItem(_i_PollIndex).Text = "" Or dItem(_i_PollIndex).Text = AutoprovConsts.Polls.None.ToString Then
                    dItem(_i_PollIndex).Text = "&nbsp;"
                End If
                Dim params As String = dItem(_i_params).Text
                ' Bound cell text is HTML-encoded, with "&nbsp;" for empty values; non-empty
                ' params are decoded and re-encoded as an attribute, then shown as an icon whose
                ' tooltip holds the full text.
                If params <> "" And params <> "&nbsp;" Then
                    Dim paramsTextHTML As String = "<img src=""" & Consts.URLs.Images.Icons.x16.params & """ title=""" & System.Web.HttpUtility.HtmlAttributeEncode(System.Web.HttpUtility.HtmlDecode(params)) & """>"
                    dItem(_i_params).Text = paramsTextHTML
                End If
                ' Clicking the import icon opens the import dialog for this group through
                ' importAccounts.
                Dim _scriptAccountsImport As String = String.Format("importAccounts('{0}')", JsArg(groupGUID))
                dItem(_c_ImportAccounts).Text = HTML.ImageTag(Consts.URLs.Images.Icons.x16.import, _t_import, _scriptAccountsImport, "")
                ' Arguments for showMessageEditor in order; the GUIDs and the description are
                ' escaped with JsArg because they are placed inside quoted script strings.
                Dim arg() As String = {"false", "1", JsArg(hid_SchemeGUID.Value), JsArg(groupGUID), "", JsArg(dItem.Item(_i_description).Text)}
                Dim _scriptSendMessage As String = String.Format("showMessageEditor({0}, {1}, '{2}', '{3}', '{4}', '{5}')", arg)
                dItem(_c_SendMessageGroup).Text = HTML.ImageTag(Consts.URLs.Images.Icons.x16.sendMessage, _t_sendMessageGroup, _scriptSendMessage, "")
                ' Scheme and group ids are URL-encoded inside the link and then escaped for the
                ' script string.
                Dim _scriptAccounts As String = String.Format("document.location.href='{0}'", JsArg(String.Format("../../editor/phone_params/accounts.v2.aspx?sid={0}&gid={1}", System.Web.HttpUtility.UrlEncode(hid_SchemeGUID.Value), System.Web.HttpUtility.UrlEncode(groupGUID))))
                dItem(_c_Accounts).Text = HTML.ImageTag(Consts.URLs.Images.Icons.x16.accounts, _t_accounts, _scriptAccounts, "")
            End If
        End With
    End Sub

    Private Shared Function JsArg(ByVal value As String) As String
        Return System.Web.HttpUtility.JavaScriptStringEncode(System.Web.HttpUtility.HtmlDecode(value)).Replace("\""", "\u0022")
    End Function

    ''' <summary>
    ''' Reads the edited values out of the row and saves the group; an empty groupGUID means insert
    ''' and gets a new 32-character GUID.
    ''' </summary>
    Private Sub rGridSave(ByVal groupGUID As String, ByVal gItem As GridDataItem, ByRef errors As ArrayList)
        Dim _OK As Boolean = False
        Dim _values As New Hashtable
        gItem.OwnerTableView.ExtractValuesFromItem(_values, gItem)
        If groupGUID = "" Then groupGUID = HelpersObnorelPublic.Common.NewGUID(32)
        Dim _schemeGUID As String = hid_SchemeGUID.Value
        Dim _description As String = _values(_i_description)
        ' The checkbox value becomes 1 or 0.
        Dim _boolPriorPoll As Integer = IIf(_values(_i_boolPriorPoll), 1, 0)
        Dim _pollIndex As AutoprovConsts.Polls = _values(_i_PollIndex)
        Dim _params As String = _values(_i_params)
        Dim ctrl As WebControl
        Dim _active As Integer = 0
        ' The active state comes from the checkbox that rGrid_ItemCreated added to this cell, not
        ' from the extracted values; with no checkbox it stays 0.
        For Each ctrl In gItem(_c_SetIsActive).Controls
            If TypeOf (ctrl) Is CheckBox Then
                _active = IIf(CType(ctrl, CheckBox).Checked, 1, 0)
            End If
        Next
        If _params > "" Then
            ' Removes blank lines and normalizes line endings: "a\r\n\r\nb\n" becomes "a", a
            ' newline, and "b".
            Dim elements() As String = _params.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            _params = String.Join(Environment.NewLine, elements)
        End If
        ' The save runs only when the error list given by the caller is empty.
        If errors.Count = 0 Then Queries2.Groups.Save(groupGUID, _schemeGUID, _active, _description, _boolPriorPoll, _pollIndex, _params, 0, False)
    End Sub

    ''' <summary>
    ''' Imports accounts from an uploaded text file into the group whose GUID importAccounts put
    ''' into the hidden field.
    ''' </summary>
    Protected Sub btn_import_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btn_import.Click
        ' The right is checked on the server, since the import button is rendered for every user.
        If Not _rightEditGroups Then Exit Sub
        Dim _file As String = ""
        Dim _fileCol As System.Web.HttpFileCollection = Request.Files
        If _fileCol.Count > 0 Then
            If _fileCol.Item(0).FileName > "" Then
                _file = InOut.StreamToString(_fileCol.Item(0).InputStream)
            End If
        End If
        ' An empty or missing file ends the handler without removing accounts or showing a
        ' message.
        If _file = "" Then Exit Sub

        Dim _schemeGUID As String = hid_SchemeGUID.Value
        Dim _groupGUID As String = hid_AccountImportGroupGUID.Value
        ' CRLF is first turned into LF, so files with either line ending split into the same
        ' lines.
        Dim lines() As String = Split(Replace(_file, vbCrLf, vbLf), vbLf)

        Dim fmatLength As Integer = Split(_importAccountFormat, ";").Length
        Dim sb As New StringBuilder
        Dim accCounter As Integer = 0

        ' The existing accounts are removed before any line is parsed, so they are gone even if
        ' every line fails.
        If HelpersObnorelPublic.Controls.GetCheckBoxValue(cBox_removeExisting) = 1 Then
            Queries2.Accounts.RemoveAccounts_FromGroup(_groupGUID)
        End If

        For index As Integer = 0 To lines.Length - 1
            ' Blank lines are skipped without an error.
            If lines(index) > "" Then
                Dim row() As String = Split(lines(index), ";")
                If row.Length = 0 Then
                    sb.AppendFormat("<br>Error on line {0}: No data found.", index) : Continue For
                Else
                    ' With fmatLength 17, a row needs at least 7 fields (active through account0);
                    ' "1;Name;;u;p;" has 6 and is rejected.
                    If row.Length < fmatLength - 10 Then
                        sb.AppendFormat("<br>Error on line {0}: split does not match.", index) : Continue For
                    ElseIf Not IsNumeric(row(0)) OrElse CInt(row(0)) <> 0 And CInt(row(0)) <> 1 Then
                        sb.AppendFormat("<br>Error on line {0}: ""active"" must be 1 or 0.", index) : Continue For
                    Else
                        ' PC-Info entries are split on "||", then each on "|" into type and value;
                        ' a non-numeric type or a missing "|" throws and rejects the line.
                        Dim _pcInfo As String = row(2)
                        Dim parseError As Boolean = True
                        If _pcInfo > "" Then
                            Try
                                Dim pcInfos() As String = Split(_pcInfo, "||")
                                For Each pcInfo As String In pcInfos
                                    Dim pcInfoRow() As String = Split(pcInfo, "|")
                                    Dim _type As AutoprovConsts.PcInfoTypes = CInt(pcInfoRow(0))
                                    Dim _value As String = pcInfoRow(1)
                                    ' A Disabled (type 0) entry clears the whole PC-Info, so "0|"
                                    ' imports the same as an empty field.
                                    If _type = AutoprovConsts.PcInfoTypes.Disabled Then
                                        _pcInfo = String.Empty : Exit For
                                    End If
                                Next
                            Catch ex As Exception
                                parseError = False
                                sb.AppendFormat("<br>Error on line {0}: invalid ""PC-Info"" data", index) : Continue For
                            End Try
                        End If

                        ' parseError being True means the PC-Info check passed and the account can
                        ' be saved.
                        If parseError Then
                            Dim _accountGUID As String = HelpersObnorelPublic.Common.NewGUID(32)
                            Dim _active As Integer = CInt(row(0))
                            Dim _disp As String = row(1)
                            Dim _username As String = row(3)
                            Dim _pwd As String = row(4)
                            Dim _costUnit As String = row(5)
                            ' The account is saved first with a new GUID and no poll; credentials
                            ' are stored only when this save succeeds.
                            If Queries2.Accounts.Save(_accountGUID, _schemeGUID, _groupGUID, _active, _disp, AutoprovConsts.Polls.None, _username, _pwd, _pcInfo, _costUnit, True, 0, True) Then
                                accCounter += 1
                                Dim credIndex As Integer = -1
                                ' Credential fields start at the index of "account0" (6); for a
                                ' row with 9 fields the loop runs 6 to 8, storing credential
                                ' indexes 0 to 2.
                                For schemeIndex As Integer = Array.IndexOf(Split(_importAccountFormat, ";"), "account0") To Math.Min(fmatLength - 1, row.Length - 1)
                                    credIndex += 1
                                    Dim credentials() As String = Split(row(schemeIndex), "|")
                                    ' Only fields with exactly four "|"-separated parts are saved,
                                    ' so a malformed credential is skipped without an error
                                    ' message.
                                    If credentials.Length = 4 Then
                                        Queries2.Accounts.SaveCredentials(HelpersObnorelPublic.Common.NewGUID(32), _accountGUID, credIndex, credentials(0), credentials(1), credentials(2), credentials(3))
                                    End If
                                Next
                            End If
                        End If

                    End If
                End If
            End If
        Next
        ' The dialog type is chosen before the count is added, so it is Success only when no line
        ' produced an error.
        Dim scseeded As Integer = IIf(sb.Length = 0, DialogBoxType.Success, DialogBoxType.None)
        If accCounter > 0 Then
            sb.Append("<br><br>")
            ' The imported count is appended after the errors.
            sb.AppendFormat(_t_accountsImportedFormat, accCounter)
        End If
        Dim msg As String = sb.ToString
        ' Each error starts with "<br>", so leading breaks are stripped to keep the message from
        ' beginning with blank lines.
        While msg > "" AndAlso msg.StartsWith("<br>") : msg = msg.Remove(0, "<br>".Length) : End While
        Notification.DialogBox.ShowDialogBox(msg, sb.Length = 0, scseeded)
        ' Application data is reloaded and the grid rebound even when nothing was imported, since
        ' accounts may have been removed.
        HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(15)
        rGrid.Rebind()
    End Sub

#End Region

End Class
