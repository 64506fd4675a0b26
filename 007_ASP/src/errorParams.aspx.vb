' Lists the parameter sets attached to error-message types in a RadGrid and lets users with the
' edit right change them. _initPage loads session data, rights and resource labels once per
' request. Because child controls initialize before the page, rGrid_Init normally triggers it
' before Page_Init does. rGrid_Init then defines the columns, and NeedDataSource fetches the rows.
' ItemDataBound formats display rows and edit forms, and ItemCommand sends inserts and updates
' through rGridSave, which validates and writes. The language code is fixed: it is shown as
' "default" and always stored as "0".
Option Strict Off

Imports System.Web.UI.WebControls

Partial Public Class editor_phone_params_errorParams
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents rGrid As Telerik.Web.UI.RadGrid
    Protected vars As SessionVars

    'Instance variables:
#Region "Global Vars"
    ''' <summary>
    ''' Guards _initPage so the second call, from either Page_Init or rGrid_Init, does nothing.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    Private _rightAddNew As Boolean
    Private _rightShow As Boolean
    Private _rightEdit As Boolean
    Private _rightDelete As Boolean

    ''' <summary>
    ''' Filled in rGrid_Init and read again by rGrid_ColumnCreated, so both work on the same column
    ''' definitions.
    ''' </summary>
    Private _gridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)

    ''' <summary>
    ''' "Params" is the master table's data member. "Messages" is the lookup data member behind the
    ''' message-type column.
    ''' </summary>
    Private Const _dataMemberParams As String = "Params"
    Private Const _dataMemberMessages As String = "Messages"

    ''' <summary>
    ''' _c_Edit is used both as the edit command name and as the edit column's unique name (see
    ''' rGridItemDataBoundEdit).
    ''' </summary>
    Private Const _c_Edit As String = "COMMAND_Edit"
    Private Const _c_setIsActive As String = "COMMAND_SetIsActive"

    ''' <summary>
    ''' These names serve as column names, data-key names and keys into the extracted values in
    ''' rGridSave.
    ''' </summary>
    Private Const _i_GUID As String = "GUID"
    Private Const _i_boolActive As String = "boolActive"
    Private Const _i_lcid As String = "lcid"
    Private Const _i_messageType As String = "messageType"
    Private Const _i_params As String = "params"
#End Region

    '### Strings ###
#Region "Strings"
    Private _t_pageTitle As String
    Private _t_activeParams As String
    Private _t_notActiveParams As String

    Private _t_addNew As String
    Private _t_edit As String
    Private _t_setActivated As String
    Private _t_setDesactivated As String
    Private _t_delete As String
    Private _t_restore As String
    Private _t_remove As String
    Private _a_delete As String
    Private _a_remove As String
    Private _a_dataSaved As String
    Private _t_noRecords As String

    Private _h_active As String
    Private _h_lcid As String
    Private _h_messageType As String
    Private _h_params As String

    Private _e_checkInput As String
    Private _e_emptyLCID As String
    Private _e_emptyParams As String
    Private _e_existingLCID As String
#End Region

#Region "Properties"
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
#End Region

