Imports AutoprovConsts
Imports System.Data
Imports HelpersAutoprov.Consts
Imports Consts

Imports HelpersAutoprov
Imports HelpersAutoprov.DB
Imports AutoprovLibs.v2.Structures.DB

Imports HelpersObnorelPublic
Imports HelpersObnorelPublic.SQL2
Imports HelpersObnorelTelerik
Imports HelpersObnorelTelerik.RadGrid
Imports Telerik.Web.UI
Imports RadGrid = HelpersObnorelTelerik.RadGrid
Imports GridColumn = HelpersObnorelTelerik.RadGrid.GridColumn
Imports Common = HelpersObnorelPublic.Common

Partial Class temp_dev_groups_accounts_groups_accounts
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Decides whether the accounts grid shows its command bar. It starts as True and nothing in
    ''' this page changes it.
    ''' </summary>
    Private _rightEditAccounts As Boolean = True
    Private _c_DeleteAccount As String = "DELETE_ACCOUNT"
    Private _t_deleteC As String = "Delete account"
    Private _a_deleteC As String = "Do you want to delete this account?"
    ''' <summary>
    ''' Session state for the current user. InitPage fills it from the session, or builds a default
    ''' English one when the session has none.
    ''' </summary>
    Protected vars As SessionVars

    '-----------------------------------------------------------------------------------------------
    ' I N I T   P A G E
    '-----------------------------------------------------------------------------------------------
    Protected Sub InitPage()
        ' InitPage is called from both the page Init and the grid Init. In ASP.NET, child controls
        ' raise Init before the page does, so the grid's call usually runs first. This flag makes
        ' sure the setup below runs only once per request.
        If gPageInitialized Then
            Exit Sub
        Else
            gPageInitialized = True
        End If

        ' DirectCast throws if the session entry holds another type. The empty Catch then leaves
        ' vars as Nothing, and the default below applies. A missing entry simply gives Nothing.
        Try
            vars = DirectCast(Session("SessionVariables"), SessionVars)
        Catch
        End Try

        If vars Is Nothing Then
            vars = New SessionVars()
            vars.Language = HelpersObnorelPublic.Enums.Language.English
        End If

        ' The scheme and group are fixed values written into hidden fields. Every query, insert
        ' and update on this page reads its scheme and group from these two fields.
        hid_schemeGUID.Value = "c721eadf1eba4460816db0b6e8db6867"
        hid_groupGUID.Value = "5ec6627607c44c7b87907045872690b2"
    End Sub

#Region "Page"
    ''' <summary>
    ''' Per-request guard for InitPage. A new page instance is created per request, so it starts
    ''' False each time.
    ''' </summary>
    Private gPageInitialized As Boolean = False
    Private Sub temp_dev_groups_accounts_groups_accounts_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitPage()
    End Sub
#End Region

