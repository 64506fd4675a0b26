Imports System.Collections.Specialized
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports AutoprovConsts
Imports AutoprovLibs
Imports AutoprovLibs.v2.Consts
Imports HelpersAutoprov
Imports ObnorelPublic
Imports HelpersObnorelPublic
Imports HelpersObnorelPublic.SQL2
Imports HelpersObnorelTelerik
Imports ObnorelTelerik

Partial Public Class editor_phone_params_accounts_v2
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Both hidden fields are filled from the query string in InitPage on every request, and every
    ''' query, save, back link and poll reload on this page reads the scheme and group from them.
    ''' </summary>
    Protected WithEvents hid_schemeGUID As HiddenField
    Protected WithEvents hid_groupGUID As HiddenField
    Protected WithEvents btn_back As Button
    ''' <summary>
    ''' Built entirely in code during rGrid_Init: a master table of accounts and a detail table of
    ''' per-account credentials, both edited in batch mode and saved together through
    ''' rGrid_BatchEditCommand.
    ''' </summary>
    Protected WithEvents rGrid As Telerik.Web.UI.RadGrid

#Region "Properties"

    ''' <summary>
    ''' Chooses between a command bar at the top and bottom of the master table and no command bar
    ''' at all; nothing on this page assigns it another value.
    ''' </summary>
    Private _rightEditAccounts As Boolean = True
    ''' <summary>
    ''' Column definitions for the accounts table. rGrid_Init fills them and rGrid_ColumnCreated
    ''' applies them.
    ''' </summary>
    Private pGridAccounts As New gGridAccounts
    ''' <summary>
    ''' Column definitions for the credentials detail table, filled and applied the same way as
    ''' pGridAccounts.
    ''' </summary>
    Private pGridAccountCredentials As New gGridAccountCredentials

#End Region

#Region "Page init"

    ''' <summary>
    ''' Session data taken from the "SessionVariables" entry; InitPage requires it to carry an agent
    ''' with a non-empty GUID.
    ''' </summary>
    Protected vars As SessionVars
    ''' <summary>
    ''' InitPage is called from both rGrid_Init and Page_Init. A child control's Init fires before
    ''' the page's Init, so the grid gets here first, and this flag stops the second call from
    ''' repeating the work.
    ''' </summary>
    Private gPageInitialized As Boolean = False
    Protected Sub InitPage()
        If (gPageInitialized = False) Then
            gPageInitialized = True
            '
            vars = Session("SessionVariables")
            ' Without session data or an agent GUID the request is redirected to the error page.
            ' Response.Redirect ends the response, so the lines below do not run in that case.
            If (vars Is Nothing OrElse vars.agent.GUID = "") Then Response.Redirect("../../editor/builder/error.aspx?is_popup_window=true")
            PageRights.HasPageRights(vars.agent, -1, -1, "You are not allowed to see this page!")
            '
            LoadJS()
            '
            hid_schemeGUID.Value = Request.QueryString("sid")
            ' The group GUID has to be set before rGrid_Init builds its columns, because the group
            ' edit template captures this value when it is constructed.
            hid_groupGUID.Value = Request.QueryString("gid")
        End If
    End Sub

    ''' <summary>
    ''' Runs only on the first load; on postbacks the button text comes back from view state.
    ''' </summary>
    Private Sub LoadControls()
        btn_back.Text = "Back to groups"
    End Sub

    Private Sub btn_back_Click(sender As Object, e As EventArgs) Handles btn_back.Click
        ' Returns to the groups list of the same scheme, which is why the scheme GUID is kept in a
        ' hidden field.
        Response.Redirect("../../editor/phone_params/groups.v2.aspx?sid=" & hid_schemeGUID.Value)
    End Sub

#End Region

#Region "Events"

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles MyBase.Init
        InitPage()
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs on every request, postbacks included, because an AJAX setting added in code must be
        ' registered again for each request.
        LoadAjax()


        If (Not IsPostBack) Then
            LoadControls()

        End If

        '
        Helpers.RadWindow.RegisterShowMessageEditor(False)
    End Sub

#End Region

#Region "Ajax"

    Protected WithEvents _rAjaxManager As RadAjaxManager
    ''' <summary>
    ''' The large panel covers the whole grid during its AJAX updates; the small one is used for the
    ''' per-row poll reload buttons.
    ''' </summary>
    Protected WithEvents _rAjaxLoadPanel As RadAjaxLoadingPanel
    Protected WithEvents _rAjaxLoadPanelSmall As RadAjaxLoadingPanel
    Private _hid_AjaxRequestArgs As HiddenField
    Private _rWinManager As RadWindowManager
    ''' <summary>
    ''' Expects the master page to contain controls with these IDs; the grid is then set to update
    ''' itself through AJAX, with the large loading panel.
    ''' </summary>
    Private Sub LoadAjax()
        '
        _rAjaxManager = Master.FindControl("rAjaxManager")
        _rAjaxLoadPanel = Master.FindControl("rAjaxLoadPanel")
        _rAjaxLoadPanelSmall = Master.FindControl("rAjaxLoadPanelSmall")
        _hid_AjaxRequestArgs = Master.FindControl("hid_AjaxRequestArgs")
        '
        'rGrid
        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, _rAjaxLoadPanel)
        '
    End Sub

    ''' <summary>
    ''' Emits client script that cancels the batch save command when there is nothing to save.
    ''' Pending cell edits are checked in the master table and in every detail table, and deleted
    ''' rows are counted separately.
    ''' </summary>
    Private Sub LoadJS()
        Dim s As New System.Text.StringBuilder
        Dim nL = Environment.NewLine
        '
        'function used to observe grid editing events
        s.Append(nL & "var deletedRows = 0;")
        ' Wired to the grid's OnCommand client event in rGrid_Init, so it sees every client
        ' command, including the batch save command GlobalBatchEdit.
        s.Append(nL & "function rGrid_OnCommand(sender, args){")
        s.Append(nL & "    let batchEditingManager = sender.get_batchEditingManager();")
        s.Append(nL & "    let commandName = args.get_commandName();")
        s.Append(nL & "    let masterTableView = args.get_tableView();")
        s.Append(nL & "    let detailTableViews = masterTableView.get_owner().get_detailTables();")
        ' Example: with no edited cells in any table and no deleted rows, hasChanges stays false,
        ' and a GlobalBatchEdit command is cancelled before it posts back.
        s.Append(nL & "    let hasChanges = (batchEditingManager._extractChangesString(args.get_tableView()).length > 0);")
        s.Append(nL & "    detailTableViews.forEach(function(detailTable, index){")
        s.Append(nL & "        hasChanges = hasChanges || (batchEditingManager._extractChangesString(detailTable).length > 0);")
        s.Append(nL & "    });")
        s.Append(nL & "    hasChanges = hasChanges || (deletedRows > 0);")
        ' Commands other than GlobalBatchEdit pass through unchanged.
        s.Append(nL & "    if (commandName == 'GlobalBatchEdit' && !hasChanges) args.set_cancel(true);")
        s.Append(nL & "}")
        s.Append(nL & "function rGrid_OnRowDeleted(sender, args){")
        ' Wired to OnRowDeleted. Nothing in this script resets the counter, so once a row has been
        ' deleted, later saves are never cancelled until the page reloads.
        s.Append(nL & "    deletedRows += 1;")
        s.Append(nL & "}")
        '
        Scripts.RegisterBlockHeader(s.ToString(), "")
        '
    End Sub


    ''' <summary>
    ''' InitPage is called first because this event runs before the page's own Init. The hidden
    ''' group GUID must already be filled when the group edit template is created below.
    ''' </summary>
    Private Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init
        '
        InitPage()
        HelpersObnorelTelerik.RadGrid.SetGeneralSettings(rGrid, True, "Default", 0, 0)
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()
        HelpersObnorelTelerik.RadGrid.ImgFolder = URLs.Images.FolderPath
        HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
        HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
        HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"
        '
        With rGrid
            ' Changes are posted as batch commands, which rGrid_BatchEditCommand saves through
            ' Queries.
            .GridLines = GridLines.None
            .AllowAutomaticDeletes = True
            .AllowAutomaticInserts = True
            .AllowAutomaticUpdates = True
            .AllowPaging = False
            .AutoGenerateColumns = False
            With .ClientSettings.ClientEvents
                .OnCommand = "rGrid_OnCommand"
                .OnRowDeleted = "rGrid_OnRowDeleted"
            End With
        End With
        '
        With rGrid.MasterTableView
            ' With column view state disabled, the columns are rebuilt here on every request
            ' instead of being restored.
            .EnableColumnsViewState = False
            ' The DataMember names the DataSet table this view binds to, and the event handlers
            ' use it to tell account rows from credential rows.
            .DataMember = gGridAccounts.DataMember
            ' GUID is the key that RadGrid.GetKeyValue reads in ItemCommand and ItemDataBound.
            .DataKeyNames = New String() {gGridAccounts.ColNames.GUID}
            ' IIf returns Object, so the result is cast back to the enum.
            .CommandItemDisplay = CType(IIf(_rightEditAccounts, GridCommandItemDisplay.TopAndBottom, GridCommandItemDisplay.None), GridCommandItemDisplay)
            .AutoGenerateColumns = False
            ' Client load mode renders the detail rows with the page, so expanding an account
            ' needs no round trip.
            .HierarchyLoadMode = GridChildLoadMode.Client
            .HierarchyDefaultExpanded = False
            .EditMode = GridEditMode.Batch
            .BatchEditingSettings.EditType = GridBatchEditingType.Cell
            ' One save sends the edits from both hierarchy levels, so BatchEditCommand receives
            ' commands from the master and the detail table in a single call.
            .BatchEditingSettings.SaveAllHierarchyLevels = True
            .BatchEditingSettings.OpenEditingEvent = GridBatchEditingEventType.Click
            .BatchEditingSettings.HighlightDeletedRows = True
        End With
        '
        Dim detailTableView As New GridTableView(rGrid)
        rGrid.MasterTableView.DetailTables.Add(detailTableView)
        '
        With detailTableView
            .DataMember = gGridAccountCredentials.DataMember
            ' The key names include AccountGUID and CredentialsIndex, so NewValues carries them
            ' for each credential update.
            .DataKeyNames = New String() {gGridAccountCredentials.ColNames.GUID, gGridAccountCredentials.ColNames.AccountGUID, gGridAccountCredentials.ColNames.CredentialsIndex}
            .CommandItemDisplay = GridCommandItemDisplay.None
            .AutoGenerateColumns = False
            .Width = Unit.Pixel(680)
            .EditMode = GridEditMode.Batch
            .BatchEditingSettings.EditType = GridBatchEditingType.Cell
            .BatchEditingSettings.OpenEditingEvent = GridBatchEditingEventType.Click
            .BatchEditingSettings.HighlightDeletedRows = True
        End With
        '
        Dim relationFields As New GridRelationFields
        ' Credential rows appear under the account whose GUID equals their AccountGUID.
        relationFields.MasterKeyField = gGridAccounts.ColNames.GUID
        relationFields.DetailKeyField = gGridAccountCredentials.ColNames.AccountGUID
        detailTableView.ParentTableRelation.Add(relationFields)
        '
        pGridAccounts.GridCols.Clear()
        With pGridAccounts.GridCols
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.Active, True, gGridAccounts.ColHeaders.Active, 38))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.description, True, gGridAccounts.ColHeaders.description, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            ' The poll index cell shows the poll name from the "Polls" lookup table, and a
            ' dropdown of poll values when edited.
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.PollIndex, True, gGridAccounts.ColHeaders.PollIndex, 80, New rGridTemplateColumn(gGridAccounts.ColNames.PollIndex), New rGridTemplateEditColumn(gGridAccounts.ColNames.PollIndex, Nothing)))
            ' Same display and dropdown scheme as the poll index, using the "PcInfoTypes" lookup
            ' table.
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.pcInfoType, True, gGridAccounts.ColHeaders.pcInfoType, 180, New rGridTemplateColumn(gGridAccounts.ColNames.pcInfoType), New rGridTemplateEditColumn(gGridAccounts.ColNames.pcInfoType, Nothing)))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.pcInfoString, True, gGridAccounts.ColHeaders.pcInfoString, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.intUsername, True, gGridAccounts.ColHeaders.intUsername, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.intPassword, True, gGridAccounts.ColHeaders.intPassword, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.costUnit, True, gGridAccounts.ColHeaders.costUnit, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            ' The current group GUID is passed in so that the edit dropdown leaves out the group
            ' the accounts already belong to; in view mode the cell stays blank.
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.group, True, gGridAccounts.ColHeaders.group, 0, New rGridTemplateColumn(gGridAccounts.ColNames.group), New rGridTemplateEditColumn(gGridAccounts.ColNames.group, hid_groupGUID.Value)))
            ' Image button column whose click reaches rGrid_ItemCommand with the command name
            ' PollReload. Its tooltip comes from the pt_pollReload field, which is initialised
            ' before Init runs.
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.pollReload, True, "", 20, GridButtonColumnType.ImageButton, pt_pollReload, "", "ico16_reload.png"))
            ' Left empty here; rGrid_ItemDataBound fills each row's cell with a send-message icon.
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.sendMessage, True, "", 20, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccounts.ColNames.Delete, True, 20, URLs.Images.Icons.x16.delete))
            '
        End With
        '
        pGridAccountCredentials.GridCols.Clear()
        With pGridAccountCredentials.GridCols
            ' The header is empty because rGrid_ItemDataBound turns each index into a label, for
            ' example 0 into "Account0".
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccountCredentials.ColNames.CredentialsIndex, True, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccountCredentials.ColNames.DisplayName, True, gGridAccountCredentials.ColHeaders.DisplayName, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccountCredentials.ColNames.Username, True, gGridAccountCredentials.ColHeaders.Username, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccountCredentials.ColNames.AuthUsername, True, gGridAccountCredentials.ColHeaders.AuthUsername, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGridAccountCredentials.ColNames.Password, True, gGridAccountCredentials.ColHeaders.Password, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        End With
        '
        HelpersObnorelTelerik.RadGrid.RenderTableView(rGrid.MasterTableView, pGridAccounts.GridCols)
        HelpersObnorelTelerik.RadGrid.RenderTableView(detailTableView, pGridAccountCredentials.GridCols)
        '
    End Sub

    'poll reload
    Private pt_pollReload As String = "Send poll reload to this account´s phone"
    ''' <summary>
    ''' Text of the dialog shown after a poll reload is queued in rGrid_ItemCommand.
    ''' </summary>
    Private pa_pollReloadSent As String = "Poll reload sent successfully"
    'send message
    Private pt_sendMessage As String = "Send a message to this account´s phone"


    ''' <summary>
    ''' Supplies the five-table DataSet from Queries.getAccounts. The template columns read its
    ''' lookup tables through the table view's DataSource.
    ''' </summary>
    Private Sub rGrid_NeedDataSource(sender As Object, e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        ' The stored parameter plus one is the number of credential slots per account. Example: a
        ' value of 2 gives 3 slots, indexes 0 to 2.
        Dim maxProxies As Integer = Queries2.Params.getParamValue_MaxProxies(hid_schemeGUID.Value) + 1
        rGrid.DataSource = Queries.getAccounts(hid_schemeGUID.Value, hid_groupGUID.Value, maxProxies)
        '
        '
    End Sub

    ''' <summary>
    ''' Each table view gets its own column list, chosen by the DataMember of the view that owns the
    ''' new column.
    ''' </summary>
    Private Sub rGrid_ColumnCreated(sender As Object, e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        If e.OwnerTableView.DataMember = gGridAccounts.DataMember Then
            HelpersObnorelTelerik.RadGrid.RenderColumnCreated(pGridAccounts.GridCols, e.OwnerTableView.Columns, True)
        ElseIf e.OwnerTableView.DataMember = gGridAccountCredentials.DataMember Then
            HelpersObnorelTelerik.RadGrid.RenderColumnCreated(pGridAccountCredentials.GridCols, e.OwnerTableView.Columns, True)
        End If
    End Sub

    ''' <summary>
    ''' Each poll reload button is registered as an AJAX initiator that refreshes only itself, with
    ''' the small loading panel. This happens here because the buttons exist only after the rows are
    ''' created.
    ''' </summary>
    Protected Sub rGrid_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles rGrid.PreRender
        'only for ACCOUNTS !!!
        For Each gd As GridDataItem In rGrid.Items
            ' Credential rows have no poll reload cell, so they are skipped.
            If gd.OwnerTableView.DataMember = gGridAccounts.DataMember Then
                '
                Dim btnPollReload As ImageButton = Nothing
                '
                'register btn poll reload
                btnPollReload = gd("PollReload").Controls.Item(0)
                _rAjaxManager.AjaxSettings.AddAjaxSetting(btnPollReload, btnPollReload, _rAjaxLoadPanelSmall)

            End If
            '
        Next
        '

    End Sub

    ''' <summary>
    ''' Collects every batch command from both tables and then writes in a fixed order: account
    ''' inserts and updates, credential updates, and finally account deletions together with their
    ''' credentials.
    ''' </summary>
    Private Sub rGrid_BatchEditCommand(sender As Object, e As GridBatchEditingEventArgs) Handles rGrid.BatchEditCommand
        Dim deletedGUIDs As New ArrayList
        Dim batchRecords As New List(Of List(Of FieldValue))
        Dim batchUpdates_credentials As New List(Of List(Of FieldValue))
        '
        For Each command As GridBatchEditingCommand In e.Commands
            With command
                If .OwnerTableView.DataMember = gGridAccounts.DataMember Then
                    Dim schemeGUID As String = hid_schemeGUID.Value
                    Dim groupGUID As String = hid_groupGUID.Value
                    Dim values As Hashtable = .NewValues
                    Dim GUID As String = values("GUID")
                    ' Values arrive as Object. An empty cell gives Nothing, which VB turns into
                    ' False here and into 0 for pollIndex below.
                    Dim active As Boolean = values("Active")
                    Dim description As String = values("description")
                    Dim pollIndex As Integer = values("pollIndex")
                    Dim intUsername As String = values("intUsername")
                    Dim intPassword As String = values("intPassword")
                    Dim costUnit As String = values("costUnit")
                    ' The two PC info columns are joined into one stored value. Example: type 2
                    ' with string "abc" becomes "2|abc", and getAccounts splits it back apart.
                    Dim pcInfo As String = String.Format("{0}|{1}", values("pcInfoType"), values("pcInfoString"))
                    Dim newGroupGUID As String = values("GroupGUID")
                    ' The blank dropdown entry gives "" and keeps the account in the current
                    ' group. Any other choice moves the account to the chosen group.
                    If newGroupGUID > "" And newGroupGUID <> groupGUID Then groupGUID = newGroupGUID
                    '
                    If .Type = GridBatchEditingCommandType.Insert Then
                        ' Inserts ignore the GUID from the grid, because AddRecord generates a new
                        ' one.
                        batchRecords.Add(Queries.AddInsertRecord(schemeGUID, groupGUID, active, description, pollIndex, intUsername, intPassword, pcInfo, costUnit))
                        '
                    ElseIf .Type = GridBatchEditingCommandType.Update Then
                        batchRecords.Add(Queries.AddUpdateRecord(GUID, groupGUID, active, description, pollIndex, intUsername, intPassword, pcInfo, costUnit))
                        '
                    ElseIf .Type = GridBatchEditingCommandType.Delete Then
                        ' Deletions are only collected here; they run after both saves.
                        deletedGUIDs.Add(GUID)
                        '
                    End If
                    '
                ElseIf .OwnerTableView.DataMember = gGridAccountCredentials.DataMember Then
                    If .Type = GridBatchEditingCommandType.Update Then
                        Dim values As Hashtable = .NewValues
                        Dim credentialsIndex As Integer = 0
                        ' Values are passed through as Object; CredentialsIndex is converted to
                        ' the Integer parameter of AddRecordCred.
                        batchUpdates_credentials.Add(Queries.AddRecordCred(values("GUID"), values("AccountGUID"), values("CredentialsIndex"), values("DisplayName"), values("Username"), values("AuthUsername"), values("Password")))
                        '
                    End If

                End If
                '
            End With
        Next
        '
        'accounts
        Queries.SaveRecords(batchRecords, dbTables.Accounts)
        'acounts_credentials
        Queries.SaveRecords(batchUpdates_credentials, dbTables.AccountCredentials)
        ' Deletes nothing and returns False when no account row was deleted.
        Queries.DeleteRecords(deletedGUIDs)
        '
    End Sub

    'Telerik.Web.UI.GridCommandEventHandler
    Private Sub rGrid_ItemCommand(sender As Object, e As GridCommandEventArgs) Handles rGrid.ItemCommand
        '
        If e.CommandName = "PollReload" Then
            '
            Dim accountGUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item, gGridAccounts.ColNames.GUID)
            ' The scheme is loaded only for its pollTimer, which SetReloadPoll receives for this
            ' account.
            Dim scheme As AutoprovLibs.v2.Structures.DB.Scheme = AutoprovLibs.v2.Queries.Scheme.GetScheme(hid_schemeGUID.Value, False, False)
            '
            AutoprovLibs.v2.Queries.PollReload.SetReloadPoll(hid_schemeGUID.Value, "", accountGUID, scheme.pollTimer)
            ' The grid is rebound afterwards so that the rows reflect the new state.
            Notification.DialogBox.ShowDialogBox(pa_pollReloadSent, True, 3)
            '
            rGrid.Rebind()
            '
        End If
        '
    End Sub


    ''' <summary>
    ''' Fills cells that have no bound data. Account rows get a send-message icon that calls
    ''' showMessageEditor, and credential rows get a readable slot label.
    ''' </summary>
    Private Sub rGrid_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemDataBound

        If TypeOf e.Item Is GridDataItem Then
            With CType(e.Item, GridDataItem)

                If .OwnerTableView.DataMember = gGridAccounts.DataMember Then
                    '
                    'Send Message
                    '
                    Dim accountGUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item, gGridAccounts.ColNames.GUID)
                    ' The strings are formatted into the call below: the first two without quotes
                    ' and the rest inside single quotes. Example: showMessageEditor(false, 1, 'S',
                    ' 'G', 'A', ''), where S, G and A are the encoded scheme, group and account
                    ' GUIDs.
                    Dim args() As String = {"false", 1, JsStringArg(hid_schemeGUID.Value), JsStringArg(hid_groupGUID.Value), JsStringArg(accountGUID), ""}
                    Dim showMessageEditor As String = String.Format("showMessageEditor({0}, {1}, '{2}', '{3}', '{4}', '{5}')", args)
                    ' HTML.ImageTag builds the cell's HTML from the icon, the tooltip and the
                    ' script call.
                    .Item(gGridAccounts.ColNames.sendMessage).Text = HTML.ImageTag(URLs.Images.Icons.x16.sendMessage, pt_sendMessage, showMessageEditor, "")
                    '
                ElseIf .OwnerTableView.DataMember = gGridAccountCredentials.DataMember Then
                    ' The raw index is prefixed for display. Example: 1 becomes "Account1".
                    .Item(gGridAccountCredentials.ColNames.CredentialsIndex).Text = String.Format("Account{0}", .Item(gGridAccountCredentials.ColNames.CredentialsIndex).Text)

                End If
            End With
        End If


    End Sub

    Private Shared Function JsStringArg(value As String) As String
        Return System.Web.HttpUtility.JavaScriptStringEncode(value).Replace("\""", "\u0022")
    End Function

#End Region

#Region "Class Queries"

    Public Class Queries

        ''' <summary>
        ''' Returns five tables, in this order: accounts, credentials, poll names, PC info types and
        ''' the scheme's groups. The renaming at the end depends on this order, and the template
        ''' columns look the lookup tables up by those names.
        ''' </summary>
        Public Shared Function getAccounts(schemeGUID As String, groupGUID As String, maxProxies As Integer) As DataSet
            Dim accountWhere As String
            Dim accountCredentialsWhere As String
            Dim tableAccounts As String
            Dim tableAccountCredentials As String
            Dim DBTableGroups As String = DB.GetTableName(dbTables.AccountsGroups)

            Dim ds As DataSet
            Dim dtAccounts As DataTable
            Dim dtAcctCredentials As DataTable
            Dim Accounts As List(Of AutoprovLibs.v2.Structures.DB.Accounts)
            Dim AcctCredentials As List(Of AutoprovLibs.v2.Structures.DB.AccountCredentials)

            tableAccounts = DB.GetTableName(dbTables.Accounts)
            tableAccountCredentials = DB.GetTableName(dbTables.AccountCredentials)

            ' SqlQuote doubles each apostrophe, so O'Neil is sent as O''Neil. Accounts with
            ' Deleted set are left out.
            accountWhere = String.Format("SchemeGUID='{0}' AND GroupGUID='{1}' AND Deleted=0", SqlQuote(schemeGUID), SqlQuote(groupGUID))
            '
            Dim Account_DT As DataTable = SQL2.SELECT_FROM_TABLE(tableAccounts, "*", "description", SQL2.OrderBY.ASC, accountWhere, 0)
            '
            accountCredentialsWhere = String.Format("AccountGUID IN (SELECT GUID FROM {0} WHERE SchemeGUID='{1}' AND GroupGUID='{2}')", tableAccounts, SqlQuote(schemeGUID), SqlQuote(groupGUID))
            ' Credentials are selected through the accounts of the same scheme and group and
            ' ordered by CredentialsIndex.
            Dim AccountCredentials_DT As DataTable = SQL2.SELECT_FROM_TABLE(tableAccountCredentials, "*", "CredentialsIndex", SQL2.OrderBY.ASC, accountCredentialsWhere, 0)

            Accounts = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.Accounts)(Account_DT)
            AcctCredentials = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.AccountCredentials)(AccountCredentials_DT)

            'PCINFO Param
            For Each account As AutoprovLibs.v2.Structures.DB.Accounts In Accounts
                ' Splits the stored "type|string" value. Example: "2|abc" gives type 2 and string
                ' "abc", and "a|b|c" keeps only "a" and "b". A value without "|", or with a
                ' non-numeric first part, keeps the type All.
                Dim pcArray() As String = Split(account.PcInfo, "|")
                account.PcInfoType = PcInfoTypes.All
                If (pcArray.Length > 1 AndAlso IsNumeric(pcArray(0))) Then
                    account.PcInfoType = pcArray(0)
                    account.PcInfoString = pcArray(1)
                End If
            Next

            ' Fills the missing credential slots so that each account shows maxProxies rows.
            ' Example: with maxProxies 3 and stored indexes 0 and 2, a blank row with a new GUID
            ' is added for index 1. Stored rows at index maxProxies or above are kept.
            For Each account As AutoprovLibs.v2.Structures.DB.Accounts In Accounts
                Dim credentialsForAccount As List(Of AutoprovLibs.v2.Structures.DB.AccountCredentials) = AcctCredentials.FindAll(Function(x) x.AccountGUID = account.GUID)
                '
                For cI As Integer = 0 To maxProxies - 1
                    Dim credForIndex As AutoprovLibs.v2.Structures.DB.AccountCredentials = credentialsForAccount.Find(Function(x) x.CredentialsIndex = cI)
                    '
                    If credForIndex Is Nothing Then
                        AcctCredentials.Add(New AutoprovLibs.v2.Structures.DB.AccountCredentials With {
                            .GUID = HelpersObnorelPublic.Common.NewGUID(32),
                            .AccountGUID = account.GUID,
                            .CredentialsIndex = cI
                        })
                    End If
                Next
            Next
            ' LINQ OrderBy is stable, so rows with equal indexes keep their earlier order. Through
            ' the relation, each account's rows then appear in slot order.
            AcctCredentials = AcctCredentials.OrderBy(Function(x) x.CredentialsIndex).ToList()

            ' The list-to-table conversion also names the tables after the DataMembers the table
            ' views bind to.
            dtAccounts = HelpersObnorelPublic.Data.ListToDataTable(Of AutoprovLibs.v2.Structures.DB.Accounts)(Accounts, gGridAccounts.DataMember)
            dtAcctCredentials = HelpersObnorelPublic.Data.ListToDataTable(Of AutoprovLibs.v2.Structures.DB.AccountCredentials)(AcctCredentials, gGridAccountCredentials.DataMember)

            ' The poll lookup table loses its Reload entry, so Reload never appears in the poll
            ' index dropdown.
            Dim EnumPolls As DataTable = Converts.EnumToDataTable(GetType(Polls), True)
            If True Then
                Dim pollReload() As DataRow = EnumPolls.Select(String.Format("name='{0}'", [Enum].GetName(GetType(Polls), Polls.Reload)))
                If (pollReload.Length > 0) Then EnumPolls.Rows.Remove(pollReload(0))
            End If


            ds = New DataSet
            ds.Tables.Add(dtAccounts)
            ds.Tables.Add(dtAcctCredentials)
            ds.Tables.Add(EnumPolls)
            ds.Tables.Add(HelpersObnorelPublic.Converts.EnumToDataTable(GetType(PcInfoTypes), True))
            ' The groups of the whole scheme, GUID and description only, which feed the group
            ' dropdown.
            ds.Tables.Add(SQL2.SELECT_FROM_TABLE(DBTableGroups, "GUID, description", "description", SQL2.OrderBY.ASC, String.Format("SchemeGUID='{0}'", SqlQuote(schemeGUID)), 0))

            With ds
                ' The tables are renamed by position, which ties the names to the order of the Add
                ' calls above.
                .Tables(0).TableName = gGridAccounts.DataMember
                .Tables(1).TableName = gGridAccountCredentials.DataMember
                .Tables(2).TableName = "Polls"
                .Tables(3).TableName = "PcInfoTypes"
                .Tables(4).TableName = "Groups"
            End With

            Return ds
        End Function
        '
        Private Shared Function SqlQuote(value As String) As String
            ' Nothing stays Nothing; any other value has each apostrophe doubled for use inside a
            ' quoted SQL literal.
            If value Is Nothing Then Return Nothing
            Return value.Replace("'", "''")
        End Function
        '
        <Obsolete>
        Public Shared Function AddDeleteRecord(accountGUID As String) As List(Of FieldValue)
            ' Builds an update-shaped list in which only the account GUID carries meaning. The
            ' other fields become their type defaults, or "" after AddRecord.
            Return AddRecord(isNewRecord:=False, schemeGUID:=Nothing,
                             groupGUID:=Nothing, accountGUID:=accountGUID,
                             active:=Nothing, description:=Nothing,
                             pollIndex:=Nothing, intUsername:=Nothing,
                             intPassword:=Nothing, pcInfo:=Nothing, costUnit:=Nothing)
        End Function
        Public Shared Function AddInsertRecord(schemeGUID As String, groupGUID As String, active As Boolean, description As String, pollIndex As Integer, intUsername As String, intPassword As String, pcInfo As String, costUnit As String) As List(Of FieldValue)
            Return AddRecord(isNewRecord:=True, schemeGUID:=schemeGUID,
                             groupGUID:=groupGUID, accountGUID:=Nothing,
                             active:=active, description:=description,
                             pollIndex:=pollIndex, intUsername:=intUsername,
                             intPassword:=intPassword, pcInfo:=pcInfo, costUnit:=costUnit)
        End Function
        '
        Public Shared Function AddUpdateRecord(accountGUID As String, groupGUID As String, active As Boolean, description As String, pollIndex As Integer, intUsername As String, intPassword As String, pcInfo As String, costUnit As String) As List(Of FieldValue)
            ' SchemeGUID is left out, so an update never changes the scheme an account belongs to.
            Return AddRecord(isNewRecord:=False, schemeGUID:=Nothing,
                             groupGUID:=groupGUID, accountGUID:=accountGUID,
                             active:=active, description:=description,
                             pollIndex:=pollIndex, intUsername:=intUsername,
                             intPassword:=intPassword, pcInfo:=pcInfo, costUnit:=costUnit)
        End Function
        '
        Public Shared Function AddRecord(isNewRecord As Boolean, schemeGUID As String, groupGUID As String, accountGUID As String, active As Boolean, description As String, pollIndex As Integer, intUsername As String, intPassword As String, pcInfo As String, costUnit As String) As List(Of FieldValue)
            ' The list always includes "GUID", because SaveRecords uses that column as the key for
            ' each row.
            Dim fields As New List(Of FieldValue)
            '
            If isNewRecord Then
                ' A new record gets a freshly generated GUID, its scheme and its group; an
                ' existing record is addressed by the GUID it was given.
                fields.Add(New FieldValue("GUID", HelpersObnorelPublic.Common.NewGUID(32)))
                fields.Add(New FieldValue("SchemeGUID", schemeGUID))
                fields.Add(New FieldValue("GroupGUID", groupGUID))
            Else
                fields.Add(New FieldValue("GUID", accountGUID))
                fields.Add(New FieldValue("GroupGUID", groupGUID))
            End If
            fields.Add(New FieldValue("active", active))
            fields.Add(New FieldValue("description", description))
            fields.Add(New FieldValue("pollIndex", pollIndex))
            fields.Add(New FieldValue("intUsername", intUsername))
            fields.Add(New FieldValue("intPassword", intPassword))
            fields.Add(New FieldValue("pcInfo", pcInfo))
            fields.Add(New FieldValue("CostUnit", costUnit))
            '
            fields.ForEach(Sub(f) If f.Value Is Nothing Then f.Value = "") 'empty grid cells come as Nothing; the columns take ""
            ' Each list is one row for SQL2.UpdateMultiRows.
            Return fields
        End Function
        '
        Public Shared Function DeleteRecords(deleteGUIDs As ArrayList) As Boolean
            ' Removes the accounts by GUID, then every credential row whose AccountGUID is in the
            ' same list.
            If deleteGUIDs.Count > 0 Then
                SQL2.DELETE_FROM_TABLE(DB.GetTableName(dbTables.Accounts), deleteGUIDs, "GUID")
                'delete its credentials
                SQL2.DELETE_FROM_TABLE(DB.GetTableName(dbTables.AccountCredentials), deleteGUIDs, "AccountGUID")
                '
                Return True
            Else
                Return False
            End If
        End Function
        '

        Public Shared Function AddRecordCred(accountCredentialGUID As String, accountGUID As String, credentialsIndex As Integer, displayName As String, username As String, authUsername As String, password As String) As List(Of FieldValue)
            ' Builds one credentials row keyed by its own GUID and carrying its AccountGUID and
            ' slot index, so that the row matches the detail table's keys.
            Dim fields As New List(Of FieldValue)
            fields.Add(New FieldValue("GUID", accountCredentialGUID))
            fields.Add(New FieldValue("AccountGUID", accountGUID))
            fields.Add(New FieldValue("CredentialsIndex", credentialsIndex))
            fields.Add(New FieldValue("DisplayName", displayName))
            fields.Add(New FieldValue("Username", username))
            fields.Add(New FieldValue("AuthUsername", authUsername))
            fields.Add(New FieldValue("Password", password))
            '
            fields.ForEach(Sub(f) If f.Value Is Nothing Then f.Value = "") 'empty grid cells come as Nothing; the columns take ""
            Return fields
        End Function

        '
        Public Shared Function SaveRecords(records As List(Of List(Of FieldValue)), dbTable As dbTables) As Boolean
            ' Returns False without touching the database when there are no records. Otherwise
            ' UpdateMultiRows writes them keyed on the string column GUID, and its result is
            ' returned.
            Dim updatedCount As Integer
            '
            If (records Is Nothing OrElse records.Count = 0) Then
                Return False
            Else
                updatedCount = 0
                Return SQL2.UpdateMultiRows(DB.GetTableName(dbTable), records, "GUID", GetType(String), updatedCount)
            End If
        End Function
        '
    End Class