#Region "Page Load"
    ''' <summary>
    ''' Must run before any column or label is used, since the columns depend on the rights and
    ''' labels set here.
    ''' </summary>
    Private Sub _initPage()
        If Not _pageInitialized Then
            _pageInitialized = True

            vars = CType(Session("SessionVariables"), SessionVars)
            ' With a single argument, Response.Redirect ends the request, so the rights checks
            ' below are not reached without a session and agent.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then
                Response.Redirect("../../editor/builder/error.aspx")
            End If

            Dim agent As HelpersObnorelPublic.Structures.Agent = vars.agent
            _rightShow = HelpersObnorelPublic.PageRights.HasRight(agent, AutoprovConsts.AgentRights.editor_builder_phone_params_errorParams_show)
            _rightEdit = HelpersObnorelPublic.PageRights.HasRight(agent, AutoprovConsts.AgentRights.editor_builder_phone_params_errorParams_edit)
            ' Add and delete rights simply mirror the edit right on this page.
            _rightAddNew = _rightEdit
            _rightDelete = _rightEdit
            HelpersObnorelPublic.PageRights.HasPageRights(agent, _rightShow, _rightEdit, "You are not allowed to see this page!")

            'Load page labels
            LoadLabels()

            Helpers.Common.SetPageTitle(_t_pageTitle)
        End If
    End Sub

    ''' <summary>
    ''' Usually a no-op, because rGrid_Init has already called _initPage.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        Call _initPage()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Load all AJAX settings after initialization AND loading
        Call LoadAjax()
    End Sub

    Protected Sub Page_Unload(sender As Object, e As System.EventArgs) Handles Me.Unload
        ' Stores vars back into the session on every request where it was loaded.
        If Not vars Is Nothing Then Session("SessionVariables") = vars
    End Sub

    ''' <summary>
    ''' Every label comes from one resource entry, textID, and the number picks the sub-entry.
    ''' Sub-entry 1 gives a code that SetGridStrings uses together with the grid text fields.
    ''' </summary>
    Private Sub LoadLabels()
        Dim currCode As String
        Dim textID As String
        Dim replaceValues As String

        ' Depends on vars, so it only works after _initPage has read the session.
        Dim rManLang As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
        textID = "editor_builder_phone_params_errorParams"
        replaceValues = ""

        currCode = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 1, False)
        HelpersObnorelPublic.Resources.SetGridStrings(rManLang, currCode, _t_addNew, _t_edit, "", "", _t_delete, _a_delete, _t_restore, _t_remove, _a_remove, _t_setActivated, _t_setDesactivated, _a_dataSaved, _t_noRecords)

        'Set page label variables
        _t_pageTitle = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 2, True)

        'Headers
        _t_activeParams = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 4, True)
        _t_notActiveParams = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 5, True)

        'Error Messages
        _e_checkInput = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 6, True)
        _e_emptyLCID = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 7, True)
        _e_emptyParams = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 8, True)
        _e_existingLCID = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 9, True)

        _h_active = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 11, True)
        _h_lcid = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 12, True)
        _h_messageType = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 13, True)
        _h_params = HelpersObnorelPublic.Resources.GetString(rManLang, textID, replaceValues, 14, True)
    End Sub
#End Region

