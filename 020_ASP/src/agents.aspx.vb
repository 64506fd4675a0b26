Imports System.Resources
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports URLs = AutoprovLibs.v2.Consts.URLs
Imports Helpers.Common
Imports HelpersObnorelPublic
Imports HelpersObnorelPublic.Enums
Imports HelpersObnorelPublic.Notification.DialogBox
Imports HelpersObnorelPublic.PageRights
Imports HelpersObnorelPublic.Resources
Imports HelpersObnorelTelerik.RadGrid
Imports HelpersObnorelTelerik.Scripts.RadWindow
Imports Telerik.Web.UI


Partial Class editor_system_agents
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Declares"

    '***********************************************************
    ' THESE ARE THE MINIMUM OBJECTS REQUIRED FOR THE PAGE:
    '***********************************************************

    'GLOBAL SESSION VARIABLES OBJECT:
    Protected vars As SessionVars

    'RadAjax related declarations:
    Private _rAjaxManager As RadAjaxManager
    ''' <summary>
    ''' These panels and the hidden argument field are not declared in this page's markup. _initPage
    ''' looks them up on the master page by ID. LoadAjax, OpenWindow and SetActivateButton then use
    ''' them, so _initPage must have run before any of those calls.
    ''' </summary>
    Private _rAjaxLoadPanel As RadAjaxLoadingPanel
    Private _rAjaxLoadPanelSmall As RadAjaxLoadingPanel
    Private _hid_AjaxRequestArgs As HiddenField

    'RadGrid related declarations:
    Private _pageInitialized As Boolean = False
    Private _hid_alphaIndex As HiddenField

    'RIGHTS BOOLEANS:
    Private _rightAddNew As Boolean
    ''' <summary>
    ''' Show comes from numeric right 11 and edit from right 12. Add-new and delete simply copy the
    ''' edit flag, so granting edit grants all three.
    ''' </summary>
    Private _rightShow As Boolean
    Private _rightEdit As Boolean
    Private _rightDelete As Boolean

    'GRID
    Private _gridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)

    'EDIT FORM URL
    Private Const _editFormURL As String = "~/editor/system/agent.aspx?guid={0}"

    'FIXED
    Private Const _dataMember As String = "DATAMEMBER"

    ''' <summary>
    ''' Each of these strings serves two purposes. It is the unique name of a grid column built in
    ''' rGrid_Init, and it is the CommandName that rGrid_ItemCommand switches on.
    ''' </summary>
    Private Const _c_edit As String = "COMMAND_EDIT"
    Private Const _c_delete As String = "COMMAND_DELETE"
    Private Const _c_restore As String = "COMMAND_RESTORE"
    Private Const _c_remove As String = "COMMAND_REMOVE"
    Private Const _c_setIsActive As String = "COMMAND_SETISACTIVE"

    ''' <summary>
    ''' These are data field names. GUID, Deleted, Active and IsSuperAdmin are also the grid's data
    ''' keys, which the row and command handlers read back on postback.
    ''' </summary>
    Private Const _i_GUID As String = "GUID"
    Private Const _i_deleted As String = "Deleted"
    Private Const _i_Active As String = "Active"
    Private Const _i_IsDefault As String = "IsDefault"
    Private Const _i_AgentType As String = "AgentType"
    Private Const _i_IsSuperAdmin As String = "IsSuperAdmin"
    Private Const _i_LoginName As String = "LoginName"
    Private Const _i_LoginPsw As String = "LoginPsw"
    Private Const _i_Firstname As String = "Firstname"
    Private Const _i_Lastname As String = "Lastname"

    'LABELS
    Private _t_pageTitle As String

    'HEADERS
    Private _h_IsActive As String
    ''' <summary>
    ''' Column header texts, filled in LoadLabels from resource items 11 to 15 and applied to the
    ''' columns in rGrid_Init.
    ''' </summary>
    Private _h_AgentType As String
    Private _h_LoginName As String
    Private _h_LoginPsw As String
    Private _h_Name As String

    'CONTROLS
    Private _t_addNew As String
    ''' <summary>
    ''' These standard grid texts, and the alerts below that are passed alongside them, are not
    ''' assigned anywhere else in this page. They depend entirely on SetGridStrings in LoadLabels.
    ''' </summary>
    Private _t_edit As String
    Private _t_setActivated As String
    Private _t_setDesactivated As String
    Private _t_delete As String
    Private _t_restore As String
    Private _t_remove As String

    'ALERTS
    Private _a_delete As String 'Definitely delete the selected?
    Private _a_remove As String
    Private _a_dataSaved As String
    Private _t_noRecords As String
    Private _t_openWindowTitle As String

    'CUSTOM LABELS
    Private _t_showPasswords As String
    ''' <summary>
    ''' Tooltips for the password toggle button and the refusal text for a remove that
    ''' TryDeleteAgent turns down.
    ''' </summary>
    Private _t_hidePasswords As String
    Private _a_cannotDeleteAgent As String

    'OBJECTS
    Protected WithEvents _btn_showPasswords As ImageButton

#End Region 'Declares


#Region "Init"

    ''' <summary>
    ''' Both Page_Init and rGrid_Init call this. In ASP.NET a child control's Init runs before its
    ''' page's Init, so rGrid_Init triggers it first. The _pageInitialized flag makes the second
    ''' call do nothing. Without this, rGrid_Init would build columns with empty headers, unset
    ''' rights and no session variables.
    ''' </summary>
    Private Sub _initPage()

        If Not _pageInitialized Then
            _pageInitialized = True

            vars = CType(Session("SessionVariables"), SessionVars)
            ' A missing session object or an empty agent GUID sends the user to the error page. In
            ' VB, comparing a Nothing string with "" is also true, so a null GUID is caught here
            ' too.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")

            '-GET & CHECK PAGE RIGHTS:
            Dim agent As Structures.Agent = vars.agent
            _rightShow = HasRight(agent, 11)
            _rightEdit = HasRight(agent, 12)
            _rightAddNew = _rightEdit
            _rightDelete = _rightEdit

            ' Both right flags and the refusal message go to HasPageRights before any labels or
            ' controls are loaded.
            HasPageRights(agent, _rightShow, _rightEdit, "You are not allowed to see this page!")

            'LOAD LABELS, OBJECTS AND TABLES:
            LoadLabels()
            LoadObjects()

            SetPageTitle(_t_pageTitle)

            ' FindControl returns Nothing when the ID is absent. These IDs must therefore match
            ' the master page, or LoadAjax fails in Page_Load.
            _rAjaxManager = DirectCast(Master.FindControl("rAjaxManager"), RadAjaxManager)
            _rAjaxLoadPanel = DirectCast(Master.FindControl("rAjaxLoadPanel"), RadAjaxLoadingPanel)
            _rAjaxLoadPanelSmall = DirectCast(Master.FindControl("rAjaxLoadPanelSmall"), RadAjaxLoadingPanel)
            _hid_AjaxRequestArgs = DirectCast(Master.FindControl("hid_AjaxRequestArgs"), HiddenField)

        End If 'Not _pageInitialized
    End Sub

    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        _initPage()
    End Sub

#End Region 'Init

#Region "Page"

    ''' <summary>
    ''' Posted values of hid_showPasswords are not loaded yet at Init time. The button state set
    ''' during LoadObjects therefore reflects only the markup default. Calling SetShowPasswordButton
    ''' again here syncs the image and tooltip with the value the client posted.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        LoadAjax()
        SetShowPasswordButton()
    End Sub

    ''' <summary>
    ''' Writes the session variables back at the end of every request that got past the session
    ''' check.
    ''' </summary>
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs) Handles Me.Unload
        If vars IsNot Nothing Then
            Session("SessionVariables") = vars
        End If 'vars
    End Sub

#End Region 'Page

#Region "LoadLabels"

    ''' <summary>
    ''' Strings are read by numeric index under the page key "editor_builder_system_agents" with an
    ''' empty group. Item 1 is the item name that SetGridStrings uses to build the standard add,
    ''' edit, delete, restore, remove and activation texts.
    ''' </summary>
    Private Sub LoadLabels()
        Dim itemName As String
        Dim resMngr As ResourceManager = GetResourceManager(vars.Language)
        Dim page As String = "editor_builder_system_agents"
        Dim group As String = ""

        itemName = GetString(resMngr, page, group, 1, False)

        SetGridStrings(resMngr, itemName, _t_addNew, _t_edit, "", "", _t_delete, _a_delete, _t_restore, _t_remove, _a_remove _
            , _t_setActivated, _t_setDesactivated, _a_dataSaved, _t_noRecords)

        'PAGE TITLE:
        _t_pageTitle = GetString(resMngr, page, group, 2, True)

        'HEADERS:
        _h_IsActive = GetString(resMngr, page, group, 11, True)
        _h_AgentType = GetString(resMngr, page, group, 12, True)
        _h_LoginName = GetString(resMngr, page, group, 13, True)
        _h_LoginPsw = GetString(resMngr, page, group, 14, True)
        _h_Name = GetString(resMngr, page, group, 15, True)

        'CUSTOM LABELS:
        _t_openWindowTitle = GetString(resMngr, page, group, 21, False)
        _t_showPasswords = GetString(resMngr, page, group, 22, False)
        _t_hidePasswords = GetString(resMngr, page, group, 23, False)

        'ALERTS:
        _a_cannotDeleteAgent = GetString(resMngr, page, group, 31, False)
    End Sub

