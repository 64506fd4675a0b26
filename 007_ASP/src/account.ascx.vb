Imports System.Web.UI.WebControls

Partial Class editor_phone_params_account
    Inherits System.Web.UI.Page

#Region "grid - columns"
    'COMMAND
    Private Const _c_edit As String = "COMMAND_Edit"

    'DATA
    Private Const _i_GUID As String = "GUID"
    ''' <summary>
    ''' Name of the credential slot number column; together with the GUID it forms the grid's data
    ''' keys, and it is shown as "Account N" rather than as an editable value.
    ''' </summary>
    Private Const _i_credentialsIndex As String = "CredentialsIndex"
    Private Const _i_displayname As String = "DisplayName"
    Private Const _i_username As String = "Username"
    Private Const _i_authUsername As String = "AuthUsername"
    Private Const _i_password As String = "Password"
#End Region


#Region "vars - private - controls"
    ''' <summary>
    ''' Read from the session in _initPage and written back to the session in Page_Unload, so
    ''' changes made during the request persist.
    ''' </summary>
    Protected vars As SessionVars

    Dim _license As HelpersAutoprov.XLicense.Lic
    ''' <summary>
    ''' _initPage is called from both rGrid_Init and Page_Init, and ASP.NET raises a child control's
    ''' Init before the page's Init; this flag makes the rights, labels and script setup run only
    ''' once, on whichever call comes first.
    ''' </summary>
    Dim _pageInitialized As Boolean = False
    'RIGHTS
    Dim _rightShow, _rightEdit As Boolean

    'AJAX
    Dim _rAjaxManager As Telerik.Web.UI.RadAjaxManager
    ''' <summary>
    ''' Loading panel found on the master page; LoadAjax attaches it so it shows while the grid
    ''' refreshes itself over AJAX.
    ''' </summary>
    Dim _rAjaxLoadPanel As Telerik.Web.UI.RadAjaxLoadingPanel

    'GRID
    Dim _gridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)

    'LBLs
    'global
    Dim _h_account As String
    ''' <summary>
    ''' Grid column headers, read in LoadLabels from resource indexes 12 to 15 (index 11 is the
    ''' account column); they must be loaded before rGrid_Init builds the columns.
    ''' </summary>
    Dim _h_displayname As String
    Dim _h_username As String
    Dim _h_authUsername As String
    Dim _h_password As String
    ''' <summary>
    ''' Texts for the PC info type drop-down items (resource indexes 2 to 7), consumed by
    ''' LoadObjects.
    ''' </summary>
    Dim _t_pcInfoDisabled As String
    Dim _t_pcInfoUser As String
    Dim _t_pcInfoWorkgroup As String
    Dim _t_pcInfoDomain As String
    Dim _t_pcInfoComputerName As String
    Dim _t_pcInfoComputerIPAddress As String
    ''' <summary>
    ''' Confirmation text (resource index 21) shown by Save after a plain save.
    ''' </summary>
    Dim _a_dataSaved As String

#End Region