#Region "AJAX Settings"
    ''' <summary>
    ''' Needs the master page to contain controls with IDs "rAjaxManager" and "rAjaxLoadPanel".
    ''' rGrid is both the trigger and the updated control, so grid postbacks refresh only the grid
    ''' and show the loading panel.
    ''' </summary>
    Private Sub LoadAjax()
        With Master
            Dim AjaxMan As Telerik.Web.UI.RadAjaxManager = .FindControl("rAjaxManager")
            Dim LoadingPanel As Telerik.Web.UI.RadAjaxLoadingPanel = .FindControl("rAjaxLoadPanel")

            AjaxMan.AjaxSettings.AddAjaxSetting(rGrid, rGrid, LoadingPanel)
        End With
    End Sub
#End Region

#Region "rGrid Dept"
    'On Init
    Protected Sub rGrid_Init(sender As Object, e As System.EventArgs) Handles rGrid.Init
        ' The first caller of _initPage in a request, because the grid's Init fires before the
        ' page's.
        Call _initPage()

        'The following code is necessary for the COL template to work:
        HelpersObnorelTelerik.RadGrid.SetGeneralSettings(rGrid, True, "Default", 0, 0)                 'Service procedure
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()                                         'Defines the CSS styles

        HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
        HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
        HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"

        'COLUMNS
        '[Hidden]
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_GUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

        '[Static]
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_Edit, _rightEdit, 1, Telerik.Web.UI.GridButtonColumnType.ImageButton, _t_edit))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_boolActive, _rightEdit, _h_active, 1))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_lcid, True, _h_lcid, 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        ' The message type is shown through the "Messages" lookup, with "Message" as the displayed
        ' field.
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_messageType, True, _h_messageType, 1, _dataMemberMessages, _i_messageType, "Message", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_params, True, _h_params, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

        'Create the columns in the GridView
        HelpersObnorelTelerik.RadGrid.RenderTableView(rGrid.MasterTableView, _gridCols)

        With rGrid.MasterTableView
            ' GUID and boolActive are stored as data keys. ItemCommand and ItemDataBound read the
            ' GUID back by item index.
            .DataKeyNames = New String() {_i_GUID, _i_boolActive}
            .DataMember = _dataMemberParams

            ' No command item is rendered, so there is no built-in add-new button. Rows are
            ' changed through the edit column.
            .CommandItemDisplay = Telerik.Web.UI.GridCommandItemDisplay.None
            .EditMode = Telerik.Web.UI.GridEditMode.EditForms
        End With
    End Sub

    'On NeedDataSource
    Protected Sub rGrid_NeedDataSource(source As Object, e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        ' Loads only parameters of the error-message type. DataMember "Params" selects the table
        ' from the returned data.
        rGrid.DataSource = Queries2.Params.getParams_DS("", AutoprovConsts.ParamsTypes.ParamsOnErrorMessages, False)
    End Sub

    'On Column Created
    Protected Sub rGrid_ColumnCreated(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        ' Applies the column settings only to the master table, not to other tables that use the
        ' "Messages" lookup.
        If e.OwnerTableView.DataMember = _dataMemberParams Then
            HelpersObnorelTelerik.RadGrid.RenderColumnCreated(_gridCols, e.OwnerTableView.Columns, True)
        End If
    End Sub

    '####### gridRowType: GridItem #######
    'ItemCreated
    Protected Sub rGrid_ItemCreated(sender As Object, e As Telerik.Web.UI.GridItemEventArgs) Handles rGrid.ItemCreated
    End Sub

    'ItemDataBound
    Protected Sub rGrid_ItemDataBound(sender As Object, e As Telerik.Web.UI.GridItemEventArgs) Handles rGrid.ItemDataBound
        ' Header, footer and other non-data items are skipped. Edit-mode items get their editors
        ' configured, and normal rows get display formatting.
        If TypeOf e.Item Is Telerik.Web.UI.GridDataItem Then
            Dim dItem As Telerik.Web.UI.GridDataItem = e.Item

            If dItem.IsInEditMode Then
                Call rGridItemDataBoundEdit(dItem)
            Else
                Call rGridItemDataBound(dItem)
            End If
        End If
    End Sub

    'On ItemCommand
    Protected Sub rGrid_ItemCommand(source As Object, e As Telerik.Web.UI.GridCommandEventArgs) Handles rGrid.ItemCommand
        Dim currGUID As String = ""
        Dim dbOK As Boolean = False

        ' Items with no row, such as an insert form, have ItemIndex -1. currGUID then stays "" and
        ' rGridSave creates a new key.
        If e.Item.ItemIndex > -1 Then currGUID = e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)(_i_GUID)

        Select Case e.CommandName
            Case Telerik.Web.UI.RadGrid.InitInsertCommandName
                'Disabling the grid becaus ethe edit button work only on itemdatabound:
                e.Item.OwnerTableView.OwnerGrid.EditIndexes.Clear()

            Case _c_Edit
                ' Closes an open insert form, so only the edit form is shown.
                e.Item.OwnerTableView.IsItemInserted = False

            Case Telerik.Web.UI.RadGrid.PerformInsertCommandName, Telerik.Web.UI.RadGrid.UpdateCommandName
                Dim gridErrors As New ArrayList()

                Call rGridSave(currGUID, e.Item, gridErrors)

                dbOK = (gridErrors.Count = 0)
                If gridErrors.Count > 0 Then
                    ' Cancelling keeps the form open so the user can correct the input. The errors
                    ' are shown joined by "<br>".
                    e.Canceled = True
                    HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(HelpersObnorelPublic.Common.ArrayToString(gridErrors, "<br>"), False, 0)
                End If
        End Select

        ' dbOK can only be True after an insert or update with no errors. Rebinding reloads the
        ' saved data.
        If dbOK Then
            e.Item.OwnerTableView.OwnerGrid.Rebind()
            HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(_a_dataSaved, True, 3)
        End If
    End Sub

    Private Sub rGridItemDataBound(ByVal dItem As Telerik.Web.UI.GridDataItem)
        '##########################################################################################
        '##########                         UPDATE FOR EACH PAGES                        ##########
        'Define and set the right KEY variable 

        Dim key As String = dItem.OwnerTableView.DataKeyValues(dItem.ItemIndex)(_i_GUID)

        'Text Variables
        Dim imgLink As String
        Dim imgTitle As String
        Dim boolIsActive As Boolean

        ' Turns stored text into HTML breaks. For example, "a::" + NewLine + "b" becomes
        ' "a::<br><br>b" after the first two replaces. The third replace collapses that to
        ' "a::<br>b".
        Dim params As String = dItem.Item(_i_params).Text
        params = Replace(params, Environment.NewLine, "<br>")
        params = Replace(params, "::", "::<br>")
        params = Replace(params, "<br><br>", "<br>")
        dItem.Item(_i_params).Text = params

        ' Always shows "default", matching the fixed lcid "0" that rGridSave stores.
        dItem.Item(_i_lcid).Text = "default"

        ' Reads the bound checkbox in boolActive. Its value, lower-cased to "true" or "false",
        ' fills the icon URL. The title names the opposite action, since a click would toggle the
        ' state.
        boolIsActive = CType(dItem.Item(_i_boolActive).Controls(0), System.Web.UI.WebControls.CheckBox).Checked
        imgLink = String.Format(Consts.URLs.Images.Icons.x16.true_false, CType(boolIsActive, String).ToLower)
        imgTitle = IIf(boolIsActive, _t_setDesactivated, _t_setActivated)

        ' The controls are cleared first so that the image tag in Text renders instead of the
        ' checkbox.
        dItem.Item(_i_boolActive).Controls.Clear()
        dItem.Item(_i_boolActive).Text = HelpersObnorelPublic.HTML.ImageTag(imgLink, imgTitle, "", "")


    End Sub

    Private Sub rGridItemDataBoundEdit(ByVal dItem As Telerik.Web.UI.GridDataItem)
        Dim isLowAgentType As Boolean = vars.agent.AgentType < 2
        Dim key As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(dItem, _i_GUID)
        Dim FieldType As String = ""

        dItem.Item(_c_Edit).Width = Unit.Pixel(35)

        With DirectCast(dItem, Telerik.Web.UI.GridEditableItem).EditManager
            ' The language cannot be edited here; it is shown disabled as "default".
            With DirectCast(.GetColumnEditor(_i_lcid), Telerik.Web.UI.GridTextBoxColumnEditor).TextBoxControl
                .Columns = 8
                .Text = "default"
                .Enabled = False
            End With

            With DirectCast(.GetColumnEditor(_i_params), Telerik.Web.UI.GridTextBoxColumnEditor).TextBoxControl
                .TextMode = TextBoxMode.MultiLine
                .Columns = 120
                .Rows = 25

                Dim params As String = .Text
                ' Puts a line break after each "::" for editing. rGridSave removes "::" + vbCrLf
                ' again, so on Windows "a::b" opens as two lines and saves back as "a::b".
                params = Replace(params, "::", "::" & Environment.NewLine)
                .Text = params
            End With
        End With
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Adds messages to errors and saves only when none were added. The caller treats an empty list
    ''' as success.
    ''' </summary>
    Private Sub rGridSave(ByVal theGUID As String, ByVal gItem As Telerik.Web.UI.GridItem, ByRef errors As ArrayList)
        Dim dbOK As Boolean = False
        Dim newValues As New Hashtable
        ' Reads the submitted editor values, keyed by column name.
        gItem.OwnerTableView.ExtractValuesFromItem(newValues, gItem)

        ' An empty GUID means an insert, so the new record gets a fresh key from NewGUID.
        If theGUID = "" Then theGUID = HelpersObnorelPublic.Common.NewGUID(32)

        'Get the User Data From the Page
        Dim iboolActive As Integer = 0
        ' The checkbox value is stored as 1 or 0.
        If CBool(newValues(_i_boolActive)) Then iboolActive = 1

        Dim ilcid As String = "0"
        Dim imessageType As String = newValues(_i_messageType)
        Dim iparams As String = newValues(_i_params)

        'Remove carriage returns
        iparams = Replace(iparams, "::" & vbCrLf, "::")

        'Basic Error Handling
        Dim hasError As Boolean = False
        If ilcid = "" Then
            hasError = True
            errors.Add(_e_emptyLCID)
        End If

        If iparams = "" Then
            hasError = True
            errors.Add(_e_emptyParams)
        End If

        ' Asks ExistingValue whether the Params table already holds this lcid and message type
        ' together, passing theGUID of the record being saved. Since lcid is always "0", matches
        ' depend on the message type alone.
        If Queries2.Common.ExistingValue(theGUID, AutoprovConsts.dbTables.Params, _i_lcid, ilcid, GetType(String), _i_messageType, imessageType, GetType(Integer)) Then
            errors.Add(_e_existingLCID)
        End If

        'Insert into the DB
        If errors.Count = 0 Then
            ' Runs only when every check passed. A failed save is reported through the general
            ' check-input message.
            dbOK = Queries2.Params.Save(theGUID, "", iboolActive, AutoprovConsts.ParamsTypes.ParamsOnErrorMessages, ilcid, iparams, CInt(imessageType), 0, False)
            If Not dbOK Then errors.Add(_e_checkInput)
        End If
    End Sub

#End Region

End Class
