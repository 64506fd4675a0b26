' Code-behind for a popup editor that lists, adds, edits and deletes parameter records of one
' scheme. The scheme GUID comes from the sid query string and is kept in the hid_SchemeGUID hidden
' field across postbacks. _initPage loads session variables, rights and localized strings once,
' from whichever of Page_Init or rGrid_Init runs first, and rGrid_Init then builds the grid
' columns from them. The grid loads rows through NeedDataSource, reshapes the params text and
' active flag in ItemDataBound, and saves or deletes in ItemCommand, rebinding after success;
' Page_Unload writes the session variables back.
Imports HelpersObnorelPublic
Imports HelpersObnorelTelerik
Imports Telerik.Web.UI
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class editor_phone_params_params
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Per-user state read from the session key SessionVariables and stored back in Page_Unload.
    ''' </summary>
    Protected vars As SessionVars

#Region "- - -[system stuffs]- - -"

    ''' <summary>
    ''' _pageInitialized makes _initPage do its work once per page instance, even though both
    ''' Page_Init and rGrid_Init call it.
    ''' </summary>
    Private _pageInitialized As Boolean = False, _rightShow As Boolean, _rightEdit As Boolean
    ''' <summary>
    ''' Column definitions filled in rGrid_Init; the same list is used both by RenderTableView and
    ''' by rGrid_ColumnCreated.
    ''' </summary>
    Private _gridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
    Private _rAjaxManager As RadAjaxManager, _rAjaxLoadPanel As RadAjaxLoadingPanel

    Private Const _dataMember As String = "Params"
    ''' <summary>
    ''' These command names are compared in ItemCommand and also serve as the column names used to
    ''' reach cells, as in item.Item(_c_Edit).
    ''' </summary>
    Private Const _c_Edit As String = "COMMAND_Edit", _c_Delete As String = "COMMAND_Delete"
    ''' <summary>
    ''' Field names of the data rows; GUID and boolActive are also the grid's data keys.
    ''' </summary>
    Private Const _i_GUID As String = "GUID", _i_boolActive As String = "boolActive", _i_params As String = "params"

    Private _t_addNew As String,
            _t_edit As String, _t_setActivated As String, _t_setDesactivated As String,
            _t_delete As String, _t_restore As String, _t_remove As String,
            _a_delete As String, _a_remove As String, _a_dataSaved As String, _t_noRecords As String

    Private _h_active As String, _h_params As String

    Private _e_checkInput As String, _e_emptyParams As String
#End Region

    Private Sub _initPage()
        If Not _pageInitialized Then
            _pageInitialized = True
            vars = Session("SessionVariables")
            ' Response.Redirect with one argument ends the request, so when there is no session
            ' state or the agent GUID is empty, nothing after this line runs.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")

            With vars.agent
                ' _rightEdit decides whether the edit, active and delete columns are enabled and
                ' whether the add command row appears.
                _rightShow = PageRights.HasRight(vars.agent, 41)
                _rightEdit = PageRights.HasRight(vars.agent, 42)
                PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
            End With

            LoadLabels()
        End If
    End Sub

    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        _initPage()
    End Sub

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' LoadAjax runs on every request, postbacks included, so the grid's AJAX setting is
        ' registered each time.
        LoadAjax()

        If Not IsPostBack Then
            ' The sid query value is read only on the first request; on postbacks the hidden
            ' field's posted value carries the scheme GUID.
            hid_SchemeGUID.Value = Request.QueryString.Item("sid")
            If hid_SchemeGUID.Value = "" Then
                PageRights.ClearPageControls("")
            End If
        End If
    End Sub

    Protected Sub Page_Unload(sender As Object, e As System.EventArgs) Handles Me.Unload
        ' Storing vars again keeps any change made during the request in the session.
        If vars IsNot Nothing Then Session("SessionVariables") = vars
    End Sub