#End Region 'LoadLabels

#Region "LoadAjax"

    ''' <summary>
    ''' The grid refreshes itself behind the large loading panel. It also refreshes
    ''' hid_showPasswords with no panel, so the toggle value sent back by a grid callback reaches
    ''' the client.
    ''' </summary>
    Private Sub LoadAjax()
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, hid_showPasswords, Nothing)
    End Sub

#End Region 'LoadAjax

#Region "LoadObjects"
    ''' <summary>
    ''' The button is created in code during Init on every request. That way it exists in time for
    ''' its WithEvents Click handler to fire on postback. It is only visible to viewers whose
    ''' AgentType compares below Admin. It is placed on the page by RenderCommandRow in
    ''' rGrid_ItemCreated.
    ''' </summary>
    Private Sub LoadObjects()
        '-SHOW PASSWORDS BUTTON:
        Dim showButton As Boolean = vars.agent.AgentType < AgentType.Admin
        _btn_showPasswords = New ImageButton
        _btn_showPasswords.ID = "btn_showPasswords"
        _btn_showPasswords.Visible = showButton
        SetShowPasswordButton()
    End Sub

    ''' <summary>
    ''' A hidden value of "1" means passwords are shown. In that state the button offers the hide
    ''' icon and tooltip; any other value offers the show ones.
    ''' </summary>
    Private Sub SetShowPasswordButton()
        _btn_showPasswords.ImageUrl = CStr(IIf(hid_showPasswords.Value = "1", URLs.Images.Icons.x32.passwordFalse, URLs.Images.Icons.x32.passwordTrue))
        _btn_showPasswords.ToolTip = CStr(IIf(hid_showPasswords.Value = "1", _t_hidePasswords, _t_showPasswords))
    End Sub

    ''' <summary>
    ''' This flips the hidden flag between "1" and "0" and updates the button. It then rebinds so
    ''' that rGrid_ItemDataBound re-applies the password masking to every row.
    ''' </summary>
    Protected Sub _btn_showPasswords_Click(sender As Object, e As ImageClickEventArgs) Handles _btn_showPasswords.Click
        hid_showPasswords.Value = CStr(IIf(hid_showPasswords.Value = "1", "0", "1"))
        SetShowPasswordButton()
        rGrid.Rebind()
    End Sub
#End Region

#Region "Grid"

    ''' <summary>
    ''' The second argument to each GridColumn is False for the key-only fields and a right flag for
    ''' the command columns. Edit depends on show rights; activate and delete depend on edit rights.
    ''' </summary>
    Protected Sub rGrid_Init(sender As Object, e As System.EventArgs) Handles rGrid.Init
        _initPage()

        '-GENERAL SETTINGS & ID's:
        SetGeneralSettings(rGrid, True, "Default", 0, 0)
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()
        ImgFolder = URLs.Images.FolderPath
        ImgURLEdit = "ico16_edit.png"
        ImgURLUpdate = "ico16_update.png"
        ImgURLCancel = "ico16_cancel.png"

        '-COLUMNS:
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_GUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_deleted, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_IsSuperAdmin, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_Active, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_Lastname, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_edit, _rightShow, "", 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_setIsActive, _rightEdit, _h_IsActive, 45, GridButtonColumnType.ImageButton _
            , _t_setActivated, "", ""))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_AgentType, True, _h_AgentType, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_LoginName, True, _h_LoginName, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_LoginPsw, True, _h_LoginPsw, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_Firstname, True, _h_Name, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_delete, _rightEdit, "", 1, GridButtonColumnType.ImageButton, _t_delete, _a_delete _
            , "ico16_delete.png"))

        RenderTableView(rGrid.MasterTableView, _gridCols)
        With rGrid.MasterTableView
            ' Only these four values can be read back through DataKeyValues in ItemDataBound and
            ' ItemCommand. Any new key those handlers read must be added here. DataMember tags the
            ' master table so that every handler can ignore other table views. The command row,
            ' which holds the add-new button and the password toggle, appears only with edit
            ' rights.
            .DataKeyNames = New String() {_i_GUID, _i_deleted, _i_Active, _i_IsSuperAdmin}
            .DataMember = _dataMember
            .CommandItemDisplay = IIf(_rightEdit, GridCommandItemDisplay.Top, GridCommandItemDisplay.None)
        End With 'rGrid.MasterTableView

    End Sub

    ''' <summary>
    ''' Only the master table is bound. The agent list is filtered by GetAlphaIndex, with False as
    ''' the first argument.
    ''' </summary>
    Protected Sub rGrid_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        If Not e.IsFromDetailTable Then
            rGrid.DataSource = Queries2.Agents.GetAgents(False, GetAlphaIndex())
        End If
    End Sub

    ''' <summary>
    ''' The password column is visible when the toggle is "1" or the viewer's type compares at or
    ''' above Admin. For example, such a viewer always sees the column, but rGrid_ItemDataBound
    ''' masks every value. A lower viewer sees the column only after toggling on, and then sees the
    ''' real values.
    ''' </summary>
    Protected Sub rGrid_ColumnCreated(sender As Object, e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        If e.OwnerTableView.DataMember = _dataMember Then
            RenderColumnCreated(_gridCols, e.OwnerTableView.Columns, True)
        End If 'e.OwnerTableView.DataMember = _dataMember

        'SHOW PASSWORD COLUMN:
        Dim visible As Boolean = hid_showPasswords.Value = "1" Or vars.agent.AgentType >= AgentType.Admin

        e.OwnerTableView.Columns.FindByUniqueNameSafe(_i_LoginPsw).Visible = visible
    End Sub

    ''' <summary>
    ''' ItemCreated runs on every request, postbacks included, so the add-new link and the password
    ''' toggle button are re-added each time. The add-new window opens the agent form with an empty
    ''' guid, 760 wide.
    ''' </summary>
    Protected Sub rGrid_ItemCreated(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemCreated
        '-ADD NEW CONSTRUCTION:
        If TypeOf e.Item Is GridCommandItem AndAlso e.Item.OwnerTableView.DataMember = _dataMember Then
            Dim htmlEdit As String
            Dim editWinURL As String = String.Format(_editFormURL, "")

            htmlEdit = CStr(OpenWindow(editWinURL, _t_openWindowTitle, 760, "", _hid_AjaxRequestArgs, rGrid, ""))

            RenderCommandRow(e.Item, True, _t_addNew, "ico32_add.png", htmlEdit, _btn_showPasswords)
        End If 'TypeOf e.Item Is GridCommandItem AndAlso e.Item.OwnerTableView.DataMember = _dataMember
    End Sub

    ''' <summary>
    ''' The displayed agent type comes only from the IsSuperAdmin key: True gives SuperAdmin,
    ''' anything else gives Admin. That name then overwrites whatever the AgentType column held.
    ''' </summary>
    Protected Sub rGrid_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemDataBound

        If TypeOf e.Item Is GridDataItem AndAlso e.Item.OwnerTableView.DataMember = _dataMember Then
            '-GET DATA FROM THE RADGRID
            Dim agType As AgentType
            Dim guid As String
            Dim item As GridDataItem = CType(e.Item, GridDataItem)

            guid = CStr(item.OwnerTableView.DataKeyValues(item.ItemIndex)(_i_GUID))
            agType = CType(IIf(CBool(item.OwnerTableView.DataKeyValues(item.ItemIndex)(_i_IsSuperAdmin)), AgentType.SuperAdmin, AgentType.Admin), AgentType)

            'ADJUST DISPLAYED VALUES:
            '-CREATE EDIT URL:
            Dim editWinURL As String = String.Format(_editFormURL, guid)

            '-SET EDIT BUTTON:
            item(_c_edit).Text = HTML.ImageTag(URLs.Images.Icons.x16.edit, _t_edit, CStr(OpenWindow(editWinURL, _t_openWindowTitle, 760, "", _hid_AjaxRequestArgs, rGrid, "")), "")

            '-SET SUPER-ADMIN CHECKED IMAGE:
            If agType < vars.agent.AgentType Then
                Dim imgCheck As New Image
                imgCheck.ImageUrl = URLs.Images.Icons.x16.true_
                With item
                    .Item(_c_delete).Controls.Clear()
                    .Item(_c_delete).CssClass = ""
                    .Item(_c_setIsActive).Controls.Clear()
                    .Item(_c_setIsActive).CssClass = ""
                    .Item(_c_setIsActive).Controls.Add(imgCheck)
                End With
            Else
                SetActivateButton(item, _c_setIsActive, _i_Active, URLs.Images.Icons.x16.true_false, _t_setActivated, _t_setDesactivated, _rAjaxManager, _rAjaxLoadPanelSmall)
            End If

            '-SET AGENT TYPE:
            item(_i_AgentType).Text = System.Enum.GetName(GetType(AgentType), agType)

            '-MASK LoginPsw WHEN HID IS FALSE:
            If hid_showPasswords.Value <> "1" OrElse vars.agent.AgentType >= AgentType.Admin Then
                item(_i_LoginPsw).Text = "******"
            End If 'hid_showPasswords.Value

            '-Concatenate FirstName and Lastname into the name column:
            Dim firstname As String = item(_i_Firstname).Text
            Dim lastname As String = item(_i_Lastname).Text
            ' The Lastname column is hidden. Its text is folded into the visible name column, for
            ' example "Anna" and "Berg" become "Anna Berg".
            item(_i_Firstname).Text = String.Format("{0} {1}", firstname, lastname)
        End If 'TypeOf e.Item Is GridDataItem AndAlso e.Item.OwnerTableView.DataMember = _dataMember
    End Sub

    Protected Sub rGrid_ItemCommand(source As Object, e As GridCommandEventArgs) Handles rGrid.ItemCommand

        '-GET KEY VALUES:
        Dim table As AutoprovConsts.dbTables
        Dim guid As String
        Dim saveOK As Boolean = False
        guid = ""

        ' Command items, such as the add-new row, have ItemIndex -1. For those the guid stays
        ' empty.
        If e.Item.ItemIndex > -1 Then guid = CStr(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)(_i_GUID))

        table = AutoprovConsts.dbTables.Agents
        Dim val As Integer
        Dim command As String = e.CommandName
        ' Delete, restore, remove and activate commands need edit rights and a real data row. They
        ' are dropped silently for rows that compare below the viewer, using the same
        ' IsSuperAdmin-derived type as the display code.
        If command = _c_delete OrElse command = _c_restore OrElse command = _c_remove OrElse command = _c_setIsActive Then
            If Not _rightEdit OrElse e.Item.ItemIndex < 0 Then Exit Sub
            If CType(IIf(CBool(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)(_i_IsSuperAdmin)), AgentType.SuperAdmin, AgentType.Admin), AgentType) < vars.agent.AgentType Then Exit Sub
        End If
        Select Case command
            Case "InitInsert"
                ' Clearing the edit indexes keeps an insert from opening while a row is in edit
                ' mode, and the edit case below cancels insert mode the same way.
                e.Item.OwnerTableView.OwnerGrid.EditIndexes.Clear()

            Case _c_edit
                e.Item.OwnerTableView.IsItemInserted = False

            Case _c_delete
                saveOK = Queries2.Common.SetAsDeleted(table, guid, _i_GUID)

            Case _c_restore
                saveOK = Queries2.Common.SetAsRestored(table, guid, _i_GUID)

            Case _c_remove
                ' The row is only hard-deleted after TryDeleteAgent returns True. Otherwise the
                ' refusal dialog appears and saveOK stays False, so nothing is rebound.
                If Queries2.Agents.TryDeleteAgent(guid) Then
                    saveOK = Queries2.Common.DELETE_FROM_TABLE("editor_system_agents: rGrid_ItemCommand()", table, guid, _i_GUID)
                Else
                    ShowDialogBox(_a_cannotDeleteAgent, False, 0)
                End If 'Queries2.Agents.TryDeleteAgent(guid)

            Case _c_setIsActive
                ' Flips the stored Active flag. A currently active row writes 0 and an inactive
                ' one writes 1.
                val = CInt(IIf(CBool(GetKeyValue(e.Item, _i_Active)), 0, 1))
                saveOK = Queries2.Common.SetSingleValue(table, guid, _i_Active, val)

        End Select 'command

        ' Only a successful write rebinds the grid and shows the saved dialog. Edit and InitInsert
        ' never set saveOK.
        If saveOK Then
            e.Item.OwnerTableView.OwnerGrid.Rebind()
            ShowDialogBox(_a_dataSaved, True, 3)
        End If 'saveOK

    End Sub

#End Region 'Grid

End Class
