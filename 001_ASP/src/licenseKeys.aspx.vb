Imports Telerik.Web.UI
Imports HelpersObnorelPublic.General
Imports HelpersObnorelPublic.PageRights
Imports HelpersObnorelPublic.Enums
Imports HelpersObnorelPublic.Crypt
Imports HelpersObnorelPublic.HTML
Imports HelpersObnorelPublic.Formatting
Imports HelpersObnorelPublic.Common
Imports HelpersObnorelPublic.Controls
Imports HelpersObnorelTelerik.RadGrid
Imports HelpersObnorelTelerik.Style
Imports HelpersObnorelPublic.Resources
Imports AutoprovConsts
Imports AutoprovLibs.v2.Structures.Licensing
Imports AutoprovLibs.v1.JugglerLicenser
Imports System.Text
Imports System.Web
Imports Helpers
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Drawing

Partial Class editor_licensing_licenseKeys
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shows license keys in a three-level grid: keys, the phone IDs under each key, and the
    ''' registration logs under each phone ID. The grid also has a filter bar, inline toggle buttons
    ''' and a pop-up calendar for the valid-until date. rGrid_Init runs first and calls _initPage,
    ''' which loads session state, license, rights, texts and client script before the columns are
    ''' built from them. NeedDataSource fixes pFilter and fetches one page with a virtual item
    ''' count, then ItemDataBound rewrites cells and highlights filter matches. Commands write one
    ''' database value and rebind, and expanded key rows are kept in a hidden field across
    ''' postbacks.
    ''' </summary>
    Protected vars As SessionVars
    ''' <summary>
    ''' Makes the body of _initPage run at most once per page instance, so the session, rights,
    ''' texts and script are loaded a single time per request.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    Private _rAjaxManager As RadAjaxManager
    Private _rAjaxLoadPanel As RadAjaxLoadingPanel
    Private _rAjaxLoadPanelSmall As RadAjaxLoadingPanel
    ''' <summary>
    ''' Each of the two rights flags needs both the license's Licensing.Enabled and the agent's
    ''' right, and the edit flag is handed to the command columns built in rGrid_Init.
    ''' </summary>
    Private _rightShow As Boolean = False
    Private _rightEdit As Boolean = False
    Private _license As HelpersAutoprov.XLicense.Lic
    ''' <summary>
    ''' Column definitions for the key level, the phone ID level and the log level, in that order.
    ''' rGrid_Init fills them, and rGrid_ColumnCreated reads them again by matching each table's
    ''' DataMember.
    ''' </summary>
    Private _gridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
    Private _gridColsP As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
    Private _gridColsL As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
    ''' <summary>
    ''' These data member names are passed to GetLicenseKeys and also pick the grid level in
    ''' ColumnCreated and ItemDataBound, so each one must match a table name in the returned data.
    ''' </summary>
    Private Const _dmLicenseKeys As String = "LicenseKeys"
    Private Const _dmPhoneIDs As String = "PhoneIDs"
    Private Const _dmLogs As String = "Logs"
    Private Const _dmSchemes As String = "Schemes"
    ''' <summary>
    ''' Each command constant serves as a column unique name, as the cell key in dItem(...), and as
    ''' the CommandName that rGrid_ItemCommand dispatches on.
    ''' </summary>
    Private Const _c_edit As String = "COMMAND_Edit"
    Private Const _c_setIsActive As String = "COMMAND_SETISACTIVE"
    Private Const _c_setBilling As String = "COMMAND_SETBILLING"
    Private Const _c_RegUnreg As String = "COMMAND_REG_UNREG"
    Private Const _c_delete As String = "COMMAND_DELETE"
    Private Const _c_showErrorLogs As String = "SHOW_ERROR_LOGS"
    'License Keys
    Private Const _i_GUID As String = "GUID"
    ''' <summary>
    ''' Field names are used as data key names, as column unique names and as GetKeyValue keys, so
    ''' one constant ties all three together.
    ''' </summary>
    Private Const _i_isActive As String = "IsActive"
    Private Const _i_isTestKey As String = "IsTestKey"
    Private Const _i_billing As String = "Billing"
    Private Const _i_deleted As String = "Deleted"
    Private Const _i_schemeGUID As String = "SchemeGUID"
    Private Const _i_customerNumber As String = "CustomerNumber"
    Private Const _i_invoiceNumber As String = "InvoiceNumber"
    Private Const _i_licenseDate As String = "LicenseDate"
    Private Const _i_licenseKey As String = "LicenseKey"
    Private Const _i_licenseCounter As String = "LicenseCounter"
    Private Const _i_factor As String = "Factor"
    Private Const _i_createdDate As String = "CreatedDate"
    Private Const _i_validUntil As String = "ValidUntil"
    'Phone ID
    Private Const _i_phoneId As String = "PhoneId"
    Private Const _i_phoneIdMD5 As String = "PhoneIdMD5"
    Private Const _i_phoneStatusIcon As String = "PhoneStatusIcon"
    Private Const _i_phoneStatus As String = "PhoneStatus"
    Private Const _i_reason As String = "Reason"
    'LICENSE ERROR LOGS
    Private Const _i_softwareVersion As String = "SoftwareVersion"
    Private Const _i_localIP As String = "LocalIP"
    Private Const _i_winUser As String = "WinUser"
    Private Const pDefaultPageSize As Integer = 20
    ''' <summary>
    ''' pFilter starts as Nothing on every request. ResetFilterValues sets it on initial load or
    ''' clear, SetFilter sets it from the filter button, paging or NeedDataSource, and
    ''' rGridItemDataBound reads it for highlighting, so it must be set before any row binds.
    ''' </summary>
    Private pFilter As Filter
    'TEXTS
    Private _t_pageTitle As String
    Private _t_addNew As String
    Private _t_edit As String
    Private _t_showErrorLogs As String
    Private _t_setActivated As String
    Private _t_setDesactivated As String
    Private _t_setBilling As String
    Private _t_setNotBilling As String
    Private _t_delete As String
    Private _t_duplicate As String
    Private _a_duplicate As String
    Private _t_restore As String
    Private _t_remove As String
    Private _a_delete As String
    Private _a_remove As String
    Private _a_dataSaved As String
    Private _t_noRecords As String

    Private _h_SchemeGUID As String
    Private _h_isActive As String
    Private _h_billing As String
    Private _h_customerNumber As String
    Private _h_invoiceNumber As String
    Private _h_licenseDate As String
    Private _h_validUntil As String
    Private _h_licenseKey As String
    Private _h_licenseCounter As String
    Private _h_createdDate As String
    Private _h_phoneId As String
    Private _h_phoneIdMD5 As String
    Private _h_phoneStatus As String
    Private _h_reason As String
    Private _h_softwareVersion As String
    Private _h_localIP As String
    Private _h_winUser As String
    Private _t_unregister As String
    Private _a_unregister As String
    Private _t_registerPhone As String
    Private _t_unregisterPhone As String
    Private pt_all As String
    Private pt_notTrials As String
    Private pt_onlyTrials As String
    Private pt_notDeleted As String
    Private pt_onlyDeleted As String
    ''' <summary>
    ''' CSS class that marks the valid-until calendar icons; the script from LoadJS binds its click
    ''' handler to this class, so the server markup and the script must use the same value.
    ''' </summary>
    Private Const _css_EditValidUntil As String = "css_edit_valid_until"
    ''' <summary>
    ''' Set in _initPage from the license customer GUID and the agent type, and passed as the second
    ''' argument of the edit column in rGrid_Init.
    ''' </summary>
    Private _IsWwwMyProvisioningSuperAdmin As Boolean = False

    ''' <summary>
    ''' Loads what the rest of the page depends on: session variables, license, rights, texts, page
    ''' title, client script and the AJAX controls of the master page. With one argument,
    ''' Response.Redirect ends the request, so an agent without a GUID never reaches the rights
    ''' checks.
    ''' </summary>
    Private Sub _initPage()
        If _pageInitialized = False Then
            _pageInitialized = True
            vars = CType(Session("SessionVariables"), SessionVars)
            If vars Is Nothing OrElse vars.agent.GUID = "" Then
                Response.Redirect("../../editor/builder/error.aspx")
            End If
            _license = CType(Application.Item("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
            With vars.agent
                ' Both operands of And are evaluated, so HasRight is called even when licensing is
                ' disabled.
                _rightShow = _license.Licensing.Enabled And (HasRight(vars.agent, 121) = True)
                _rightEdit = _license.Licensing.Enabled And (HasRight(vars.agent, 122) = True)
                HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
                _IsWwwMyProvisioningSuperAdmin = HelpersAutoprov.Common.IsMelvaRexSuperAdmin(_license.customerGUID, .AgentType)
            End With
            ' LoadLabels has to come before SetPageTitle and LoadJS, because both use texts it
            ' fills (_t_pageTitle, _t_edit, _t_showErrorLogs). It also comes before the column
            ' setup in rGrid_Init, which uses the header texts.
            LoadLabels()
            Helpers.Common.SetPageTitle(_t_pageTitle)
            LoadJS()
            ' Control Init runs before the page's Load, so these fields are already set when
            ' LoadAjax and the row button setup use them.
            _rAjaxManager = Master.FindControl("rAjaxManager")
            _rAjaxLoadPanel = Master.FindControl("rAjaxLoadPanel")
            _rAjaxLoadPanelSmall = Master.FindControl("rAjaxLoadPanelSmall")
        End If
    End Sub

    ''' <summary>
    ''' On the first request it fills the filter dropdowns. On a postback it collects the GUIDs of
    ''' expanded key rows into hid_gridExpands as a list such as "A;B;", so rGrid_PreRender can
    ''' expand the same rows again after a rebind.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadAjax()
        If Not IsPostBack Then
            LoadObjects()
        Else
            Dim sb As New StringBuilder
            For Each dItem As GridDataItem In rGrid.MasterTableView.Items
                If dItem.Expanded Then sb.AppendFormat("{0};", GetKeyValue(dItem, _i_GUID))
            Next
            hid_gridExpands.Value = sb.ToString
        End If
    End Sub

    ''' <summary>
    ''' Writes the session variables back to the session when the page unloads, whenever they were
    ''' loaded.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If Not vars Is Nothing Then
            Session.Item("SessionVariables") = vars
        End If
    End Sub

    ''' <summary>
    ''' Added on every load, first request and postbacks alike. The grid updates itself, and the
    ''' calendar and both filter buttons update the grid behind the large loading panel. The filter
    ''' buttons also refresh the filter div with no panel. Async postbacks may run for 60 seconds.
    ''' </summary>
    Private Sub LoadAjax()
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rCal_ValidUntil, rGrid, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_FilterSet, rGrid, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_FilterClear, rGrid, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_FilterSet, div_filter, Nothing)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_FilterClear, div_filter, Nothing)
        CType(Master.FindControl("sm"), ScriptManager).AsyncPostBackTimeout = 60
    End Sub

    ''' <summary>
    ''' Texts come from the resource entry for this page by numeric index. Index 1 gives the key for
    ''' the shared grid texts that SetGridStrings fills. The register and unregister texts are fixed
    ''' English strings, and GetControlString sets the captions of the filter controls.
    ''' </summary>
    Private Sub LoadLabels()
        Dim gridKey, key As String
        Dim rm As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
        key = "editor_builder_licensing_licenseKeys"
        Dim prefix As String = ""
        gridKey = GetString(rm, key, prefix, 1, False)
        SetGridStrings(rm, gridKey, _t_addNew, _t_edit, _t_duplicate, _a_duplicate, _t_delete, _a_delete, _t_restore, _t_remove, _a_remove, _t_setActivated, _t_setDesactivated, _a_dataSaved, _t_noRecords)
        _t_pageTitle = GetString(rm, key, prefix, 2, True)
        _t_showErrorLogs = GetString(rm, key, prefix, 5, False)
        'Filter
        pt_all = GetString(rm, key, prefix, 6, False)
        pt_notTrials = GetString(rm, key, prefix, 7, False)
        pt_onlyTrials = GetString(rm, key, prefix, 8, False)
        pt_notDeleted = GetString(rm, key, prefix, 9, False)
        pt_onlyDeleted = GetString(rm, key, prefix, 10, False)
        'GRID
        'License Keys
        _h_isActive = GetString(rm, key, prefix, 11, True)
        _h_SchemeGUID = GetString(rm, key, prefix, 12, True)
        _h_customerNumber = GetString(rm, key, prefix, 13, True)
        _h_invoiceNumber = GetString(rm, key, prefix, 14, True)
        _h_licenseCounter = GetString(rm, key, prefix, 15, True)
        _h_licenseDate = GetString(rm, key, prefix, 16, True)
        _h_licenseKey = GetString(rm, key, prefix, 17, True)
        _h_validUntil = GetString(rm, key, prefix, 18, True)
        _h_createdDate = GetString(rm, key, prefix, 19, True)
        'Phone ID
        _h_phoneId = GetString(rm, key, prefix, 20, True)
        _h_phoneIdMD5 = GetString(rm, key, prefix, 21, True)
        _h_phoneStatus = GetString(rm, key, prefix, 22, True)
        _h_reason = GetString(rm, key, prefix, 25, True)
        'LICENSE ERROR LOGS
        _h_softwareVersion = GetString(rm, key, prefix, 26, True)
        _h_localIP = GetString(rm, key, prefix, 27, True)
        _h_winUser = GetString(rm, key, prefix, 28, True)
        _t_unregister = GetString(rm, key, prefix, 31, False)
        _a_unregister = GetString(rm, key, prefix, 32, False)
        _h_billing = GetString(rm, key, prefix, 51, False)
        _t_setBilling = GetString(rm, key, prefix, 52, False)
        _t_setNotBilling = GetString(rm, key, prefix, 53, False)
        _t_registerPhone = "Register phone"
        _t_unregisterPhone = "Unregister phone"

        GetControlString(rm, key, prefix, True, btn_FilterSet)
        GetControlString(rm, key, prefix, True, btn_FilterClear)
        GetControlString(rm, key, prefix, True, lbl_FilterSchemes)
        GetControlString(rm, key, prefix, True, lbl_FilterCustomerNumber)
        GetControlString(rm, key, prefix, True, lbl_FilterInvoiceNumber)
        GetControlString(rm, key, prefix, True, lbl_FilterLicenseKey)
        GetControlString(rm, key, prefix, True, lbl_FilterPhoneID)
        GetControlString(rm, key, prefix, True, lbl_FilterTrialKeys)
        GetControlString(rm, key, prefix, True, lbl_FilterDeleted)
    End Sub

    ''' <summary>
    ''' Runs only on the first request; later requests keep the dropdown items through view state.
    ''' The scheme list gets whether the agent is a Superadmin or SchemeSuperadmin, plus the agent's
    ''' schemes. Non-brand schemes come first, then a separator with an empty value and the brands,
    ''' and finally a blank first entry.
    ''' </summary>
    Private Sub LoadObjects()
        btn_FilterSet.ImageUrl = Consts.URLs.Images.Icons.x16.filter
        btn_FilterClear.ImageUrl = Consts.URLs.Images.Icons.x16.filter_
        Dim dt As DataTable = Queries2.Schemes.getSchemesList(vars.agent.AgentType = AgentType.SchemeSuperadmin Or vars.agent.AgentType = AgentType.Superadmin, vars.agent.Schemes)
        Dim row As DataRow
        For Each row In dt.Select("IsBrand=0")
            dd_FilterSchemes.Items.Add(New ListItem(row("Description"), row.Item(_i_GUID)))
        Next
        If dt.Select("IsBrand=1").Length > 0 Then
            dd_FilterSchemes.Items.Add(New ListItem(" ----- Brands ----- ", ""))
            For Each row In dt.Select("IsBrand=1")
                dd_FilterSchemes.Items.Add(New ListItem(row("Description"), row.Item(_i_GUID)))
            Next
        End If
        ' Inserted last so it lands at index 0, which ResetFilterValues selects; its empty value
        ' matches the separator and the value the clear script writes.
        dd_FilterSchemes.Items.Insert(0, New ListItem("", ""))
        tBox_FilterCustomerNumber.Columns = 16
        tBox_FilterInvoiceNumber.Columns = 16
        tBox_FilterLicenseKey.Columns = 20
        tBox_FilterPhoneID.Columns = 24
        With dd_FilterTrialKeys
            ' The value -1 means all; the other values are the integer forms of the enums that
            ' SetFilter casts them back to.
            .Items.Add(New ListItem(pt_all, -1))
            .Items.Add(New ListItem(pt_notTrials, CInt(Filter.ShowTrials.ShowNotTrials)))
            .Items.Add(New ListItem(pt_onlyTrials, CInt(Filter.ShowTrials.ShowOnlyTrials)))
        End With
        With dd_FilterDeleted
            .Items.Add(New ListItem(pt_all, -1))
            .Items.Add(New ListItem(pt_notDeleted, 0))
            .Items.Add(New ListItem(pt_onlyDeleted, 1))
        End With
    End Sub

    ''' <summary>
    ''' Builds the page's client script. The stats and logs-poll divs open windows, a mouseup
    ''' outside the date picker hides it, and the clear button empties the scheme and text filters
    ''' on the client before its postback. Clicking a calendar icon stores the row GUID, places the
    ''' picker under the icon and selects that row's date.
    ''' </summary>
    Private Sub LoadJS()
        Dim sbJS As New StringBuilder
        Dim n As String = Environment.NewLine
        Dim editHidden As String = CType(Master.FindControl("hid_AjaxRequestArgs"), HiddenField).ClientID
        sbJS.Append(n & "$(function(){")
        sbJS.AppendFormat(n & "  $('#{0}').click(function(){{ radWin_Open('{1}', '', 1600, 900, null) }});", div_stats.ClientID, "../../editor/licensing/licenseStats.aspx")
        sbJS.AppendFormat(n & "  $('#{0}').click(function(){{ radWin_Open('{1}', '', 1600, 900, null) }});", div_logs_poll.ClientID, "../../editor/licensing/logsPoll.aspx")
        sbJS.Append(n & "        $(document).mouseup(function(e){")
        sbJS.AppendFormat(n & "      var div_datePicker = $('#{0}');", div_datePicker.ClientID)
        sbJS.Append(n & "            if (div_datePicker.has(e.target).length == 0) {")
        sbJS.Append(n & "                div_datePicker.hide();")
        sbJS.Append(n & "            }")
        sbJS.Append(n & "        });")
        ' Only the scheme dropdown and the four text boxes are emptied here; the trial and deleted
        ' dropdowns are reset on the server by ResetFilterValues.
        sbJS.AppendFormat(n & "  $('#{0}').click(function(){{", btn_FilterClear.ClientID)
        sbJS.AppendFormat(n & "      $('#{0}').val('');", dd_FilterSchemes.ClientID)
        sbJS.AppendFormat(n & "      $('#{0}').val('');", tBox_FilterCustomerNumber.ClientID)
        sbJS.AppendFormat(n & "      $('#{0}').val('');", tBox_FilterInvoiceNumber.ClientID)
        sbJS.AppendFormat(n & "      $('#{0}').val('');", tBox_FilterLicenseKey.ClientID)
        sbJS.AppendFormat(n & "      $('#{0}').val('');", tBox_FilterPhoneID.ClientID)
        sbJS.Append(n & "        });")
        sbJS.AppendFormat(n & "  $('.{0}')", _css_EditValidUntil)
        sbJS.Append(n & "        .css({'padding-right':'1px', 'cursor':'hand', 'vertical-align':'middle'})")
        sbJS.Append(n & "        .click(function() {")
        ' The row GUID goes into hid_guid so that rCal_ValidUntil_SelectionChanged knows which key
        ' to update. The dates come from the attributes that rGridItemDataBound writes on each
        ' icon.
        sbJS.AppendFormat(n & "      $('#{0}').val($(this).attr('guid'))", hid_guid.ClientID)
        sbJS.AppendFormat(n & "      $('#{0}').css({{", div_datePicker.ClientID)
        sbJS.Append(n & "                'top':$(this).position().top + $(this).height(),")
        sbJS.Append(n & "                'left':$(this).position().left,")
        sbJS.Append(n & "                'position':'absolute'")
        sbJS.Append(n & "            }).show();")
        sbJS.Append(n & "            var validDate = new Date($(this).attr('validYear'), $(this).attr('validMonth'), $(this).attr('validDay'));")
        sbJS.Append(n & "            var licenseDate = new Date($(this).attr('licenseYear'), $(this).attr('licenseMonth'), $(this).attr('licenseDay'));")
        sbJS.Append(n & "            var validTriplet = [validDate.getFullYear(), validDate.getMonth(), validDate.getDate()];")
        sbJS.Append(n & "            var licenseTripletMin = [licenseDate.getFullYear(), licenseDate.getMonth(), licenseDate.getDate()];")
        sbJS.Append(n & "            var licenseTripletMax = [licenseDate.getFullYear(), licenseDate.getMonth() + 1, licenseDate.getDate()];")
        sbJS.AppendFormat(n & "      var rCal_ValidUntil = $find('{0}');", rCal_ValidUntil.ClientID)
        ' Autopostback is switched off before selectDates, so showing the row's current date does
        ' not post back. rCal_ValidUntil_OnDateClick switches it back on, so the user's own click
        ' posts the new date.
        sbJS.Append(n & "            rCal_ValidUntil.set_autoPostBack(false);")
        sbJS.Append(n & "            rCal_ValidUntil.selectDates([validTriplet]) ;")
        sbJS.Append(n & "        });")
        sbJS.Append(n & "});")
        sbJS.Append(n & "function rCal_ValidUntil_OnDateClick(sender, eventArgs) {")
        sbJS.Append(n & "        sender.set_autoPostBack(true);")
        sbJS.AppendFormat(n & "  $('#{0}').hide();", div_datePicker.ClientID)
        sbJS.Append(n & "}")
        sbJS.Append(n & "function editLicenseKey(guid){")
        ' Before the edit window opens, the grid's UniqueID is written into the master page's
        ' hidden AJAX argument field.
        sbJS.AppendFormat(n & "$('#{0}').val('{1}');", editHidden, rGrid.UniqueID)
        sbJS.AppendFormat(n & "radWin_Open('{0}'+guid, '{1}', 720, null, $('#{2}'));", "../../editor/licensing/licenseKey.aspx?guid=", _t_edit, rGrid.ClientID)
        sbJS.Append(n & "}")
        sbJS.Append(n & "function showErrorLogs(key, formatedKey){")
        ' The raw key goes into the query string of the logs window, and the formatted key is
        ' added to its title.
        sbJS.AppendFormat(n & "radWin_Open('{0}'+key, '{1} '+formatedKey, 880, null, $('#{2}'));", "../../editor/licensing/licenseErrorLogs.aspx?key=", _t_showErrorLogs, rGrid.ClientID)
        sbJS.Append(n & "}")
        ' Registered through ScriptManager under a fixed key, so the block is added once per page,
        ' including on async postbacks.
        ScriptManager.RegisterClientScriptBlock(Me.Page, Me.Page.GetType(), "js_editor_licensing_license_keys", sbJS.ToString, True)
    End Sub

    ''' <summary>
    ''' Builds pFilter from the raw posted form values, looked up by UniqueID, plus the given page.
    ''' The trial and deleted values are the dropdown values (-1, or an enum integer) converted with
    ''' CInt. Callers pass page 0 when the filter or the page size changes, and the new page
    ''' otherwise.
    ''' </summary>
    Private Sub SetFilter(ByVal pageIndex As Integer, ByVal pageSize As Integer)
        Dim pSchemeGUID As String = Request.Form(Me.dd_FilterSchemes.UniqueID)
        Dim pCustomerNumber As String = Request.Form(Me.tBox_FilterCustomerNumber.UniqueID)
        Dim pInvoiceNumber As String = Request.Form(Me.tBox_FilterInvoiceNumber.UniqueID)
        Dim pLicenseKey As String = Request.Form(Me.tBox_FilterLicenseKey.UniqueID)
        Dim pPhoneID As String = Request.Form(Me.tBox_FilterPhoneID.UniqueID)
        Dim pTrialKey As Filter.ShowTrials = CInt(Request.Form(Me.dd_FilterTrialKeys.UniqueID))
        Dim pDeleted As Filter.ShowDeleted = CInt(Request.Form(Me.dd_FilterDeleted.UniqueID))
        Me.pFilter = New Filter With {
            .SchemeGUID = pSchemeGUID,
            .CustomerNumber = pCustomerNumber,
            .InvoiceNumber = pInvoiceNumber,
            .LicenseKey = pLicenseKey,
            .PhoneID = pPhoneID,
            .TrialKeys = pTrialKey,
            .Deleted = pDeleted,
            .PageIndex = pageIndex,
            .PageSize = pageSize
        }
    End Sub

    ''' <summary>
    ''' Restores the default filter, built from the grid page size alone, and sets the controls to
    ''' match. The defaults are no scheme, empty text filters, non-trial keys only and non-deleted
    ''' keys only, not the "all" entries.
    ''' </summary>
    Private Sub ResetFilterValues()
        pFilter = New Filter(rGrid.MasterTableView.PageSize)
        dd_FilterSchemes.SelectedIndex = 0
        tBox_FilterCustomerNumber.Text = ""
        tBox_FilterInvoiceNumber.Text = ""
        tBox_FilterLicenseKey.Text = ""
        tBox_FilterPhoneID.Text = ""
        SetSelectedItem(dd_FilterTrialKeys, Filter.ShowTrials.ShowNotTrials)
        SetSelectedItem(dd_FilterDeleted, Filter.ShowDeleted.ShowOnlyNotDeleted)
    End Sub

    ''' <summary>
    ''' Autopostback starts off on the server; the client script turns it on only for a real date
    ''' click.
    ''' </summary>
    Protected Sub rCal_ValidUntil_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles rCal_ValidUntil.Init
        With rCal_ValidUntil
            .Skin = "Default"
            .RenderMode = RenderMode.Lightweight
            .AutoPostBack = False
            .EnableMultiSelect = False
            .ClientEvents.OnDateClick = "rCal_ValidUntil_OnDateClick"
        End With
    End Sub

    ''' <summary>
    ''' Calls _initPage first, because the column definitions need the rights flags and header
    ''' texts. Then it builds the key level with custom paging, the phone ID level and the log
    ''' level. It renders each level from its column list and links the phone IDs to keys by
    ''' LicenseKey and the logs to phone IDs by PhoneId.
    ''' </summary>
    Protected Sub rGrid_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles rGrid.Init
        _initPage()
        SetGeneralSettings(rGrid, True, "Default", 0, 0)
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()
        HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
        HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
        HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"
        'MASTER GRID - COLUMNS
        With rGrid.MasterTableView
            ' Every field read with GetKeyValue on a key row must be listed here, such as Deleted,
            ' LicenseDate and ValidUntil in rGridItemDataBound, or the lookup has no value.
            .DataKeyNames = New String() {_i_GUID, _i_isActive, _i_billing, _i_isTestKey, _i_deleted, _i_licenseKey, _i_licenseDate, _i_validUntil}
            .DataMember = _dmLicenseKeys
            .AllowPaging = True
            ' With custom paging, the data source holds one page only, and the pager's total comes
            ' from VirtualItemCount, which rGrid_NeedDataSource sets.
            .AllowCustomPaging = True
            .PageSize = 20
            .PagerStyle.Mode = GridPagerMode.NextPrevAndNumeric
            .PagerStyle.Position = GridPagerPosition.Top
            ' Client load mode sends the detail rows with the page, so rows expand and collapse in
            ' the browser without a postback.
            .HierarchyLoadMode = GridChildLoadMode.Client
        End With
        With _gridCols
            ' Command columns receive _rightEdit or _IsWwwMyProvisioningSuperAdmin as their second
            ' argument, the position where plain data columns pass True.
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_setIsActive, _rightEdit, _h_isActive, 0, GridButtonColumnType.ImageButton, _t_setActivated, "", ""))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_edit, _IsWwwMyProvisioningSuperAdmin, "", 16, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_showErrorLogs, True, "", 16, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_licenseKey, True, _h_licenseKey, 160, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_setBilling, _rightEdit, _h_billing, 0, GridButtonColumnType.ImageButton, _t_setBilling, "", ""))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_customerNumber, True, _h_customerNumber, 80, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_invoiceNumber, True, _h_invoiceNumber, 80, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_licenseCounter, True, _h_licenseCounter, 60, HorizontalAlign.Center, HorizontalAlign.Center))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_factor, True, "", 40, HorizontalAlign.NotSet, HorizontalAlign.Center))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_licenseDate, True, _h_licenseDate, 80, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_validUntil, True, _h_validUntil, 80, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            ' The scheme column uses the Schemes table as a lookup from GUID to Description.
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_schemeGUID, True, _h_SchemeGUID, 0, _dmSchemes, _i_GUID, "Description", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_deleted, True, "", 50, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        End With

        'DETAIL GRID 1 - PHONE IDs
        Dim GridTableView1 As New GridTableView(rGrid)
        rGrid.MasterTableView.DetailTables.Add(GridTableView1)
        With GridTableView1
            .DataMember = _dmPhoneIDs
            ' GUID is the phone row's own key and is what rGrid_ItemCommand uses for the register
            ' toggle and the delete. LicenseKey is needed for the parent relation and the sync
            ' call.
            .DataKeyNames = New String() {_i_GUID, _i_phoneId, _i_phoneStatus, _i_licenseKey}
            .Width = Unit.Percentage(75)
            .HierarchyLoadMode = GridChildLoadMode.Client
        End With
        'DETAIL GRID 1 - COLUMNS
        With _gridColsP
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_GUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_licenseKey, False, _h_licenseKey, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_createdDate, True, _h_createdDate, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phoneId, True, _h_phoneId, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phoneIdMD5, True, _h_phoneIdMD5, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_softwareVersion, True, _h_softwareVersion, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_localIP, True, _h_localIP, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_winUser, True, _h_winUser, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phoneStatusIcon, True, "", 16, HorizontalAlign.Right, HorizontalAlign.Right))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phoneStatus, True, _h_phoneStatus, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_RegUnreg, _rightEdit, "", 0, GridButtonColumnType.ImageButton, _t_registerPhone, "", ""))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_delete, _rightEdit, "", 0, GridButtonColumnType.ImageButton, _t_delete, _a_delete, "ico16_delete.png"))
        End With

        'DETAIL GRID 2 - LEVEL 3
        Dim GridTableView2 As New GridTableView(rGrid)
        GridTableView1.DetailTables.Add(GridTableView2)
        With GridTableView2
            .DataMember = _dmLogs
            ' The log level has no GUID key, and none of its columns issue commands.
            .DataKeyNames = New String() {_i_phoneId, _i_phoneStatus, _i_reason}
            .Width = Unit.Percentage(100)
        End With
        'DETAIL GRID 2 - COLUMNS
        With _gridColsL
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phoneId, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_createdDate, True, _h_createdDate, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phoneStatus, True, _h_phoneStatus, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_reason, True, _h_reason, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        End With
        'RENDER grids with _gridCols, _gridColsP, _gridColsL
        RenderTableView(rGrid.MasterTableView, _gridCols)
        RenderTableView(GridTableView1, _gridColsP)
        RenderTableView(GridTableView2, _gridColsL)

        'LINK MASTER/DETAIL GRIDS 1
        Dim RelationFields1 As New GridRelationFields
        With RelationFields1
            .MasterKeyField = _i_licenseKey
            .DetailKeyField = _i_licenseKey
        End With
        GridTableView1.ParentTableRelation.Add(RelationFields1)
        'LINK MASTER/DETAIL GRIDS 2
        Dim RelationFields2 As New GridRelationFields
        With RelationFields2
            .MasterKeyField = _i_phoneId
            .DetailKeyField = _i_phoneId
        End With
        GridTableView2.ParentTableRelation.Add(RelationFields2)
    End Sub

    ''' <summary>
    ''' On initial load the default filter applies. Otherwise a pFilter already set in this request
    ''' by the filter button or a paging handler is kept. If there is none, one is built from the
    ''' posted form at the current page. GetLicenseKeys receives VirtualItemCount, and the value it
    ''' holds after the call becomes the pager total.
    ''' </summary>
    Protected Sub rGrid_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        Dim VirtualItemCount As Integer = 0
        If e.RebindReason = GridRebindReason.InitialLoad Then
            ResetFilterValues()
        ElseIf pFilter Is Nothing Then
            SetFilter(rGrid.MasterTableView.CurrentPageIndex, rGrid.MasterTableView.PageSize)
        End If
        rGrid.DataSource = Queries2.Licensing.GetLicenseKeys(VirtualItemCount, _dmLicenseKeys, _dmPhoneIDs, _dmLogs, _dmSchemes, Me.pFilter)
        rGrid.MasterTableView.VirtualItemCount = VirtualItemCount
    End Sub

    ''' <summary>
    ''' Expands again the key rows saved by Page_Load. For "A;B;" Split gives "A", "B" and "", and
    ''' the empty last entry is skipped. GUIDs not on the current page find no item and are ignored.
    ''' </summary>
    Protected Sub rGrid_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles rGrid.PreRender
        For Each strGUID As String In Split(hid_gridExpands.Value, ";")
            If strGUID > "" Then
                Dim dItem As GridDataItem = rGrid.MasterTableView.FindItemByKeyValue(_i_GUID, strGUID)
                If dItem IsNot Nothing Then dItem.Expanded = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks the column list by DataMember. On the key level, only the listed columns are made
    ''' non-groupable. On the phone ID and log levels, every column is.
    ''' </summary>
    Protected Sub rGrid_ColumnCreated(ByVal sender As Object, ByVal e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        If CType(e.OwnerTableView, GridTableView).DataMember = _dmLicenseKeys Then
            RenderColumnCreated(_gridCols, e.OwnerTableView.Columns, True)
            e.OwnerTableView.Columns.FindByUniqueNameSafe(_c_setIsActive).Groupable = False
            e.OwnerTableView.Columns.FindByUniqueNameSafe(_c_setBilling).Groupable = False
            e.OwnerTableView.Columns.FindByUniqueNameSafe(_i_licenseKey).Groupable = False
            e.OwnerTableView.Columns.FindByUniqueNameSafe(_i_licenseCounter).Groupable = False
            e.OwnerTableView.Columns.FindByUniqueNameSafe(_i_licenseDate).Groupable = False
            e.OwnerTableView.Columns.FindByUniqueNameSafe(_i_validUntil).Groupable = False
            Return
        End If
        If CType(e.OwnerTableView, GridTableView).DataMember = _dmPhoneIDs Then
            RenderColumnCreated(_gridColsP, e.OwnerTableView.Columns, True)
            For Each c As Telerik.Web.UI.GridColumn In e.OwnerTableView.Columns : c.Groupable = False : Next
        ElseIf CType(e.OwnerTableView, GridTableView).DataMember = _dmLogs Then
            RenderColumnCreated(_gridColsL, e.OwnerTableView.Columns, True)
            For Each c As Telerik.Web.UI.GridColumn In e.OwnerTableView.Columns : c.Groupable = False : Next
        End If
    End Sub

    ''' <summary>
    ''' Rows in edit mode keep their editors and are not reformatted.
    ''' </summary>
    Protected Sub rGrid_ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            Dim dItem As GridDataItem = CType(e.Item, GridDataItem)
            If dItem.IsInEditMode Then Exit Sub
            rGridItemDataBound(dItem)
        End If
    End Sub

    ''' <summary>
    ''' Takes the GUID of the clicked row from its own table's data keys; on a phone row this is the
    ''' phone row's GUID. Items with index -1 leave it empty. The toggles compute (value + 1) Mod 2,
    ''' so 0 gives 1 and 1 gives 0. The whole grid is rebound only when the write reports success.
    ''' </summary>
    Protected Sub rGrid_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs) Handles rGrid.ItemCommand
        Dim licenseKey As String
        Dim pSearch As Boolean = False
        Dim GUIDLicense As String = ""
        If Not e.Item Is Nothing Then
            If e.Item.ItemIndex > -1 Then
                GUIDLicense = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)(_i_GUID), String)
            End If
        End If
        Select Case e.CommandName
            Case _c_edit
                e.Item.OwnerTableView.IsItemInserted = False
            Case _c_setIsActive
                Dim isActive As Integer = (GetKeyValue(e.Item, _i_isActive) + 1) Mod 2
                pSearch = Queries2.Common.SetSingleValue(dbTables.LicenseKeys, GUIDLicense, _i_isActive, isActive)
            Case _c_setBilling
                Dim billing As Integer = (GetKeyValue(e.Item, _i_billing) + 1) Mod 2
                pSearch = Queries2.Common.SetSingleValue(dbTables.LicenseKeys, GUIDLicense, _i_billing, billing)
            Case _c_RegUnreg
                Dim phoneStatus As Integer = CInt(GetKeyValue(e.Item, _i_phoneStatus))
                ' Registered becomes Unregistered, and any other status becomes Registered.
                If phoneStatus = PhoneActivationStatus.Registered Then
                    phoneStatus = PhoneActivationStatus.Unregistered
                Else
                    phoneStatus = PhoneActivationStatus.Registered
                End If
                pSearch = Queries2.Common.SetSingleValue(dbTables.LicensePhoneIDs, GUIDLicense, _i_phoneStatus, phoneStatus)
            Case _c_delete
                ' After the phone row is deleted, its phone ID and license key are read from the
                ' data keys and passed to the sync call. The read uses the same item index, so it
                ' must happen before any rebind.
                If Queries2.Common.DELETE_FROM_TABLE("editor_licensing_licenseKeys.rGrid_ItemCommand()", dbTables.LicensePhoneIDs, GUIDLicense, _i_GUID) Then
                    Dim phoneId As String = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)(_i_phoneId), String)
                    licenseKey = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)(_i_licenseKey), String)
                    HelpersAutoprov.Queries.Sync.SetLicensePhoneIdDelete(GUIDLicense, licenseKey, phoneId)
                    pSearch = True
                End If
        End Select
        If pSearch Then
            CType(e.Item.OwnerTableView, GridTableView).OwnerGrid.Rebind()
        End If
    End Sub

#Region "GRID ROW DATA BOUND"

    ''' <summary>
    ''' Rewrites the cells of one bound row, chosen by level. Key rows get toggle buttons, edit and
    ''' log links, a zero-padded counter, a formatted key, a factor label, a valid-until calendar
    ''' icon and filter highlighting. Phone rows get a hash, a status name, an icon and a register
    ''' button. Log rows get status and reason names and a status color.
    ''' </summary>
    Private Sub rGridItemDataBound(ByVal dItem As GridDataItem)
        If CType(dItem.OwnerTableView, GridTableView).DataMember = _dmLicenseKeys Then
            Dim guid, licenseKey As String
            guid = GetKeyValue(dItem, _i_GUID)
            Dim deleted As String = GetKeyValue(dItem, _i_deleted)
            licenseKey = GetKeyValue(dItem, _i_licenseKey)
            ' Deleted keys show fixed images with a not-allowed cursor instead of working toggles,
            ' and the edit image has no click script. The deleted cell shows the constant text in
            ' bold red.
            If deleted = 1 Then
                Dim lic, bil As String
                lic = GetKeyValue(dItem, _i_isActive) : bil = GetKeyValue(dItem, _i_billing)
                Dim img_License As String = IIf(lic = 1, Consts.URLs.Images.Icons.x16.true, Consts.URLs.Images.Icons.x16.false)
                Dim img_Billing As String = IIf(bil = 1, Consts.URLs.Images.Icons.x16.billing_true, Consts.URLs.Images.Icons.x16.billing_false)
                dItem.CssClass = "rgRow rgRowDeleted"
                dItem(_i_deleted).Text = _i_deleted : dItem(_i_deleted).ForeColor = Color.IndianRed : dItem(_i_deleted).Font.Bold = True
                dItem(_c_setIsActive).Text = ImageTag(img_License, _t_setActivated, "", "")
                dItem(_c_setIsActive).Style.Add("cursor", "not-allowed")
                dItem(_c_setBilling).Text = ImageTag(img_Billing, _t_setBilling, "", "")
                dItem(_c_setBilling).Style.Add("cursor", "not-allowed")
                dItem(_c_edit).Text = ImageTag(Consts.URLs.Images.Icons.x16.edit, _t_edit, "", "")
                dItem(_c_edit).Style.Add("cursor", "not-allowed")
            Else
                dItem(_i_deleted).Text = "&nbsp;"
                SetActivateButton(dItem, _c_setIsActive, _i_isActive, Consts.URLs.Images.Icons.x16.true_false, _t_setActivated, _t_setDesactivated, _rAjaxManager, _rAjaxLoadPanelSmall)
                SetActivateButton(dItem, _c_setBilling, _i_billing, Consts.URLs.Images.Icons.x16.billing_true_false, _t_setBilling, _t_setNotBilling, _rAjaxManager, _rAjaxLoadPanelSmall)
                dItem(_c_edit).Text = ImageTag(Consts.URLs.Images.Icons.x16.edit, _t_edit, String.Format("return editLicenseKey('{0}')", guid), "")
            End If
            ' The "00" format pads the counter to two digits, so 3 shows as "03" and 12 stays
            ' "12".
            dItem(_i_licenseCounter).Text = Format(CInt(dItem(_i_licenseCounter).Text), "00")
            ' Spaces in the scheme name become non-breaking, so the name stays on one line.
            dItem(_i_schemeGUID).Text = Replace(dItem(_i_schemeGUID).Text, " ", "&nbsp;")
            Dim customerNumber As String = dItem(_i_customerNumber).Text
            Dim invoiceNumber As String = dItem(_i_invoiceNumber).Text
            Dim licenseKeyFormated As String = AutoprovLibs.v1.JugglerLicenser.Formating.FormatCode(licenseKey)
            dItem(_i_licenseKey).Text = licenseKeyFormated
            'HIGHLIGHTED FILTERED RESULT
            If pFilter.CustomerNumber > "" Then dItem(_i_customerNumber).Text = Replace(customerNumber, pFilter.CustomerNumber, String.Format("<span class=""{0}"">{1}</span>", "filterResultCuNr", pFilter.CustomerNumber))
            If pFilter.InvoiceNumber > "" Then dItem(_i_invoiceNumber).Text = Replace(invoiceNumber, pFilter.InvoiceNumber, String.Format("<span class=""{0}"">{1}</span>", "filterResultInvNr", pFilter.InvoiceNumber))
            If pFilter.LicenseKey > "" Then dItem(_i_licenseKey).Text = Replace(licenseKeyFormated, pFilter.LicenseKey.ToUpper, String.Format("<span class=""{0}"">{1}</span>", "filterResultLicenseKey", pFilter.LicenseKey.ToUpper))
            Dim factor As Double = dItem(_i_factor).Text
            ' The factor is shown as "(x…)" using FormatDouble with 2 as its second argument.
            If IsNumeric(factor) Then
                Dim factorDouble As Double = StringToDouble(factor)
                dItem(_i_factor).Text = String.Format("(x{0})", FormatDouble(factorDouble, 2))
            End If
            Dim validDate As Date = CType(GetKeyValue(dItem, _i_validUntil), Date)
            ' A valid-until year of 1899 is shown as an infinity sign with no calendar icon, so
            ' that date cannot be edited from the grid.
            If validDate.Year = 1899 Then
                dItem(_i_validUntil).Text = "&infin;" 'INFINITY
            Else
                Dim licenseDate As Date = CType(GetKeyValue(dItem, _i_licenseDate), Date)
                Dim sb As New StringBuilder
                sb.Append("<img")
                sb.AppendFormat(" src=""{0}""", Consts.URLs.Images.Icons.x12.calendar)
                sb.AppendFormat(" alt=""{0}""", _t_edit)
                sb.AppendFormat(" title=""{0}""", _t_edit)
                sb.AppendFormat(" class=""{0}""", _css_EditValidUntil)
                ' The guid and the year, month and day attributes are read by the click script
                ' from LoadJS, and the class must be _css_EditValidUntil for that handler to
                ' attach.
                sb.AppendFormat(" guid=""{0}""", guid)
                sb.AppendFormat(" validYear=""{0}""", validDate.Year)
                sb.AppendFormat(" validMonth=""{0}""", validDate.Month)
                sb.AppendFormat(" validDay=""{0}""", validDate.Day)
                sb.AppendFormat(" licenseYear=""{0}""", licenseDate.Year)
                sb.AppendFormat(" licenseMonth=""{0}""", licenseDate.Month)
                sb.AppendFormat(" licenseDay=""{0}""", licenseDate.Day)
                sb.AppendFormat(" />{0}", HelpersObnorelPublic.Formatting.FormatDate(validDate, vars.Language, False, False, False, True))
                dItem(_i_validUntil).Text = sb.ToString
            End If
            'LICENSE ERROR LOGS
            dItem(_c_showErrorLogs).Text = ImageTag(Consts.URLs.Images.Icons.x16.logs, _t_showErrorLogs, String.Format("return showErrorLogs('{0}','{1}')", licenseKey, licenseKeyFormated), "")
        Else
            'PHONE ID
            If CType(dItem.OwnerTableView, GridTableView).DataMember = _dmPhoneIDs Then
                Dim phoneId, phoneIdMD5 As String
                Dim phoneStatus As PhoneActivationStatus = GetKeyValue(dItem, _i_phoneStatus)
                phoneId = dItem(_i_phoneId).Text
                ' The hex MD5 of the phone ID is computed here and is not read from the data.
                phoneIdMD5 = HelpersObnorelPublic.Crypt.MD5.MD5Hash(phoneId, HelpersObnorelPublic.Crypt.MD5.MD5Format.Hex)
                dItem(_i_phoneStatus).Text = System.Enum.GetName(GetType(PhoneActivationStatus), phoneStatus)
                ' The icon URL is a format string filled with "true" when the status is Registered
                ' and "false" otherwise.
                dItem(_i_phoneStatusIcon).Text = ImageTag(String.Format(Consts.URLs.Images.Icons.x16.true_false, (phoneStatus = PhoneActivationStatus.Registered).ToString.ToLower), "", "", "")
                dItem(_i_phoneIdMD5).Text = phoneIdMD5
                ' The phone ID filter is highlighted in both the plain phone ID and its hash.
                If pFilter.PhoneID > "" Then
                    dItem(_i_phoneId).Text = Replace(phoneId, pFilter.PhoneID, String.Format("<span class=""{0}"">{1}</span>", "filterResultPhoneId", pFilter.PhoneID))
                    dItem(_i_phoneIdMD5).Text = Replace(phoneIdMD5, pFilter.PhoneID, String.Format("<span class=""{0}"">{1}</span>", "filterResultPhoneId", pFilter.PhoneID))
                End If
                ' Hyphens become an entity after highlighting; the inserted span markup contains
                ' no hyphen, so it is left as it is.
                dItem(_i_phoneId).Text = Replace(dItem(_i_phoneId).Text, "-", "&#45;")
                SetTwoStatesButton(dItem, _c_RegUnreg, _i_phoneStatus, PhoneActivationStatus.Registered, Consts.URLs.Images.Icons.x16.lock, Consts.URLs.Images.Icons.x16.unlock, _t_registerPhone, _t_unregisterPhone, _rAjaxManager, _rAjaxLoadPanelSmall)
            ElseIf CType(dItem.OwnerTableView, GridTableView).DataMember = _dmLogs Then
                'LOGS
                Dim t As PhoneActivationStatus = GetKeyValue(dItem, _i_phoneStatus)
                Dim r As HelpersAutoprov.Enums.RegUnregReason = GetKeyValue(dItem, _i_reason)
                Dim phoneId As String = dItem(_i_phoneId).Text
                dItem(_i_phoneStatus).Text = System.Enum.GetName(GetType(PhoneActivationStatus), t)
                dItem(_i_reason).Text = System.Enum.GetName(GetType(HelpersAutoprov.Enums.RegUnregReason), r)
                dItem(_i_phoneStatus).Style.Add("color", IIf(t = PhoneActivationStatus.Registered, "green", "red"))
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The new filter starts at page 0, and Rebind raises NeedDataSource, which keeps the pFilter
    ''' set here.
    ''' </summary>
    Protected Sub btn_FilterSet_Click(sender As Object, e As ImageClickEventArgs) Handles btn_FilterSet.Click
        SetFilter(0, rGrid.MasterTableView.PageSize)
        rGrid.Rebind()
    End Sub

    ''' <summary>
    ''' The client script has already emptied the text fields; this resets every filter control on
    ''' the server and rebinds with the defaults.
    ''' </summary>
    Protected Sub btn_FilterClear_Click(sender As Object, e As ImageClickEventArgs) Handles btn_FilterClear.Click
        ResetFilterValues()
        rGrid.Rebind()
    End Sub

    ''' <summary>
    ''' The key GUID comes from hid_guid, which the icon click script filled. A picked day is stored
    ''' as that day at 23:59:59, by adding one day and subtracting one second.
    ''' </summary>
    Protected Sub rCal_ValidUntil_SelectionChanged(sender As Object, e As Telerik.Web.UI.Calendar.SelectedDatesEventArgs) Handles rCal_ValidUntil.SelectionChanged
        Dim guid As String = Request.Form(hid_guid.UniqueID)
        Dim dValidUntil As RadDate = e.SelectedDates.Item(0)
        Queries2.Licensing.SetLicenseValidUntil(guid, dValidUntil.Date.AddDays(1).AddSeconds(-1))
        rGrid.Rebind()
    End Sub

    ''' <summary>
    ''' Sets pFilter for the new page before the grid asks for data, so NeedDataSource keeps it.
    ''' </summary>
    Protected Sub rGrid_PageIndexChanged(sender As Object, e As GridPageChangedEventArgs) Handles rGrid.PageIndexChanged
        SetFilter(e.NewPageIndex, rGrid.MasterTableView.PageSize)
    End Sub

    ''' <summary>
    ''' A new page size restarts at page 0 with the current posted filter.
    ''' </summary>
    Protected Sub rGrid_PageSizeChanged(sender As Object, e As GridPageSizeChangedEventArgs) Handles rGrid.PageSizeChanged
        SetFilter(0, e.NewPageSize)
    End Sub

End Class