#Region "- - -[load page content]- - -"

    Private Sub LoadLabels()
        Dim rm = Resources.GetResourceManager(vars.Language),
            pre As String = "editor_builder_phone_params_params", suf As String = ""
        ' Strings are looked up in the user's language by prefix, suffix and entry number; entry 1
        ' is passed to SetGridStrings along with the grid text fields.
        Dim tag As String = Resources.GetString(rm, pre, suf, 1, False)

        Resources.SetGridStrings(rm, tag, _t_addNew, _t_edit, "", "", _t_delete, _a_delete, _t_restore, _t_remove, _a_remove,
                                 _t_setActivated, _t_setDesactivated, _a_dataSaved, _t_noRecords)

        ' Entries 6 and 7 supply the dialog text shown when input is invalid and the message for
        ' empty params, both used by ItemCommand.
        _e_checkInput = Resources.GetString(rm, pre, suf, 6, True)
        _e_emptyParams = Resources.GetString(rm, pre, suf, 7, True)

        ' Entries 11 and 12 are the column headers for the active flag and params text; they must
        ' be loaded before rGrid_Init builds the columns.
        _h_active = Resources.GetString(rm, pre, suf, 11, True)
        _h_params = Resources.GetString(rm, pre, suf, 12, True)
    End Sub
    Private Sub LoadAjax()
        ' The AJAX manager and loading panel belong to the master page, so they are found by ID on
        ' each request.
        _rAjaxManager = CType(Master.FindControl("rAjaxManager"), RadAjaxManager)
        _rAjaxLoadPanel = CType(Master.FindControl("rAjaxLoadPanel"), RadAjaxLoadingPanel)

        ' With rGrid as both trigger and target, the grid refreshes itself through AJAX and shows
        ' the loading panel meanwhile.
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, _rAjaxLoadPanel)
    End Sub
#End Region