#Region "Grid"
    ''' <summary>
    ''' Builds the whole grid structure on every request: master accounts table, credentials detail
    ''' table, their relation and a delete column. InitPage runs first because the data calls later
    ''' read the hidden fields it sets.
    ''' </summary>
    Private Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init
        InitPage()

        ' Shared styling and icon settings from the grid helper. They must be set before the
        ' columns below are rendered.
        RadGrid.SetGeneralSettings(rGrid, True, "Default", 0, 0)
        Style.RadGrid.SetStyle_Autoprov()
        RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        RadGrid.ImgURLEdit = "ico16_edit.png"
        RadGrid.ImgURLUpdate = "ico16_update.png"
        RadGrid.ImgURLCancel = "ico16_cancel.png"

        With rGrid
            .GridLines = GridLines.None
            ' Automatic insert, update and delete are switched on. The actual writes, though,
            ' happen in rGrid_BatchEditCommand.
            .AllowAutomaticDeletes = True
            .AllowAutomaticInserts = True
            .AllowAutomaticUpdates = True
            .AllowPaging = False
            .PageSize = 20

            .AutoGenerateColumns = False
        End With

        With rGrid.MasterTableView
            ' The DataMember must match a table name in the DataSet from getAccounts. The
            ' "ACCOUNTS" name is also how the event handlers tell master commands from detail
            ' commands.
            .DataMember = gGridAccounts.DataMember
            ' GUID is the row key. The delete branch of BatchEditCommand reads it to collect the
            ' accounts to remove.
            .DataKeyNames = New String() {gGridAccounts.ColNames.GUID}
            .CommandItemDisplay = IIf(_rightEditAccounts, GridCommandItemDisplay.TopAndBottom, GridCommandItemDisplay.None)
            .AutoGenerateColumns = False
            ' Client load mode sends the detail rows along with the master rows. This works
            ' because getAccounts returns both tables in one DataSet.
            .HierarchyLoadMode = GridChildLoadMode.Client
            .HierarchyDefaultExpanded = False
            .EditMode = GridEditMode.Batch
            .BatchEditingSettings.EditType = GridBatchEditingType.Cell
            ' Without saving all hierarchy levels, batch saves would carry only master-row
            ' changes. The credential updates handled in BatchEditCommand would then never arrive.
            .BatchEditingSettings.SaveAllHierarchyLevels = True
            .BatchEditingSettings.OpenEditingEvent = GridBatchEditingEventType.Click
            .BatchEditingSettings.HighlightDeletedRows = True

            '------------------------------
            ' Columns
            '------------------------------
            gGridAccounts.GridCols.Clear()
            ' GridCols is a Shared list that lives for all requests. It is cleared just before
            ' this, because otherwise every request would append the same columns again.
            With gGridAccounts.GridCols
                .Add(New GridColumn(gGridAccounts.ColNames.Active, True, gGridAccounts.ColHeaders.Active, 38))
                .Add(New GridColumn(gGridAccounts.ColNames.description, True, gGridAccounts.ColHeaders.description, 150, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

                ' The lookup column binds to the "Polls" table of the DataSet, using "value" as
                ' the key and "name" as the text. getAccounts must give that table exactly this
                ' name.
                .Add(New GridColumn(gGridAccounts.ColNames.PollIndex, True, gGridAccounts.ColHeaders.PollIndex, 80, "Polls", "value", "name", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
                ' Binds to the "PcInfoTypes" table built from the PcInfoTypes enum. The value
                ' chosen here becomes the part before "|" when the record is saved.
                .Add(New GridColumn(gGridAccounts.ColNames.pcInfoType, True, gGridAccounts.ColHeaders.pcInfoType, 180, "PcInfoTypes", "value", "name", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
                .Add(New GridColumn(gGridAccounts.ColNames.pcInfoString, True, gGridAccounts.ColHeaders.pcInfoString, 150, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
                .Add(New GridColumn(gGridAccounts.ColNames.intUsername, True, gGridAccounts.ColHeaders.intUsername, 150, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
                .Add(New GridColumn(gGridAccounts.ColNames.intPassword, True, gGridAccounts.ColHeaders.intPassword, 150, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
                .Add(New GridColumn(gGridAccounts.ColNames.costUnit, True, gGridAccounts.ColHeaders.costUnit, 150, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

                ' Binds GroupGUID to the "Groups" table of the current scheme. Choosing another
                ' group moves the account to that group on save.
                .Add(New GridColumn(gGridAccounts.ColNames.group, True, gGridAccounts.ColHeaders.group, 150, "Groups", "GUID", "description", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            End With
        End With

        Dim tblView1 = New GridTableView(rGrid)
        rGrid.MasterTableView.DetailTables.Add(tblView1)

        ' Sets up the credentials detail table. It has no command bar, so rows can only be edited
        ' here, not added or deleted.
        With tblView1
            .DataMember = gGridAccountCredentials.DataMember
            ' The three key fields are GUID, AccountGUID and CredentialsIndex. BatchEditCommand
            ' reads all three when it builds a credential record.
            .DataKeyNames = New String() {gGridAccountCredentials.ColNames.GUID, gGridAccountCredentials.ColNames.AccountGUID, gGridAccountCredentials.ColNames.CredentialsIndex}
            .CommandItemDisplay = GridCommandItemDisplay.None

            'Protip: "Click" edit mode is enabled in batch edit mode only
            .AutoGenerateColumns = False
            .Width = Unit.Pixel(600)
            .EditMode = GridEditMode.Batch
            .BatchEditingSettings.EditType = GridBatchEditingType.Cell
            .BatchEditingSettings.OpenEditingEvent = GridBatchEditingEventType.Click
            .BatchEditingSettings.HighlightDeletedRows = True

            '------------------------------
            ' Columns
            '------------------------------
            gGridAccountCredentials.GridCols.Clear()
            ' This list is also Shared and was cleared just before, for the same reason as the
            ' account columns. A width of 0 is passed for each column.
            With gGridAccountCredentials.GridCols
                .Add(New GridColumn(gGridAccountCredentials.ColNames.DisplayName, True, gGridAccountCredentials.ColHeaders.DisplayName, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

                .Add(New GridColumn(gGridAccountCredentials.ColNames.Username, True, gGridAccountCredentials.ColHeaders.Username, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
                .Add(New GridColumn(gGridAccountCredentials.ColNames.AuthUsername, True, gGridAccountCredentials.ColHeaders.AuthUsername, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
                .Add(New GridColumn(gGridAccountCredentials.ColNames.Password, True, gGridAccountCredentials.ColHeaders.Password, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            End With

            '------------------------------
            ' Relations
            '------------------------------
            Dim tblRelation1 = New GridRelationFields()
            ' Links each credential row to its account by matching the account's GUID with the
            ' credential's AccountGUID.
            tblRelation1.MasterKeyField = gGridAccounts.ColNames.GUID
            tblRelation1.DetailKeyField = gGridAccountCredentials.ColNames.AccountGUID
            tblView1.ParentTableRelation.Add(tblRelation1)
        End With

        ' Each table view is paired with its own column list. The lists must be filled before this
        ' point.
        RenderTableView(rGrid.MasterTableView, gGridAccounts.GridCols)
        RenderTableView(tblView1, gGridAccountCredentials.GridCols)

        ' The client delete column is added only to the master table. Credentials are removed only
        ' together with their account, in DeleteRecords.
        Dim deleteColumn As New Telerik.Web.UI.GridClientDeleteColumn()
        deleteColumn.ButtonType = GridButtonColumnType.ImageButton
        deleteColumn.ImageUrl = Me.ResolveUrl("~/skins/default/images/ico16_delete.png")
        deleteColumn.HeaderStyle.Width = Unit.Pixel(20)
        rGrid.MasterTableView.Columns.Add(deleteColumn)
    End Sub

    ''' <summary>
    ''' The same event fires for columns of both tables. DataMember decides which column list is
    ''' applied.
    ''' </summary>
    Private Sub rGrid_ColumnCreated(sender As Object, e As GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        If e.OwnerTableView.DataMember = gGridAccounts.DataMember Then
            RadGrid.RenderColumnCreated(gGridAccounts.GridCols, e.OwnerTableView.Columns, True)
            Exit Sub
        End If

        If e.OwnerTableView.DataMember = gGridAccountCredentials.DataMember Then
            RadGrid.RenderColumnCreated(gGridAccountCredentials.GridCols, e.OwnerTableView.Columns, True)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Grid data is loaded fresh on each data request. One is added to the MaxProxies parameter.
    ''' For example, a value of 2 gives 3 credential slots per account, with indices 0 to 2.
    ''' </summary>
    Private Sub rGrid_NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        Dim maxProxies As Integer = Queries2.Params.getParamValue_MaxProxies(hid_schemeGUID.Value) + 1
        rGrid.DataSource = Queries.getAccounts(hid_schemeGUID.Value, hid_groupGUID.Value, maxProxies)
    End Sub

    ''' <summary>
    ''' Gathers every change from one batch save into lists, then writes them after the loop.
    ''' Inserts and updates of accounts both go into insertValues, which is saved to the Accounts
    ''' table. Credential updates go to the AccountCredentials table, and deleted account GUIDs are
    ''' removed last.
    ''' </summary>
    Private Sub rGrid_BatchEditCommand(sender As Object, e As GridBatchEditingEventArgs) Handles rGrid.BatchEditCommand
        Dim deleteGUIDs As New ArrayList
        Dim insertValues As New List(Of List(Of FieldValue))
        Dim updateValues As New List(Of List(Of FieldValue))

        For Each command As GridBatchEditingCommand In e.Commands
            If command.OwnerTableView.DataMember = gGridAccounts.DataMember Then

                Dim schemeGUID As String = Me.hid_schemeGUID.Value
                Dim groupGUID As String = Me.hid_groupGUID.Value
                Dim nValues = command.NewValues
                Dim accGUID = CStr(nValues(gGridAccounts.ColNames.GUID))

                ' CBool and CInt turn an empty cell (Nothing) into False and 0. So an empty poll
                ' cell is saved as poll index 0.
                Dim active As Boolean = CBool(nValues(gGridAccounts.ColNames.Active))
                Dim description As String = CStr(nValues(gGridAccounts.ColNames.description))
                Dim pollIndex As Integer = CInt(nValues(gGridAccounts.ColNames.PollIndex))
                Dim intUsername As String = CStr(nValues(gGridAccounts.ColNames.intUsername))
                Dim intPassword As String = CStr(nValues(gGridAccounts.ColNames.intPassword))
                Dim costUnit As String = CStr(nValues(gGridAccounts.ColNames.costUnit))
                ' Joins type and text back into the "type|text" form that getAccounts splits on
                ' load. For example, type 3 with text "abc" becomes "3|abc".
                Dim pcInfo As String = String.Format("{0}|{1}", nValues(gGridAccounts.ColNames.pcInfoType), nValues(gGridAccounts.ColNames.pcInfoString))

                Dim group_accs_GUID As String = CStr(nValues(gGridAccounts.ColNames.group))
                ' Comparing with "" is only true for a non-empty string, so an empty or Nothing
                ' cell keeps the page's group. A different group GUID from the "Reaffect to group"
                ' column moves this account.
                If group_accs_GUID > "" And group_accs_GUID <> groupGUID Then
                    groupGUID = group_accs_GUID
                End If

                If command.Type = GridBatchEditingCommandType.Insert Then
                    insertValues.Add(Queries.AddInsertRecord(schemeGUID, groupGUID, active, description, pollIndex, intUsername, intPassword, pcInfo, costUnit))
                ElseIf command.Type = GridBatchEditingCommandType.Update Then
                    insertValues.Add(Queries.AddUpdateRecord(accGUID, groupGUID, active, description, pollIndex, intUsername, intPassword, pcInfo, costUnit))
                ElseIf command.Type = GridBatchEditingCommandType.Delete Then
                    ' A delete needs only the key. No field values are built for deleted rows.
                    deleteGUIDs.Add(accGUID)
                End If
            End If

            ' Only updates are handled for credentials. Inserts and deletes from the detail table
            ' are ignored, which fits that it has no command bar or delete column.
            If command.OwnerTableView.DataMember = gGridAccountCredentials.DataMember Then
                If command.Type = GridBatchEditingCommandType.Update Then
                    Dim newVals = command.NewValues
                    Dim credentialsIndex As Integer = 0

                    updateValues.Add(Queries.AddRecordCred(CStr(newVals(gGridAccountCredentials.ColNames.GUID)), CStr(newVals(gGridAccountCredentials.ColNames.AccountGUID)), CInt(newVals(gGridAccountCredentials.ColNames.CredentialsIndex)), CStr(newVals(gGridAccountCredentials.ColNames.DisplayName)), CStr(newVals(gGridAccountCredentials.ColNames.Username)), CStr(newVals(gGridAccountCredentials.ColNames.AuthUsername)), CStr(newVals(gGridAccountCredentials.ColNames.Password))))
                End If
            End If

        Next

        ' Each save returns at once when its list is empty. Deletes run after both saves.
        Queries.SaveRecords(insertValues, dbTables.Accounts)
        Queries.SaveRecords(updateValues, dbTables.AccountCredentials)
        Queries.DeleteRecords(deleteGUIDs)
    End Sub
#End Region

#Region "Queries"
    Public Class Queries
        ''' <summary>
        ''' Builds the five-table DataSet the grid binds to. It loads the accounts and credentials
        ''' of one scheme and group, pads the credentials, and adds the lookup tables for the
        ''' dropdown columns.
        ''' </summary>
        Public Shared Function getAccounts(ByVal schemeGUID As String, ByVal groupGUID As String, ByVal maxProxies As Integer) As DataSet
            Dim tblCredentials_name = GetTableName(dbTables.AccountCredentials)
            Dim tblAccounts_name = GetTableName(dbTables.Accounts)
            Dim tblGroups_name = GetTableName(dbTables.Groups)

            ' Nothing becomes "", and single quotes are doubled, because the values are placed
            ' inside quoted SQL literals below.
            Dim safeSchemeGUID As String = If(schemeGUID, "").Replace("'", "''")
            Dim safeGroupGUID As String = If(groupGUID, "").Replace("'", "''")

            Dim whereGrp As String = String.Format("SchemeGUID='{0}' AND GroupGUID='{1}' AND Deleted=0", safeSchemeGUID, safeGroupGUID)
            ' Only accounts not marked deleted are loaded, sorted by description in ascending
            ' order.
            Dim tblA = SELECT_FROM_TABLE(tblAccounts_name, "*", "description", OrderBY.ASC, whereGrp, 0)

            ' Credentials are chosen through a subquery on the accounts of the same scheme and
            ' group. Sorting by CredentialsIndex keeps the slot order.
            Dim whereAcc As String = String.Format("AccountGUID IN (SELECT GUID FROM {0} WHERE SchemeGUID='{1}' AND GroupGUID='{2}')", tblAccounts_name, safeSchemeGUID, safeGroupGUID)
            Dim tblC = SELECT_FROM_TABLE(tblCredentials_name, "*", "CredentialsIndex", OrderBY.ASC, whereAcc, 0)

            Dim tempAccounts As List(Of Accounts) = Data.DataTableToList(Of Accounts)(tblA)
            Dim tempAccountCredentials As List(Of AccountCredentials) = Data.DataTableToList(Of AccountCredentials)(tblC)

            For Each acc In tempAccounts
                ' PcInfo is stored as "type|text". "3|abc" gives type 3 and text "abc". A value
                ' with no "|" or a non-numeric first part keeps type 0 and leaves PcInfoString as
                ' loaded.
                Dim temp() As String = Split(acc.PcInfo, "|")
                acc.PcInfoType = 0
                If temp.Length > 1 AndAlso IsNumeric(temp(0)) Then
                    acc.PcInfoType = CInt(temp(0))
                    acc.PcInfoString = temp(1)
                End If
            Next

            For Each acc In tempAccounts
                ' Counts existing credentials per account. The search runs over the full list for
                ' each account.
                Dim currentCredentialsCount As Integer = tempAccountCredentials.FindAll(Function(x) x.AccountGUID = acc.GUID).Count

                ' Fills the missing slots up to maxProxies. An account with 1 credential and
                ' maxProxies 3 gets new rows with index 1 and 2. Each has a fresh GUID on every
                ' load, and the loop adds nothing when the account already has enough.
                For i As Integer = currentCredentialsCount To maxProxies - 1
                    Dim newCredential As New AccountCredentials()
                    newCredential.GUID = Common.NewGUID(32)
                    newCredential.AccountGUID = acc.GUID
                    newCredential.CredentialsIndex = i
                    tempAccountCredentials.Add(newCredential)
                Next
            Next

            Dim dsAcc As DataTable = Data.ListToDataTable(Of Accounts)(tempAccounts, "ACCOUNTS")
            Dim dsCred As DataTable = Data.ListToDataTable(Of AccountCredentials)(tempAccountCredentials, "ACCOUNT_CREDENTIALS")

            Dim dtPolls As DataTable = Converts.EnumToDataTable(GetType(Polls), True)

            ' Removes the OnedriveDownloadLog entry so it is not offered in the poll dropdown. The
            ' check guards against it being absent.
            Dim delRows() = dtPolls.Select($"name='{[Enum].GetName(GetType(Polls), Polls.OnedriveDownloadLog)}'")
            If delRows.Length > 0 Then
                dtPolls.Rows.Remove(delRows(0))
            End If

            Dim ds As New DataSet
            ds.Tables.Add(dsAcc)
            ds.Tables.Add(dsCred)
            ds.Tables.Add(dtPolls)
            ds.Tables.Add(Converts.EnumToDataTable(GetType(PcInfoTypes), True))
            ds.Tables.Add(SELECT_FROM_TABLE(tblGroups_name, "GUID, description", "description", OrderBY.ASC, $"SchemeGUID='{safeSchemeGUID}'", 0))

            ' The names are set again by position. The order of the Add calls above must therefore
            ' stay the same. These names must match the DataMembers and the lookup table names
            ' used by the grid columns.
            ds.Tables(0).TableName = "ACCOUNTS"
            ds.Tables(1).TableName = "ACCOUNT_CREDENTIALS"
            ds.Tables(2).TableName = "Polls"
            ds.Tables(3).TableName = "PcInfoTypes"
            ds.Tables(4).TableName = "Groups"

            Return ds
        End Function

        <Obsolete()>
        Public Shared Function AddDeleteRecord(accountGUID As String) As List(Of FieldValue)
            Return AddRecord(False, Nothing, Nothing, accountGUID, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        End Function
        ''' <summary>
        ''' Insert records get a new GUID and the scheme and group. Update records keep the account
        ''' GUID and the group, but carry no SchemeGUID, so an update never changes the scheme.
        ''' </summary>
        Public Shared Function AddInsertRecord(schemeGUID As String, groupGUID As String, active As Boolean, description As String, pollIndex As Integer, intUsername As String, intPassword As String, pcInfo As String, costUnit As String) As List(Of FieldValue)
            Return AddRecord(True, schemeGUID, groupGUID, Nothing, active, description, pollIndex, intUsername, intPassword, pcInfo, costUnit)
        End Function
        Public Shared Function AddUpdateRecord(accountGUID As String, groupGUID As String, active As Boolean, description As String, pollIndex As Integer, intUsername As String, intPassword As String, pcInfo As String, costUnit As String) As List(Of FieldValue)
            Return AddRecord(False, Nothing, groupGUID, accountGUID, active, description, pollIndex, intUsername, intPassword, pcInfo, costUnit)
        End Function
        ''' <summary>
        ''' Builds one row of field and value pairs for UpdateMultiRows. isNewRecord decides whether
        ''' a new GUID and SchemeGUID are made or the given accountGUID is used.
        ''' </summary>
        Public Shared Function AddRecord(isNewRecord As Boolean, schemeGUID As String, groupGUID As String, accountGUID As String, active As Boolean, description As String, pollIndex As Integer, intUsername As String, intPassword As String, pcInfo As String, costUnit As String) As List(Of FieldValue)
            Dim values As New List(Of FieldValue)
            If isNewRecord Then
                values.Add(New FieldValue("GUID", Common.NewGUID(32)))
                values.Add(New FieldValue("SchemeGUID", schemeGUID))
                values.Add(New FieldValue("GroupGUID", groupGUID))
            Else
                values.Add(New FieldValue("GUID", accountGUID))
                values.Add(New FieldValue("GroupGUID", groupGUID))
            End If

            values.Add(New FieldValue("active", active))
            values.Add(New FieldValue("description", description))
            values.Add(New FieldValue("pollIndex", pollIndex))
            values.Add(New FieldValue("intUsername", intUsername))
            values.Add(New FieldValue("intPassword", intPassword))
            values.Add(New FieldValue("pcInfo", pcInfo))
            values.Add(New FieldValue("CostUnit", costUnit))

            values.ForEach(Sub(f) If f.Value Is Nothing Then f.Value = "") 'empty grid cells come as Nothing; the columns take ""
            Return values
        End Function

        ''' <summary>
        ''' Returns False and touches nothing when the list is empty. Otherwise it deletes the
        ''' accounts by GUID, then every credential whose AccountGUID is in the same list.
        ''' </summary>
        Public Shared Function DeleteRecords(ByVal deleteGUIDs As ArrayList) As Boolean
            If deleteGUIDs.Count > 0 Then
                DELETE_FROM_TABLE(GetTableName(dbTables.Accounts), deleteGUIDs, "GUID")
                DELETE_FROM_TABLE(GetTableName(dbTables.AccountCredentials), deleteGUIDs, gGridAccountCredentials.ColNames.AccountGUID)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Builds one credential row keyed by its own GUID. The column names come from the grid
        ''' constants, so they must match the database columns.
        ''' </summary>
        Public Shared Function AddRecordCred(accountCredentialGUID As String, accountGUID As String, credentialsIndex As Integer, displayName As String, username As String, authUsername As String, password As String) As List(Of FieldValue)
            Dim values As New List(Of FieldValue)
            values.Add(New FieldValue(gGridAccountCredentials.ColNames.GUID, accountCredentialGUID))
            values.Add(New FieldValue(gGridAccountCredentials.ColNames.AccountGUID, accountGUID))
            values.Add(New FieldValue(gGridAccountCredentials.ColNames.CredentialsIndex, credentialsIndex))
            values.Add(New FieldValue(gGridAccountCredentials.ColNames.DisplayName, displayName))
            values.Add(New FieldValue(gGridAccountCredentials.ColNames.Username, username))
            values.Add(New FieldValue(gGridAccountCredentials.ColNames.AuthUsername, authUsername))
            values.Add(New FieldValue(gGridAccountCredentials.ColNames.Password, password))

            values.ForEach(Sub(f) If f.Value Is Nothing Then f.Value = "") 'empty grid cells come as Nothing; the columns take ""
            Return values
        End Function

        ''' <summary>
        ''' Nothing or an empty list returns False without a database call. "GUID" is used as the
        ''' key for both tables, which works because the credentials table also names its key
        ''' "GUID".
        ''' </summary>
        Public Shared Function SaveRecords(ByVal records As List(Of List(Of FieldValue)), ByVal dbTable As dbTables) As Boolean
            If records Is Nothing OrElse records.Count = 0 Then Return False
            Dim numAffectedRows As Integer = 0

            Return SQL2.UpdateMultiRows(GetTableName(dbTable), records, gGridAccounts.ColNames.GUID, GetType(String), numAffectedRows)
        End Function
    End Class

#End Region

#Region "Tables"
    ''' <summary>
    ''' Names used by the accounts grid. DataMember must match the first table name in getAccounts,
    ''' and ColNames.group maps to the "GroupGUID" column.
    ''' </summary>
    Private Class gGridAccounts
        Friend Const DataMember = "ACCOUNTS"
        ''' <summary>
        ''' Shared by all requests in the application. It is rebuilt from scratch in rGrid_Init.
        ''' </summary>
        Friend Shared GridCols As New List(Of GridColumn)
        Friend Class ColNames
            Friend Const GUID = "GUID"
            Friend Const Active = "Active"
            Friend Const PollIndex = "pollIndex"
            Friend Const description = "description"
            Friend Const params = "params"
            Friend Const pcInfoType = "pcInfoType"
            Friend Const pcInfoString = "pcInfoString"
            Friend Const intUsername = "intUsername"
            Friend Const intPassword = "intPassword"
            Friend Const costUnit = "costUnit"
            Friend Const group = "GroupGUID"
        End Class

        Friend Class ColHeaders
            Friend Const Active = "Active"
            Friend Const PollIndex = "Poll index"
            Friend Const description = "description"
            Friend Const params = "params"
            Friend Const pcInfo = "PC info"
            Friend Const pcInfoType = "PC info type"
            Friend Const pcInfoString = "PC info string"
            Friend Const intUsername = "INT username"
            Friend Const intPassword = "INT password"
            Friend Const costUnit = "Cost unit"
            Friend Const group = "Reaffect to group"
        End Class

    End Class

    ''' <summary>
    ''' Names used by the credentials detail grid. DataMember must match the second table name in
    ''' getAccounts.
    ''' </summary>
    Private Class gGridAccountCredentials
        Friend Const DataMember = "ACCOUNT_CREDENTIALS"
        Friend Shared GridCols As New List(Of GridColumn)
        Friend Class ColNames
            Friend Const GUID = "GUID"
            ''' <summary>
            ''' Join field to the accounts table. It is also the column DeleteRecords uses to remove
            ''' credentials along with their account.
            ''' </summary>
            Friend Const AccountGUID = "AccountGUID"
            ''' <summary>
            ''' Slot number from 0 to maxProxies minus 1. getAccounts fills gaps from the current
            ''' count upward.
            ''' </summary>
            Friend Const CredentialsIndex = "CredentialsIndex"

            Friend Const DisplayName = "DisplayName"
            Friend Const Username = "Username"
            Friend Const AuthUsername = "AuthUsername"
            Friend Const Password = "Password"
        End Class

        Friend Class ColHeaders
            Friend Const DisplayName = "DisplayName"
            Friend Const Username = "Username"
            Friend Const AuthUsername = "AuthUsername"
            Friend Const Password = "Password"
        End Class
    End Class
#End Region


End Class