#End Region

#Region "Grid accounts"
    'Grid Accounts

    Private Class gGridAccounts

        ''' <summary>
        ''' Names the DataSet table and marks the table view, so that ColumnCreated, PreRender,
        ''' ItemDataBound and BatchEditCommand can tell account rows apart.
        ''' </summary>
        Friend Const DataMember As String = "ACCOUNTS"

        '
        Class ColNames
            ''' <summary>
            ''' These names must match the column names in the DataTable built from the Accounts
            ''' structure and the keys that BatchEditCommand reads from NewValues.
            ''' </summary>
            Friend Const GUID As String = "GUID"
            Friend Const Active As String = "Active"
            Friend Const PollIndex As String = "pollIndex"
            Friend Const description As String = "description"
            ''' <summary>
            ''' Also the cell key used in rGrid_PreRender and the command name tested in
            ''' rGrid_ItemCommand.
            ''' </summary>
            Friend Const pollReload As String = "PollReload"
            Friend Const sendMessage As String = "SendMessage"
            Friend Const pcInfoType As String = "pcInfoType"
            Friend Const pcInfoString As String = "pcInfoString"
            Friend Const intUsername As String = "intUsername"
            Friend Const intPassword As String = "intPassword"
            Friend Const costUnit As String = "costUnit"
            ''' <summary>
            ''' The group column binds to GroupGUID, the value BatchEditCommand reads to move an
            ''' account.
            ''' </summary>
            Friend Const group As String = "GroupGUID"
            Friend Const Delete As String = "Delete"
        End Class
        '
        Class ColHeaders
            ''' <summary>
            ''' Column header captions only; the poll reload, send message and delete columns get
            ''' none.
            ''' </summary>
            Friend Const Active As String = "Active"
            Friend Const PollIndex As String = "Poll index"
            Friend Const description As String = "description"
            Friend Const params As String = "params"
            Friend Const pcInfo As String = "PC info"
            Friend Const pcInfoType As String = "PC info type"
            Friend Const pcInfoString As String = "PC info string"
            Friend Const intUsername As String = "INT username"
            Friend Const intPassword As String = "INT password"
            Friend Const costUnit As String = "Cost unit"
            Friend Const group As String = "Reaffect to group"
        End Class


        'columns
        Friend GridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)

    End Class

    Private Class gGridAccountCredentials
        ''' <summary>
        ''' Names the credentials DataSet table and marks the detail table view in the event
        ''' handlers.
        ''' </summary>
        Friend Const DataMember As String = "ACCOUNT_CREDENTIALS"

        '
        Class ColNames
            Friend Const GUID As String = "GUID"
            Friend Const AccountGUID As String = "AccountGUID"
            ''' <summary>
            ''' Part of the detail table's keys, and the slot number that getAccounts uses to fill
            ''' missing rows.
            ''' </summary>
            Friend Const CredentialsIndex As String = "CredentialsIndex"
            Friend Const DisplayName As String = "DisplayName"
            Friend Const Username As String = "Username"
            Friend Const AuthUsername As String = "AuthUsername"
            Friend Const Password As String = "Password"
        End Class
        '
        Class ColHeaders
            Friend Const DisplayName As String = "DisplayName"
            Friend Const Username As String = "Username"
            Friend Const AuthUsername As String = "AuthUsername"
            Friend Const Password As String = "Password"
        End Class


        'columns
        Friend GridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)

    End Class