#Region "- - -[RadGrid - UserInfo]- - -"

    Protected Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init
        ' A child control's Init fires before the page's Init, so _initPage is called here to have
        ' rights and labels ready before the columns are defined.
        _initPage()

        HelpersObnorelTelerik.RadGrid.SetGeneralSettings(rGrid, True, "Default", 0, 0)
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()

        HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
        HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
        HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"

        ' The columns are hidden GUID, edit button, active flag, params text and delete button;
        ' the edit, active and delete columns take _rightEdit where GUID passes False and params
        ' passes True.
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_GUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_Edit, _rightEdit, 1, GridButtonColumnType.ImageButton, _t_edit))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_boolActive, _rightEdit, _h_active, 1))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_params, True, _h_params, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_Delete, _rightEdit, "", 1, GridButtonColumnType.ImageButton, _t_delete, _a_delete, "ico16_delete.png"))

        HelpersObnorelTelerik.RadGrid.RenderTableView(rGrid.MasterTableView, _gridCols)

        With rGrid.MasterTableView
            ' Declaring GUID as a data key lets ItemCommand read the clicked row's GUID through
            ' GetKeyValue.
            .DataKeyNames = {_i_GUID, _i_boolActive}
            .DataMember = _dataMember
            ' IIf returns Object, and the result is converted to the enum on assignment; without
            ' edit right the add row is not shown.
            .CommandItemDisplay = IIf(_rightEdit, GridCommandItemDisplay.Top, GridCommandItemDisplay.None)
            .EditFormSettings.ColumnNumber = 3
            .EditMode = GridEditMode.EditForms
        End With
    End Sub

    Protected Sub rGrid_NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        ' Reloads the current scheme's params rows whenever the grid needs data, including after
        ' each Rebind in ItemCommand.
        rGrid.DataSource = Queries2.Params.getParams_DT(hid_SchemeGUID.Value, AutoprovConsts.ParamsTypes.none, False)
    End Sub

    Protected Sub rGrid_ColumnCreated(sender As Object, e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        ' Applies the matching settings from _gridCols to each column as the grid creates it.
        HelpersObnorelTelerik.RadGrid.RenderColumnCreated(_gridCols, e.OwnerTableView.Columns, True)
    End Sub

    Protected Sub rGrid_ItemCreated(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemCreated
        If TypeOf e.Item Is GridCommandItem Then HelpersObnorelTelerik.RadGrid.RenderCommandRow(e.Item, _t_addNew, "", "ico32_add.png")
    End Sub

    Protected Sub rGrid_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            Dim item As GridDataItem = CType(e.Item, GridDataItem)
            If item.IsInEditMode Then
                ' In edit mode the params text is shown in a wide multi-line box, with one entry
                ' per line; ItemCommand removes these breaks again before saving.
                item.Item(_c_Edit).Width = Unit.Pixel(35)

                Dim editItem As GridEditableItem = CType(e.Item, GridEditableItem)
                Dim editMan As GridEditManager = editItem.EditManager
                With CType(editMan.GetColumnEditor(_i_params), GridTextBoxColumnEditor).TextBoxControl
                    .TextMode = TextBoxMode.MultiLine
                    .Columns = 120
                    .Rows = 18
                    Dim t As String = .Text
                    ' Puts a line break after each separator, so "a::b" becomes "a::", a newline,
                    ' then "b".
                    t = Replace(t, "::", "::" & Environment.NewLine)
                    .Text = t
                End With
            Else
                Dim t As String = item.Item(_i_params).Text
                ' The grid shows "&nbsp;" for an empty cell, and encoding it would print the
                ' entity as text. Encoding happens before the "<br>" tags are inserted, so those
                ' tags are the only markup in the cell.
                If t <> "&nbsp;" Then t = Server.HtmlEncode(t)
                ' Newlines and separators become br tags after encoding, so "x<y::z" is shown as
                ' "x&lt;y::<br>z".
                t = Replace(t, Environment.NewLine, "<br>")
                t = Replace(t, "::", "::<br>")
                item.Item(_i_params).Text = t

                ' The boolActive cell holds a CheckBox as its first control; its state picks the
                ' icon, so True gives "true" in the format string, and the tooltip names the
                ' opposite state.
                Dim isActive As Boolean = CType(item.Item(_i_boolActive).Controls(0), CheckBox).Checked

                Dim img As String = String.Format(Consts.URLs.Images.Icons.x16.true_false, CType(isActive, String).ToLower)
                Dim tooltip As String = IIf(isActive, _t_setDesactivated, _t_setActivated)

                ' The checkbox is removed so that only the image tag set through Text is rendered
                ' in the cell.
                item.Item(_i_boolActive).Controls.Clear()
                item.Item(_i_boolActive).Text = HTML.ImageTag(img, tooltip, "", "")
            End If
        End If
    End Sub

    Protected Sub rGrid_ItemCommand(source As Object, e As Telerik.Web.UI.GridCommandEventArgs) Handles rGrid.ItemCommand
        Dim schemeGUID As String = hid_SchemeGUID.Value
        Dim GUID As String = ""
        Dim Success = False

        ' Command-row and insert-form items have index -1, which leaves GUID empty; the save
        ' branch then treats the record as new.
        If e.Item.ItemIndex > -1 Then
            GUID = HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item, _i_GUID)
        End If

        Select Case e.CommandName
            Case "InitInsert"
                ' Starting an insert closes any rows in edit mode, so an insert form and an edit
                ' form are never open together.
                CType(e.Item.OwnerTableView, GridTableViewBase).OwnerGrid.EditIndexes.Clear()

            Case _c_Edit
                ' Opening an edit form closes a pending insert form.
                e.Item.OwnerTableView.IsItemInserted = False

            Case "PerformInsert", "Update"
                Dim _value As String = ""
                Dim NewValues As New Hashtable()

                e.Item.OwnerTableView.ExtractValuesFromItem(NewValues, e.Item)

                If GUID = "" Then
                    GUID = Common.NewGUID(32)
                End If
                Dim boolActive As Integer = 0
                ' A checked box stores 1 and anything else stores 0; an unset value converts to
                ' False in Visual Basic.
                If NewValues(_i_boolActive) Then boolActive = 1
                Dim areaID As Integer = -1
                Dim params As String = NewValues(_i_params)
                ' Removes the line breaks added after separators when the edit form was bound, so
                ' "a::" followed by a newline and "b" is stored as "a::b".
                params = Replace(params, "::" & vbCrLf, "::")
                Dim boolError As Boolean = False
                Dim aErrors As New ArrayList
                ' Replace returns Nothing for a Nothing input, and Nothing equals "" in Visual
                ' Basic, so a missing value is also caught; cancelling keeps the form open with
                ' the entered text.
                If params = "" Then
                    boolError = True
                    aErrors.Add(_e_emptyParams)
                End If
                If boolError Then
                    e.Canceled = True
                    Notification.DialogBox.ShowDialogBox(_e_checkInput, False, 0)
                Else
                    Success = Queries2.Params.Save(GUID, schemeGUID, boolActive, AutoprovConsts.ParamsTypes.none, "", params, areaID, 0, False)
                End If

            Case _c_Delete
                ' Deletes the row of the presetsParams table whose GUID column matches the clicked
                ' row.
                Success = Queries2.Common.DELETE_FROM_TABLE("", AutoprovConsts.dbTables.presetsParams, GUID, _i_GUID)
        End Select

        ' Only a successful save or delete rebinds the grid, which raises NeedDataSource to reload
        ' the rows, and shows the saved notice; InitInsert and Edit leave Success False.
        If Success Then
            CType(e.Item.OwnerTableView, GridTableViewBase).OwnerGrid.Rebind()
            Notification.DialogBox.ShowDialogBox(_a_dataSaved, True, 3)
        End If
    End Sub

#End Region

End Class