#Region "functions - private"
    ''' <summary>
    ''' Shared setup for the page and the grid: session check, rights, license, labels and client
    ''' script. The grid columns depend on _rightEdit and the header texts, so all of these must be
    ''' ready before rGrid_Init continues.
    ''' </summary>
    Protected Sub _initPage()
        If _pageInitialized Then Exit Sub
        _pageInitialized = True

        vars = CType(Session("SessionVariables"), SessionVars)
        ' A missing session object or an agent with an empty GUID sends the user to the builder
        ' error page. Response.Redirect ends the response by default, so the code below does not
        ' run.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")

        'CONTROL RIGHTS
        Dim _agent As HelpersObnorelPublic.Structures.Agent = vars.agent
        ' Two separate rights are checked. Show gates viewing the page, and Edit gates Save and
        ' the grid's edit column.
        _rightShow = HelpersObnorelPublic.PageRights.HasRight(_agent, AutoprovConsts.RightTypes.Builder_GroupParameters_Accounts_Credentials_Show)
        _rightEdit = HelpersObnorelPublic.PageRights.HasRight(_agent, AutoprovConsts.RightTypes.Builder_GroupParameters_Accounts_Credentials_Edit)
        ' Both flags are passed along with the denial message, so the helper decides whether the
        ' page may be shown at all.
        HelpersObnorelPublic.PageRights.HasPageRights(_agent, _rightShow, _rightEdit, _
            "You are not allowed to see this page!")

        'LICENSE
        _license = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)

        ' LoadLabels must run before LoadJS and LoadObjects, which use the texts it loads.
        LoadLabels()
        LoadJS()
    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        _initPage()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' Writes the possibly modified session object back at the end of every request, but only
        ' when _initPage found one.
        If vars IsNot Nothing Then Session("SessionVariables") = vars
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on every request, postbacks included, so the AJAX wiring exists for grid callbacks.
        LoadAjax()

        If Not IsPostBack Then
            ' The account, scheme and group GUIDs come from the query string only on the first
            ' request. On later postbacks they survive in the hidden fields.
            hid_GUID.Value = Request.QueryString("guid")
            hid_schemeGUID.Value = Request.QueryString("scheme")
            hid_groupGUID.Value = Request.QueryString("group")

            ' The order matters: LoadObjects fills the drop-downs, and LoadValues then selects
            ' items in them by value.
            LoadObjects()
            LoadValues()
        End If
    End Sub

    ''' <summary>
    ''' Resources are looked up under the page key "editor_builder_phone_params_account" in the
    ''' agent's language, by control or by numeric index.
    ''' </summary>
    Private Sub LoadLabels()
        Dim _rm As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
        Dim _cPath As String = "editor_builder_phone_params_account" : Dim _cMain As String = ""
        Dim _cBtn As String

        ' Resource index 1 is passed as an extra argument to the general Save and Save-and-close
        ' strings below.
        _cBtn = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 1, False)

        HelpersObnorelPublic.Resources.GetGeneralString(_rm, HelpersObnorelPublic.Resources.GeneralStrings.Save, _cBtn, _
            False, btn_Save)
        HelpersObnorelPublic.Resources.GetGeneralString(_rm, HelpersObnorelPublic.Resources.GeneralStrings.SaveAndClose, _cBtn, _
            False, btn_SaveAndClose)

        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, True, lbl_active)
        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, True, lbl_description)
        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, True, lbl_pcInfoType)
        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, True, lbl_pcInfo)
        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, True, lbl_intUsername)
        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, True, lbl_intPassword)
        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, True, lbl_costUnit)
        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, True, lbl_pollIndex)
        ' The buttons are passed to GetControlString as well, after the general strings have been
        ' applied to them.
        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, False, btn_Save)
        HelpersObnorelPublic.Resources.GetControlString(_rm, _cPath, _cMain, False, btn_SaveAndClose)

        _t_pcInfoDisabled = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 2, False)
        _t_pcInfoUser = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 3, False)
        _t_pcInfoWorkgroup = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 4, False)
        _t_pcInfoDomain = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 5, False)
        _t_pcInfoComputerName = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 6, False)
        _t_pcInfoComputerIPAddress = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 7, False)

        _h_account = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 11, True)
        _h_displayname = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 12, True)
        _h_username = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 13, True)
        _h_authUsername = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 14, True)
        _h_password = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 15, True)

        _a_dataSaved = HelpersObnorelPublic.Resources.GetString(_rm, _cPath, _cMain, 21, True)
    End Sub

    Private Sub LoadAjax()
        ' Both AJAX controls live on the master page. If either is missing, the CType yields
        ' Nothing and the calls below fail.
        _rAjaxManager = CType(Master.FindControl("rAjaxManager"), Telerik.Web.UI.RadAjaxManager)
        _rAjaxLoadPanel = CType(Master.FindControl("rAjaxLoadPanel"), Telerik.Web.UI.RadAjaxLoadingPanel)

        ' A grid callback also refreshes hid_GUID, so a GUID created in rGrid_ItemCommand reaches
        ' the browser. The grid refreshes itself behind the loading panel.
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, hid_GUID, Nothing)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, _rAjaxLoadPanel)
    End Sub

    Private Sub LoadJS()
        Dim _sb As New System.Text.StringBuilder
        ' Only separates the generated lines of script; the functions are joined with line breaks.
        Dim tab As String = System.Environment.NewLine

        ' Finds the RadWindow that hosts this page, either directly or through the frame element.
        _sb.Append(tab & "function rWin_GetRadWindow(){")
        _sb.Append(tab & "  if (window.radWindow) return window.radWindow;")
        _sb.Append(tab & "  else if (window.frameElement.radWindow) return window.frameElement.radWindow;")
        _sb.Append(tab & "}")

        _sb.Append(tab & "function rWin_GetParentRadWindow(){")
        _sb.Append(tab & "  var browserWindow = rWin_GetRadWindow().BrowserWindow;")
        _sb.Append(tab & "  if (browserWindow.radWindow) return browserWindow.radWindow;")
        _sb.Append(tab & "  else if (browserWindow.frameElement.radWindow) return browserWindow.frameElement.radWindow;")
        _sb.Append(tab & "}")

        ' Grows the parent window to at least the content height plus 180 and re-centers this
        ' window. For example, a body height of 400 gives a minimum of 580, so a parent of 500 is
        ' set to 580, while a parent of 700 is left alone.
        _sb.Append(tab & "function rWin_ReziseParent(height){")
        _sb.Append(tab & "  var thisWindow = rWin_GetRadWindow();")
        _sb.Append(tab & "  var parentWindow = rWin_GetParentRadWindow();")
        _sb.Append(tab & "  var minHeight = height + 180;")
        _sb.Append(tab & "  if (parentWindow.get_height() < minHeight) {")
        _sb.Append(tab & "    parentWindow.set_height(minHeight);")
        _sb.Append(tab & "  }")
        _sb.Append(tab & "  thisWindow.center();")
        _sb.Append(tab & "}")

        _sb.Append(tab & "function enablePcInfo(){")
        ' The Disabled item's numeric value is written into the script. Doubled braces are literal
        ' braces in AppendFormat, so the block ends up valid JavaScript.
        _sb.AppendFormat(tab & "  if ($('#{0}').val() == '{1}') {{", dd_pcInfoType.ClientID, CInt(AutoprovConsts.PcInfoTypes.Disabled))
        _sb.AppendFormat(tab & "      $('#{0}').attr('disabled', 'disabled').addClass('{1}');", tbox_pcInfo.ClientID, "tBoxDisabled")
        _sb.Append(tab & "        } else {")
        _sb.AppendFormat(tab & "      $('#{0}').removeAttr('disabled').removeClass('{1}');", tbox_pcInfo.ClientID, "tBoxDisabled")
        _sb.Append(tab & "        }")
        _sb.Append(tab & "}")

        ' Locks and unlocks the Save button while a grid row is in edit mode (see
        ' rGrid_ItemCommand), so the account is not saved while a credential edit is still open.
        _sb.Append(tab & "function lockSave(){")
        _sb.AppendFormat(tab & "  $('#{0}').ak_lockObject('css_lock_save');", btn_Save.ClientID)
        _sb.Append(tab & "}")
        _sb.Append(tab & "function unlockSave(){")
        _sb.AppendFormat(tab & "  $('#{0}').ak_unlockObject('css_lock_save');", btn_Save.ClientID)
        _sb.Append(tab & "}")

        _sb.Append(tab & "$(function(){")
        _sb.Append(tab & "        rWin_ReziseParent($('body').height());")
        ' On page ready the parent window is resized, the grid is locked while the account has no
        ' GUID yet, and the PC info box state is synced to the drop-down.
        _sb.AppendFormat(tab & "  if ($('#{0}').val()=='') $('#{1}').ak_lockObject();", hid_GUID.ClientID, rGrid.ClientID)
        _sb.Append(tab & "        enablePcInfo();")
        _sb.Append(tab & "});")

        HelpersObnorelPublic.Scripts.RegisterClientScriptBlock(_sb.ToString, "")
    End Sub

    ''' <summary>
    ''' Sets button images and state by the edit right, text box sizes and limits, and the two
    ''' drop-down lists. It runs only on the first request.
    ''' </summary>
    Private Sub LoadObjects()
        'img
        If _rightEdit Then
            btn_Save.ImageUrl = Consts.URLs.Images.Icons.x48.save
            btn_SaveAndClose.ImageUrl = Consts.URLs.Images.Icons.x48.saveAndClose
        Else
            btn_Save.ImageUrl = Consts.URLs.Images.Icons.x48.save_
            btn_SaveAndClose.ImageUrl = Consts.URLs.Images.Icons.x48.saveAndClose_
            btn_Save.Enabled = False
            btn_SaveAndClose.Enabled = False
        End If
        ' Save-and-close is always hidden here, whatever the edit right.
        btn_SaveAndClose.Visible = False

        'txt
        tbox_description.Columns = 26 : tbox_pcInfo.Columns = 26
        tbox_intUsername.Columns = 16 : tbox_intPassword.Columns = 16
        tbox_costUnit.Columns = 16
        tbox_description.MaxLength = 64 : tbox_pcInfo.MaxLength = 64
        ' For agent types ordered at or above ResellerAdmin, the password box is masked. Save
        ' relies on this mode to decide whether the password is stored.
        tbox_intUsername.MaxLength = 24 : tbox_intPassword.MaxLength = 24
        'the password is a hidden character text
        If vars.agent.AgentType >= AutoprovConsts.AgentTypes.ResellerAdmin Then _
            tbox_intPassword.TextMode = TextBoxMode.Password

        'option - pollIndexes
        With dd_pollIndex
            ' The empty item with value -1 means "no choice". Save then falls back to the stored
            ' poll index, and finally to Polls.None.
            .Items.Add(New ListItem("", CInt(-1)))
            .Items.Add(New ListItem(System.Enum.GetName(GetType(AutoprovConsts.Polls), AutoprovConsts.Polls.HOLD), _
                                    CInt(AutoprovConsts.Polls.HOLD)))
            .Items.Add(New ListItem(System.Enum.GetName(GetType(AutoprovConsts.Polls), AutoprovConsts.Polls.IDLE), _
                                    CInt(AutoprovConsts.Polls.IDLE)))
        End With

        'option - pcInfoType
        With dd_pcInfoType
            ' The item values are the numeric PcInfoTypes values that enablePcInfo and LoadValues
            ' compare against.
            .Items.Add(New ListItem(_t_pcInfoDisabled, CInt(AutoprovConsts.PcInfoTypes.Disabled)))
            .Items.Add(New ListItem(_t_pcInfoUser, CInt(AutoprovConsts.PcInfoTypes.User)))
            .Items.Add(New ListItem(_t_pcInfoWorkgroup, CInt(AutoprovConsts.PcInfoTypes.Workgroup)))
            .Items.Add(New ListItem(_t_pcInfoDomain, CInt(AutoprovConsts.PcInfoTypes.Domain)))
            .Items.Add(New ListItem(_t_pcInfoComputerName, CInt(AutoprovConsts.PcInfoTypes.ComputerName)))
            .Items.Add(New ListItem(_t_pcInfoComputerIPAddress, CInt(AutoprovConsts.PcInfoTypes.Ip)))
            ' Changing the type re-runs the client function that enables or disables the PC info
            ' text box.
            .Attributes.Add("onchange", "enablePcInfo()")
        End With
    End Sub
    ''' <summary>
    ''' Fills the form from the stored account row, or applies defaults when hid_GUID is empty. It
    ''' runs only on the first request, after LoadObjects.
    ''' </summary>
    Private Sub LoadValues()
        Dim _guid As String = hid_GUID.Value
        If _guid = "" Then 'new account
            cbox_active.Checked = True

            ' The first item is the Disabled type, so a new account starts with the PC info box
            ' disabled.
            dd_pcInfoType.Items(0).Selected = True
        Else 'existing account
            Dim _r As DataRow = Queries2.Common.GetDataRow(AutoprovConsts.dbTables.phoneParamsAccounts, _guid, _
                                                                   _i_GUID)
            If Not _r Is Nothing Then
                ' The stored poll index is kept in a hidden field so Save can reuse it if the
                ' drop-down is left on its empty item.
                hid_pollIndex.Value = CInt(_r("pollIndex"))

                cbox_active.Checked = CBool(_r("Active"))

                tbox_description.Text = CStr(_r("Description"))

                tbox_intUsername.Text = CStr(_r("IntUsername"))
                tbox_intPassword.Text = CStr(_r("IntPassword"))
                tbox_costUnit.Text = CStr(_r("CostUnit"))

                Dim _li As ListItem
                ' If the stored value is not among the drop-down values, nothing is selected.
                ' SelectedValue then falls back to the first item, -1, which triggers the fallback
                ' in Save.
                Dim _itm As ListItem = dd_pollIndex.Items.FindByValue(CStr(_r("pollIndex")))
                If Not _itm Is Nothing Then _itm.Selected = True

                'PC INFO
                Dim _pcInfoType As AutoprovConsts.PcInfoTypes, _pcInfo As String
                _pcInfoType = AutoprovConsts.PcInfoTypes.Disabled : _pcInfo = ""
                ' PcInfo holds segments split by "||", each "type|text"; only the first segment is
                ' read. For "4|WG1" the type is 4 and the text is "WG1". An empty value splits
                ' into a single empty string, which fails IsNumeric, so the type stays Disabled.
                ' Any text after a further "|" inside the segment is dropped.
                Dim _arrPcInfo() As String = Split(CStr(_r("PcInfo")), "||")
                If _arrPcInfo.Length > 0 Then
                    Dim _arrPcInfoOne() As String = Split(_arrPcInfo(0), "|")
                    If _arrPcInfoOne.Length > 0 AndAlso IsNumeric(_arrPcInfoOne(0)) Then _
                                _pcInfoType = CType(CInt(_arrPcInfoOne(0)), AutoprovConsts.PcInfoTypes)
                    If _arrPcInfoOne.Length > 1 Then _pcInfo = _arrPcInfoOne(1)
                End If
                ' CStr of the enum gives its numeric string, matching the item values set in
                ' LoadObjects. An unknown type leaves no item selected.
                _li = dd_pcInfoType.Items.FindByValue(CStr(_pcInfoType))
                If Not _li Is Nothing Then _li.Selected = True
                tbox_pcInfo.Text = _pcInfo
            End If
        End If
    End Sub

#End Region

#Region "functions - protected"
    Protected Sub btn_Save_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btn_Save.Click
        Save(False)
    End Sub
    Protected Sub btn_SaveAndClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btn_SaveAndClose.Click
        Save(True)
    End Sub
    ''' <summary>
    ''' Stores the account from the form fields, then either closes the hosting window or shows the
    ''' saved message.
    ''' </summary>
    Private Sub Save(ByVal close As Boolean)
        ' Without the edit right nothing is written, even if the button is forced to post back.
        If Not _rightEdit Then Exit Sub
        Dim _guid As String = hid_GUID.Value
        ' An empty hid_GUID means a new account, so a fresh 32-character GUID becomes its key.
        If _guid = "" Then _guid = HelpersObnorelPublic.Common.NewGUID(32)

        'no choice in the drop-down keeps the stored poll index
        Dim _pollIndex As Integer = CInt(dd_pollIndex.SelectedValue)
        ' For example, the empty item (-1) with a stored "2" saves 2. With nothing stored, it
        ' becomes Polls.None.
        If _pollIndex = -1 AndAlso IsNumeric(hid_pollIndex.Value) Then _pollIndex = CInt(hid_pollIndex.Value)
        If _pollIndex = -1 Then _pollIndex = AutoprovConsts.Polls.None
        ' Writes a single "type|text" segment, the shape LoadValues parses back.
        Dim _pcInfo As String = String.Format("{0}|{1}", dd_pcInfoType.SelectedValue, tbox_pcInfo.Text)
        'a masked password box comes back empty unless a new password was typed
        Dim _savePassword As Boolean = tbox_intPassword.TextMode <> TextBoxMode.Password OrElse tbox_intPassword.Text > ""

        ' Active is passed as 1 or 0. _savePassword tells the query whether to store the password
        ' box text.
        If Queries2.Accounts.Save(_guid, hid_schemeGUID.Value, hid_groupGUID.Value, If(cbox_active.Checked, 1, 0), tbox_description.Text, _
                                  _pollIndex, tbox_intUsername.Text, tbox_intPassword.Text, _pcInfo, tbox_costUnit.Text, _savePassword, 0, False) Then
            ' Only after a successful save are the GUID and poll index kept in hidden fields, so
            ' the next save updates the same record.
            hid_GUID.Value = _guid
            hid_pollIndex.Value = CStr(_pollIndex)
            If close Then
                ' Closes the hosting RadWindow through the script function registered by LoadJS.
                HelpersObnorelPublic.Scripts.RegStartupScript("rWin_GetRadWindow().close();", "")
            Else
                HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(_a_dataSaved, True, 3)
            End If
        End If
    End Sub

    'grid
    Protected Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init
        ' This handler runs before Page_Init, so it triggers the shared setup here; the headers
        ' and _rightEdit are needed for the columns below.
        _initPage()

        HelpersObnorelTelerik.RadGrid.SetGeneralSettings(rGrid, True, "Default", 0, 0)
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()

        HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
        HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
        HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"

        ' The GUID column is added but not shown; it is still needed as a data key.
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_GUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_credentialsIndex, True, _h_account, 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        ' The edit button column is shown only with the edit right.
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_edit, _rightEdit, 32, Telerik.Web.UI.GridButtonColumnType.ImageButton, ""))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_displayname, True, _h_displayname, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_username, True, _h_username, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_authUsername, True, _h_authUsername, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_password, True, _h_password, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

        HelpersObnorelTelerik.RadGrid.RenderTableView(rGrid.MasterTableView, _gridCols)
        With rGrid.MasterTableView
            ' rGrid_ItemCommand reads the row's GUID from these keys by item index.
            .DataKeyNames = {_i_GUID, _i_credentialsIndex}

            .CommandItemDisplay = Telerik.Web.UI.GridCommandItemDisplay.None
            ' Rows are edited in an edit form, which rGrid_ItemDataBound customizes.
            .EditMode = Telerik.Web.UI.GridEditMode.EditForms
        End With
    End Sub
    Protected Sub rGrid_NeedDataSource(source As Object, e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        If Not e.IsFromDetailTable Then
            Dim guid As String = hid_GUID.Value
            ' The scheme's maximum proxies value is passed along with the account GUID to fetch
            ' its credential rows.
            Dim maxProxies As Integer = Queries2.Params.getParamValue_MaxProxies(hid_schemeGUID.Value)
            rGrid.DataSource = Queries2.Accounts.getCredentials(guid, maxProxies)
        End If
    End Sub
    Protected Sub rGrid_ColumnCreated(sender As Object, e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        HelpersObnorelTelerik.RadGrid.RenderColumnCreated(_gridCols, e.OwnerTableView.Columns, True)
    End Sub
    Protected Sub rGrid_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf e.Item Is Telerik.Web.UI.GridDataItem Then
            Dim dataItem As Telerik.Web.UI.GridDataItem = DirectCast(e.Item, Telerik.Web.UI.GridDataItem)

            ' In edit mode the four text editors are widened and limited to 255 characters. The
            ' slot number editor is swapped for a read-only label.
            If dataItem.IsInEditMode Then
                'render into the edit-form
                Dim _editManager As Telerik.Web.UI.GridEditManager = CType(dataItem, Telerik.Web.UI.GridEditableItem).EditManager
                With CType(_editManager.GetColumnEditor(_i_displayname), Telerik.Web.UI.GridTextBoxColumnEditor).TextBoxControl
                    .Columns = 18
                    .MaxLength = 255
                End With
                With CType(_editManager.GetColumnEditor(_i_username), Telerik.Web.UI.GridTextBoxColumnEditor).TextBoxControl
                    .Columns = 18
                    .MaxLength = 255
                End With
                With CType(_editManager.GetColumnEditor(_i_authUsername), Telerik.Web.UI.GridTextBoxColumnEditor).TextBoxControl
                    .Columns = 18
                    .MaxLength = 255
                End With
                With CType(_editManager.GetColumnEditor(_i_password), Telerik.Web.UI.GridTextBoxColumnEditor).TextBoxControl
                    .Columns = 18
                    .MaxLength = 255
                End With
                With CType(_editManager.GetColumnEditor(_i_credentialsIndex), Telerik.Web.UI.GridTextBoxColumnEditor).TextBoxControl
                    Dim _lbl As New Label
                    _lbl.Text = String.Format("Account&nbsp;{0}", .Text)
                    ' The label is added beside the hidden text box, so the slot number shows as
                    ' "Account N" but cannot be typed over.
                    .Parent.Controls.Add(_lbl)

                    .Visible = False
                End With
            Else
                'render in the normal state
                dataItem(_i_credentialsIndex).Text = String.Format("Account&nbsp;{0}", CInt(dataItem(_i_credentialsIndex).Text))

                'disable the edit image/button
                If hid_GUID.Value = "" Then
                    ' While the account has no GUID, each row's edit image button is disabled,
                    ' matching the client-side lock of the grid.
                    If dataItem(_c_edit).HasControls AndAlso TypeOf (dataItem(_c_edit).Controls(0)) Is ImageButton Then
                        DirectCast(dataItem(_c_edit).Controls(0), System.Web.UI.WebControls.ImageButton).Enabled = False
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles grid commands: locking or unlocking the page's Save button around edits, and storing
    ''' a credential row on insert or update.
    ''' </summary>
    Protected Sub rGrid_ItemCommand(source As Object, e As Telerik.Web.UI.GridCommandEventArgs) Handles rGrid.ItemCommand
        'define the main variables
        Dim _needRebind As Boolean = False
        Dim _GUID As String, _pGUID As String = ""
        ' Insert items have ItemIndex -1 and keep an empty row GUID. Otherwise the row's GUID data
        ' key is used.
        If e.Item.ItemIndex > -1 Then _pGUID = CStr(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)(_i_GUID))

        'GUID
        _GUID = hid_GUID.Value
        ' For an unsaved account a new GUID is generated here. It is written to hid_GUID only
        ' after the credentials are stored, so a later Save uses the same GUID.
        If _GUID = "" Then _GUID = HelpersObnorelPublic.Common.NewGUID(32)

        'actions
        Select Case e.CommandName
            ' Clears any open edit rows before an insert form opens.
            Case "InitInsert" 'triggered when clicking on the add new record button
                e.Item.OwnerTableView.OwnerGrid.EditIndexes.Clear()
            ' Opening an edit form cancels a pending insert and locks the page's Save button.
            Case _c_edit, "Edit" 'triggered when clicking on the edit pencil
                e.Item.OwnerTableView.IsItemInserted = False
                'lock Save-button
                _rAjaxManager.ResponseScripts.Add("lockSave();")
            ' Finishing an insert or update unlocks Save and reads the edited values from the edit
            ' form.
            Case "PerformInsert", "Update" 'triggered when performing insert or edit
                'unlock Save-button
                _rAjaxManager.ResponseScripts.Add("unlockSave();")

                Dim _values As New Hashtable
                e.Item.OwnerTableView.ExtractValuesFromItem(_values, CType(e.Item, Telerik.Web.UI.GridEditableItem))

                Dim _displayname As String = CStr(_values(_i_displayname))
                Dim _username As String = CStr(_values(_i_username))
                Dim _authUsername As String = CStr(_values(_i_authUsername))
                Dim _password As String = CStr(_values(_i_password))
                _displayname = If(_displayname, "") : _username = If(_username, "") : _authUsername = If(_authUsername, "") : _password = If(_password, "") 'empty cells come as Nothing

                ' The item index is passed along with both GUIDs, so the row's position identifies
                ' which credential slot is stored.
                Dim _updatedOK As Boolean = _
                    Queries2.Accounts.SaveCredentials(_pGUID, _GUID, e.Item.ItemIndex, _
                                                     _displayname, _username, _authUsername, _password)
                If _updatedOK AndAlso hid_GUID.Value = "" Then hid_GUID.Value = _GUID
            Case "Cancel"
                ' Cancelling an edit only unlocks the Save button; nothing is stored.
                _rAjaxManager.ResponseScripts.Add("unlockSave();")
        End Select

        'REBIND the GRID - if needed
        If _needRebind Then DirectCast(e.Item.OwnerTableView, Telerik.Web.UI.GridTableView).OwnerGrid.Rebind()
    End Sub
#End Region

End Class