#End Region

#Region "Template columns"

    ''' <summary>
    ''' Display template for the lookup columns. Poll index and PC info type show the name matching
    ''' the stored value; the group column shows nothing.
    ''' </summary>
    Private Class rGridTemplateColumn
        Implements IBindableTemplate
        Private colname As String

        Public Sub New(columnName As String)
            Me.colname = columnName
        End Sub

        Public Sub InstantiateIn(ByVal container As Control) Implements IBindableTemplate.InstantiateIn
            ' The naming container of a template cell is its GridDataItem.
            Dim dataItem As GridDataItem = container.NamingContainer
            ' DataItem is Nothing when the template is created without data binding, so the cell
            ' is left empty.
            If dataItem.DataItem Is Nothing Then
                Exit Sub
            End If
            Dim _colValue As Object = CType(dataItem.DataItem, DataRowView)(colname)
            ' The table view's DataSource is the DataSet set in NeedDataSource, which holds the
            ' lookup tables.
            Dim ds As DataSet = dataItem.OwnerTableView.DataSource
            If (colname = gGridAccounts.ColNames.PollIndex) Then
                ' Expects a "Polls" row whose value equals the stored index. Example: a stored 2
                ' shows the name of the row with value '2'.
                _colValue = ds.Tables("Polls").Select(String.Format("value='{0}'", _colValue))(0)("name")
            ElseIf (colname = gGridAccounts.ColNames.pcInfoType) Then
                _colValue = ds.Tables("PcInfoTypes").Select(String.Format("value='{0}'", _colValue))(0)("name")
            ElseIf (colname = gGridAccounts.ColNames.group) Then
                ' The group cell stays empty in view mode; the column is only for moving accounts
                ' during editing.
                _colValue = ""

            End If
            container.Controls.Add(New Literal() With {.Text = _colValue})
        End Sub

        Public Function ExtractValues(ByVal container As Control) As IOrderedDictionary Implements IBindableTemplate.ExtractValues
            Dim values As New OrderedDictionary
            Return values
        End Function
    End Class

    ''' <summary>
    ''' Edit template: a RadDropDownList filled from the lookup table that belongs to its column.
    ''' </summary>
    Private Class rGridTemplateEditColumn
        Implements IBindableTemplate
        Private colname As String
        ''' <summary>
        ''' The group the page is showing, which is left out of the group dropdown.
        ''' </summary>
        Private actualGroupGUID As String

        Public Sub New(columnName As String, thisGroupGUID As String)
            Me.colname = columnName
            Me.actualGroupGUID = thisGroupGUID
        End Sub

        Public Sub InstantiateIn(ByVal container As Control) Implements IBindableTemplate.InstantiateIn
            Dim dataItem As GridDataItem = container.NamingContainer
            Dim ddl As New RadDropDownList
            Dim ds As DataSet = dataItem.OwnerTableView.DataSource
            ' Without a DataSet no dropdown is added.
            If (ds IsNot Nothing) Then
                If (colname = gGridAccounts.ColNames.PollIndex) Then
                    ddl.Width = Unit.Pixel(72)
                    For Each DR As DataRow In ds.Tables("Polls").Rows
                        ddl.Items.Add(New DropDownListItem(DR("name"), DR("value")))
                    Next
                ElseIf colname = gGridAccounts.ColNames.pcInfoType Then
                    For Each DR As DataRow In ds.Tables("PcInfoTypes").Rows
                        ddl.Items.Add(New DropDownListItem(DR("name"), DR("value")))
                    Next
                ElseIf (colname = gGridAccounts.ColNames.group) Then
                    ' The leading blank entry posts "", which BatchEditCommand treats as no change
                    ' of group.
                    ddl.Items.Add(New DropDownListItem("", ""))
                    For Each dr1 As DataRow In ds.Tables("Groups").Rows
                        ' Lists every other group of the scheme, by description, with its GUID as
                        ' the value.
                        If dr1("GUID") <> actualGroupGUID Then ddl.Items.Add(New DropDownListItem(dr1("description"), dr1("GUID")))
                    Next
                End If
                '
                container.Controls.Add(ddl)
            End If
        End Sub


        Public Function ExtractValues(ByVal container As Control) As IOrderedDictionary Implements IBindableTemplate.ExtractValues
            Dim values As New OrderedDictionary

            Return values
        End Function
    End Class

#End Region

End Class
