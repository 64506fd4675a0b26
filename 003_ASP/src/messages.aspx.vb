' Lists, adds and edits message records in a Telerik RadGrid, and renders each stored message XML
' as a formatted title and body. `_initPage` runs once per request from whichever Init fires first
' and loads the session object, access rights and localized strings that the grid setup then
' relies on. `rGrid_Init` builds the column list from those rights and strings, and `Page_Load`
' registers the grid for Ajax updates. Rows come from `Messages.getMessages` on every
' `NeedDataSource`, `ItemDataBound` reshapes display cells or sizes edit controls, and
' `ItemCommand` validates edited values before `Messages.Save`, rebinding on success.
Imports System.Data
Imports System.IO
Imports System.Xml
Imports Telerik.Web.UI
Imports TelerikStyle = HelpersObnorelTelerik.Style
Imports TelerikGrid = HelpersObnorelTelerik.RadGrid
Imports ObnorelResources = HelpersObnorelPublic.Resources
Imports HelpersObnorelPublic.Resources
Imports Messages = AutoprovLibs.v2.Queries2.Messages
Imports AutoprovConstants = AutoprovConsts

Partial Public Class editor_phone_params_messages
    Inherits System.Web.UI.Page

    Protected WithEvents rGrid As RadGrid
    Protected vars As SessionVars
    ''' <summary>
    ''' Guard flag so `_initPage` does its work only once, although both `Page_Init` and
    ''' `rGrid_Init` call it.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    Private _rightShow As Boolean
    Private _rightEdit As Boolean
    ''' <summary>
    ''' Filled once in `rGrid_Init` and read again by `rGrid_ColumnCreated`, so both see the same
    ''' column definitions.
    ''' </summary>
    Private _gridCols As New List(Of TelerikGrid.GridColumn)
    Private _rAjaxManager As RadAjaxManager
    Private _rAjaxLoadPanel As RadAjaxLoadingPanel
    ''' <summary>
    ''' `DataMember` of the master table view; `rGrid_ColumnCreated` checks it so column rendering
    ''' applies only to that view.
    ''' </summary>
    Private Const _dmMessages As String = "Messages"
    ''' <summary>
    ''' Data member named as the source for the message type drop-down column, paired with its
    ''' `value` and `name` fields.
    ''' </summary>
    Private Const _dmMessageTypes As String = "MessageTypes"
    Private Const _c_Edit As String = "COMMAND_Edit"
    Private Const _i_GUID As String = "GUID"
    Private Const _i_Active As String = "Active"
    Private Const _i_boolActive As String = "boolActive"
    Private Const _i_messageType As String = "messageType"
    Private Const _i_LCID As String = "LCID"
    Private Const _i_messageXML As String = "messageXML"
    ''' <summary>
    ''' Localized texts filled by `LoadLabels` in the selected language; the `_t_` texts are used
    ''' for titles and actions, `_h_` for headers and `_e_` for validation messages.
    ''' </summary>
    Private _t_pageTitle As String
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
    Private _h_messageType As String
    Private _h_lcid As String
    Private _h_messageId As String
    Private _h_messageXML As String
    Private _h_content As String
    Private _e_checkInput As String
    Private _e_emptyMessageType As String
    Private _e_wrongLCID As String
    Private _e_emptyMessageID As String
    Private _e_emptyMessageXML As String

    ''' <summary>
    ''' Must finish before the grid columns are built, because `rGrid_Init` reads `_rightEdit` and
    ''' the header texts set here. In ASP.NET a child control's Init fires before the page's Init,
    ''' so the grid's call normally does the work.
    ''' </summary>
    Private Sub _initPage()
        If Not _pageInitialized Then
            _pageInitialized = True

            vars = CType(Session("SessionVariables"), SessionVars)
            ' A missing session object or an empty agent GUID sends the user to the error page
            ' before any rights or labels are loaded.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")

            With vars.agent
                _rightShow = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AutoprovConsts.Permits.Show_MessagesEditor)
                _rightEdit = HelpersObnorelPublic.PageRights.HasRight(vars.agent, AutoprovConsts.Permits.Edit_MessagesEditor)
                HelpersObnorelPublic.PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
            End With

            LoadLabels()

            'PAGE TITLE
            Helpers.Common.SetPageTitle(_t_pageTitle)
        End If
    End Sub

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        _initPage()
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadAjax()
    End Sub
    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
        ' Stores the session object back; this is skipped when initialization never loaded it.
        If vars IsNot Nothing Then Session("SessionVariables") = vars
    End Sub
    Private Sub LoadLabels()
        Dim gridMainString As String
        Dim PageNameString As String
        ' The resource manager is chosen by the session language, so every string below follows
        ' that language.
        Dim rm As System.Resources.ResourceManager = ObnorelResources.GetResourceManager(vars.Language)

        With New ObnorelResources
            PageNameString = "editor_builder_phone_params_messages"
            Const grp As String = ""

            gridMainString = .GetString(rm, PageNameString, grp, TR.gridMain, False)
            .SetGridStrings(rm, gridMainString, _t_addNew, _t_edit, "", "", _t_delete, _a_delete, _t_restore, _t_remove, _a_remove, _t_setActivated, _t_setDesactivated, _a_dataSaved, _t_noRecords)
            _t_pageTitle = .GetString(rm, PageNameString, grp, TR.pageTitle, True)

            _h_active = .GetString(rm, PageNameString, grp, TR.lblActivated, True)
            _h_messageType = .GetString(rm, PageNameString, grp, TR.lblMessageType, True)
            _h_lcid = .GetString(rm, PageNameString, grp, TR.lblLCID, True)
            _h_messageId = .GetString(rm, PageNameString, grp, TR.lblMessageID, True)
            _h_messageXML = .GetString(rm, PageNameString, grp, TR.lblMessageXML, True)
            _h_content = .GetString(rm, PageNameString, grp, TR.lblTranslations, True)

            _e_checkInput = .GetString(rm, PageNameString, grp, TR.messageCheckInputTop, True)
            _e_emptyMessageType = .GetString(rm, PageNameString, grp, TR.messageEmptyType, True)
            _e_wrongLCID = .GetString(rm, PageNameString, grp, TR.messageWrongLCID, True)
            _e_emptyMessageID = .GetString(rm, PageNameString, grp, TR.messageEmptyID, True)
            _e_emptyMessageXML = .GetString(rm, PageNameString, grp, TR.messageEmptyXML, True)
        End With
    End Sub
    ''' <summary>
    ''' Expects the master page to contain controls named `rAjaxManager` and `rAjaxLoadPanel`. It
    ''' makes the grid update itself through Ajax and show the loading panel while it does.
    ''' </summary>
    Private Sub LoadAjax()
        _rAjaxManager = CType(Master.FindControl("rAjaxManager"), RadAjaxManager)
        _rAjaxLoadPanel = CType(Master.FindControl("rAjaxLoadPanel"), RadAjaxLoadingPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, _rAjaxLoadPanel)
    End Sub

    Protected Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init
        _initPage()

        TelerikGrid.SetGeneralSettings(rGrid, True, "Default", 0, 0)
        TelerikStyle.RadGrid.SetStyle_Autoprov()
        TelerikGrid.ImgFolder = Consts.URLs.Images.FolderPath
        TelerikGrid.ImgURLEdit = "ico16_edit.png"
        TelerikGrid.ImgURLUpdate = "ico16_update.png"
        TelerikGrid.ImgURLCancel = "ico16_cancel.png"

        ' GUID and Active are passed False where the data columns pass True. The edit button and
        ' the active checkbox are passed `_rightEdit` in that same slot.
        _gridCols.Add(New TelerikGrid.GridColumn(_i_GUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New TelerikGrid.GridColumn(_i_Active, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New TelerikGrid.GridColumn(_c_Edit, _rightEdit, 1, GridButtonColumnType.ImageButton, _t_edit))
        _gridCols.Add(New TelerikGrid.GridColumn(_i_boolActive, _rightEdit, _h_active, 1))
        ' The message type column is a drop-down bound to the MessageTypes data member, using
        ' `value` as the stored key and `name` as the shown text.
        _gridCols.Add(New TelerikGrid.GridColumn(_i_messageType, True, _h_messageType, 1, _dmMessageTypes, "value", "name", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New TelerikGrid.GridColumn(_i_LCID, True, _h_lcid, 1, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New TelerikGrid.GridColumn(_i_messageXML, True, _h_messageXML, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

        TelerikGrid.RenderTableView(rGrid.MasterTableView, _gridCols)

        With rGrid.MasterTableView
            ' GUID is read back in `rGrid_ItemCommand` to tell updates from inserts, and
            ' messageType in `rGrid_ItemDataBound` to show the numeric type.
            .DataKeyNames = New String() {_i_GUID, _i_Active, _i_messageType}
            .DataMember = _dmMessages
            ' The add-new command row is shown only to users with edit rights.
            .CommandItemDisplay = IIf(_rightEdit, GridCommandItemDisplay.Top, GridCommandItemDisplay.None)
            .EditFormSettings.ColumnNumber = 3
            .EditMode = GridEditMode.EditForms
        End With 'rGrid.MasterTableView
    End Sub
    Protected Sub rGrid_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        ' No caching; the data is fetched again each time the grid asks, including after the
        ' `Rebind` in `rGrid_ItemCommand`.
        rGrid.DataSource = Messages.getMessages
    End Sub
    Protected Sub rGrid_ColumnCreated(ByVal sender As Object, ByVal e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        ' Applies the stored column definitions to the auto-created columns of the messages view.
        If e.OwnerTableView.DataMember = _dmMessages Then TelerikGrid.RenderColumnCreated(_gridCols, e.OwnerTableView.Columns, True)
    End Sub
    Protected Sub rGrid_ItemCreated(ByVal sender As Object, ByVal e As GridItemEventArgs) Handles rGrid.ItemCreated
        If TypeOf e.Item Is GridCommandItem Then
            TelerikGrid.RenderCommandRow(CType(e.Item, GridCommandItem), _t_addNew, "", "ico32_add.png")
        End If
    End Sub
    Protected Sub rGrid_PreRender(sender As Object, e As EventArgs) Handles rGrid.PreRender
    End Sub
    Protected Sub rGrid_ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            Dim _item As GridDataItem = CType(e.Item, GridDataItem)

            ' Edit-mode rows only get their editor controls resized, while display rows get their
            ' cell text rewritten below.
            If _item.IsInEditMode Then
                '=====INPUT=====
                _item(_c_Edit).Width = Unit.Pixel(32)

                Dim editableItem As GridEditableItem = CType(e.Item, GridEditableItem)
                Dim editMan As GridEditManager = editableItem.EditManager

                Dim msgType As DropDownList = CType(editMan.GetColumnEditor(_i_messageType), GridDropDownListColumnEditor).DropDownListControl

                Dim LCID As TextBox = CType(CType(editMan.GetColumnEditor(_i_LCID), GridTextBoxColumnEditor).TextBoxControl, TextBox)
                LCID.Columns = 6
                ' Limits the LCID input to four characters.
                LCID.MaxLength = 4

                Dim msgXML As TextBox = CType(CType(editMan.GetColumnEditor(_i_messageXML), GridTextBoxColumnEditor).TextBoxControl, TextBox)
                msgXML.TextMode = TextBoxMode.MultiLine
                msgXML.Columns = 120
                msgXML.Rows = 20
            Else
                '=====OUTPUT=====
                Dim msgTypeId As AutoprovConstants.MessageTypes = TelerikGrid.GetKeyValue(_item, _i_messageType)
                ' Shows the numeric type before its display name, for example "[3]&nbsp;name".
                _item(_i_messageType).Text = String.Format("[{0}]&nbsp;{1}", CInt(msgTypeId), _item(_i_messageType).Text)

                ' The bound checkbox is replaced by an icon. For an active row, CStr gives "True",
                ' which is lowercased to "true" for the icon URL pattern.
                Dim act As Boolean = CType(_item(_i_boolActive).Controls(0), CheckBox).Checked
                Dim imgURL As String = String.Format(Consts.URLs.Images.Icons.x16.true_false, CStr(act).ToLower)
                ' The tooltip names the opposite action: an active row shows the set-deactivated
                ' text.
                Dim altTooltip As String = CStr(IIf(act, _t_setDesactivated, _t_setActivated))
                _item(_i_boolActive).Controls.Clear()
                _item(_i_boolActive).Text = HelpersObnorelPublic.HTML.ImageTag(imgURL, altTooltip, "", "")

                Dim msgXML As String = _item(_i_messageXML).Text
                ' The string comparison is true for any non-empty text, so an empty cell keeps its
                ' blank content.
                If msgXML > "" Then
                    Dim msgXmlReader As New DataSet

                    Try
                        Dim ec As System.Text.Encoding = System.Text.Encoding.UTF8
                        Dim bMsgXML As Byte() = ec.GetBytes(msgXML)

                        Dim msgStream As New MemoryStream()
                        msgStream.Write(bMsgXML, 0, bMsgXML.Length)
                        ' Rewinds after writing so the XML reader starts at the first byte.
                        msgStream.Position = 0
                        Dim msgXmlSettings As New XmlReaderSettings()
                        ' A document with a DTD makes `XmlReader` throw, which lands in the Catch
                        ' and shows the error text.
                        msgXmlSettings.DtdProcessing = DtdProcessing.Prohibit
                        msgXmlSettings.XmlResolver = Nothing
                        ' `DataSet.ReadXml` infers tables from the elements. The code below
                        ' expects tables `MsgTitle` and `MsgBody`, each with a `Value` column, and
                        ' reads only their first row.
                        msgXmlReader.ReadXml(XmlReader.Create(msgStream, msgXmlSettings))
                        msgStream.Dispose()
                        msgStream.Close()

                        ' Encoding happens before the replacements, so the `<br>` tags added below
                        ' are not escaped.
                        Dim msgTitle As String = System.Web.HttpUtility.HtmlEncode(CStr(msgXmlReader.Tables("MsgTitle").Rows(0)("Value")))
                        Dim msgBody As String = System.Web.HttpUtility.HtmlEncode(CStr(msgXmlReader.Tables("MsgBody").Rows(0)("Value")))
                        ' In VB "\n" is the two characters backslash and n, not a newline. For
                        ' example, "a\n\nb" becomes "a\nb" and then "a<br>b".
                        msgTitle = Replace(msgTitle, "\n\n", "\n")
                        msgTitle = Replace(msgTitle, "\n", "<br>")
                        msgBody = Replace(msgBody, "\n\n", "\n")
                        msgBody = Replace(msgBody, "\n", "<br>")

                        ' The title is bolded and the body follows directly after it.
                        _item(_i_messageXML).Text = String.Format("<b>{0}</b>{1}", msgTitle, msgBody)
                    Catch ex As Exception
                        ' Any parse failure, missing table, missing row or missing `Value` column
                        ' ends here and shows this fixed text instead of the raw XML.
                        _item(_i_messageXML).Text = "<i>Wrong message xml structure!</i>"
                    End Try
                End If
            End If
        End If
    End Sub
    Protected Sub rGrid_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs) Handles rGrid.ItemCommand
        Dim guid As String = ""
        Dim dataSaved As Boolean = False

        ' Only items with an index have data keys; otherwise `guid` stays empty and a new one is
        ' created on save.
        If e.Item.ItemIndex > -1 Then
            guid = CStr(CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable)(_i_GUID))
        End If
        Dim tableName As AutoprovConstants.dbTables = AutoprovConstants.dbTables.Messages

        Select Case e.CommandName
            Case RadGrid.InitInsertCommandName
                ' Opening the insert form clears the edit indexes so no row stays in edit mode at
                ' the same time.
                CType(e.Item.OwnerTableView, GridTableViewBase).OwnerGrid.EditIndexes.Clear()

            Case _c_Edit
                ' Opening a row for edit closes any open insert form.
                e.Item.OwnerTableView.IsItemInserted = False

            Case RadGrid.PerformInsertCommandName, RadGrid.UpdateCommandName
                Dim active As Int32
                Dim itemMsgType As AutoprovConstants.MessageTypes
                Dim itemLCID As String
                Dim itemMsgXML As String
                Dim ListMsg As ArrayList
                Dim sqlStr As String = ""

                Dim _newValues As New Hashtable()
                ' Copies the editor values into a table keyed by column name.
                e.Item.OwnerTableView.ExtractValuesFromItem(_newValues, CType(e.Item, GridEditableItem))

                ' A new record gets a generated 32-character GUID; an existing one keeps its key,
                ' so the same `Save` call serves both insert and update.
                If guid = "" Then guid = HelpersObnorelPublic.Common.NewGUID(32)

                active = 0
                ' Converts the checkbox value to the 0 or 1 passed to `Save`.
                If _newValues(_i_boolActive) Then active = 1

                itemMsgType = _newValues(_i_messageType)
                itemLCID = _newValues(_i_LCID)
                If itemLCID Is Nothing Then itemLCID = "" 'an empty cell comes as Nothing
                itemMsgXML = _newValues(_i_messageXML)

                ListMsg = New ArrayList

                ' A type of -1 counts as no type chosen. An empty LCID is allowed, while a
                ' non-numeric one is rejected: "1033" passes and "en" fails. An empty XML is
                ' rejected.
                If itemMsgType = -1 Then ListMsg.Add(_e_emptyMessageType)
                If (itemLCID > "") And (IsNumeric(itemLCID) = False) Then ListMsg.Add(_e_wrongLCID)
                If itemMsgXML = "" Then ListMsg.Add(_e_emptyMessageXML)

                If ListMsg.Count > 0 Then
                    ' Cancelling keeps the edit or insert form open with the user's input, and the
                    ' dialog lists each problem on its own line under the check-input heading.
                    e.Canceled = True
                    HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(_e_checkInput & "<br>" & HelpersObnorelPublic.Common.ArrayToString(ListMsg, "<br>"), False, 0)
                Else
                    ' `Save` runs only when every check passes; its result decides whether the
                    ' grid rebinds.
                    dataSaved = Messages.Save(guid, active, itemMsgType, itemLCID, 0, itemMsgXML, 0, False)
                End If

        End Select

        ' After a save, the grid is rebound so it fetches fresh rows through `NeedDataSource`, and
        ' the data-saved notice is shown.
        If dataSaved Then
            CType(e.Item.OwnerTableView, GridTableViewBase).OwnerGrid.Rebind()
            HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(_a_dataSaved, True, 3)
        End If
    End Sub

End Class
