Imports System.Web.UI
Imports Telerik.Web.UI
Imports HelpersAutoprov
Imports HelpersAutoprov.XLicense
Imports HelpersObnorelPublic

Partial Public Class editor_licensing_API_IP_Restrictions
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Keeps the grid's column definitions and header texts in Shared members, so one copy lives
    ''' across all requests and page instances, and rGrid_Init rebuilds it on each request.
    ''' </summary>
    Private Class gGrid
        Friend Shared Cols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)
        ''' <summary>
        ''' Marks the master table view; ColumnCreated and ItemCommand compare against it and ignore
        ''' events from any other table view.
        ''' </summary>
        Friend Const DataMember As String = "SOFTPHONE_ARTICLES_MATCHING"
        ''' <summary>
        ''' Each member name doubles as a column unique name through GetColName, so renaming a
        ''' member also renames the column, the command name matched in rGrid_ItemCommand, and, for
        ''' GUID, the data key field.
        ''' </summary>
        Friend Enum ColNames
            COMMAND_EDIT
            COMMAND_DELETE
            GUID
            Description
            IPAddresses
            SchemeGUIDs
        End Enum
        ''' <summary>
        ''' Returns the member's name as text, e.g. ColNames.IPAddresses gives "IPAddresses", which
        ''' is then used as a column name, a data key name or a command name.
        ''' </summary>
        Friend Shared Function GetColName(ByVal colName As ColNames) As String
            Return [Enum].GetName(GetType(ColNames), colName)
        End Function
        ''' <summary>
        ''' Filled by LoadLabels from resource entries 11 to 13 before rGrid_Init builds the
        ''' columns; being Shared, they hold whatever the latest request loaded.
        ''' </summary>
        Friend Class ColHeaders
            Friend Shared Description As String
            Friend Shared IPAddresses As String
            Friend Shared SchemeGUIDs As String
        End Class
    End Class


    Protected WithEvents rGrid As RadGrid
    Protected vars As SessionVars   'Session variables
    ''' <summary>
    ''' Guards _initPage, which is called from both the grid's Init and the page's Init; child
    ''' controls raise Init before the page, so the grid's call usually does the work.
    ''' </summary>
    Private pPageInitialized As Boolean = False
    Private pRAjaxManager As RadAjaxManager
    Private pRAjaxLoadPanel As RadAjaxLoadingPanel
    Private pRAjaxLoadPanelSmall As RadAjaxLoadingPanel
    Private pRightShow As Boolean = False
    Private pRightEdit As Boolean = False
    Private pLicense As XLicense.Lic
    ''' <summary>
    ''' Starts as True and is not changed in this class; it controls the edit and delete columns and
    ''' the command row with the add-new button.
    ''' </summary>
    Private pIsWwwMyProvisioningSuperAdmin As Boolean = True
    Private pt_pageTitle As String
    Private pt_addNew As String
    Private pt_edit As String
    Private pt_delete As String
    Private pa_delete As String
    Private pt_noRecords As String


    ''' <summary>
    ''' Runs once per request; vars must be set before LoadLabels, because LoadLabels reads
    ''' vars.Language, and before the rights checks, which read vars.agent.
    ''' </summary>
    Private Sub _initPage()
        If pPageInitialized Then Return
        pPageInitialized = True
        '
        vars = Session.Item("SessionVariables")
        ' Response.Redirect with one argument ends the response, so the lines below do not run
        ' when the session holds no agent.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")     'If something is wrong redirect to error page.
        pLicense = Application("AppVarName_License")
        '
        pRightShow = pLicense.Licensing.Enabled And PageRights.HasRight(vars.agent, 121)
        pRightEdit = pLicense.Licensing.Enabled And PageRights.HasRight(vars.agent, 122)
        PageRights.HasPageRights(vars.agent, pRightShow, pRightEdit, "You are not allowed to see this page!")
        '
        LoadLabels()
        Helpers.Common.SetPageTitle(pt_pageTitle)
        '
        pRAjaxManager = Master.FindControl("rAjaxManager")
        pRAjaxLoadPanel = Master.FindControl("rAjaxLoadPanel")
        pRAjaxLoadPanelSmall = Master.FindControl("rAjaxLoadPanelSmall")
    End Sub

    Private Sub editor_licensing_API_IPpRestrictions_Init(sender As Object, e As EventArgs) Handles Me.Init
        _initPage()
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadAjax()
    End Sub


    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' Writes vars back to the session so that changes made to it during this request persist.
        If vars IsNot Nothing Then Session("SessionVariables") = vars
    End Sub


    Private Sub LoadAjax()
        ' The grid is both the AJAX initiator and the updated control, so its own postbacks
        ' refresh only the grid while the loading panel shows; async postbacks time out after 60
        ' seconds.
        pRAjaxManager.AjaxSettings.AddAjaxSetting(rGrid, rGrid, pRAjaxLoadPanel)
        CType(Master.FindControl("sm"), Web.UI.ScriptManager).AsyncPostBackTimeout = 60
    End Sub


    Private Sub LoadLabels()
        Dim _pageName As String = "editor_licensing_API_IP_Restrictions"
        Dim _sectionName As String = ""
        Dim _rm = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
        ' Resource entry 1 is used as the grid title for the shared grid strings, and entry 2
        ' becomes the page title.
        Dim _uiTitle As String = HelpersObnorelPublic.Resources.GetString(_rm, _pageName, _sectionName, 1, False)
        HelpersObnorelPublic.Resources.SetGridStrings(_rm, _uiTitle, pt_addNew, pt_edit, "", "", pt_delete, pa_delete, "", "", "", "", "", "", pt_noRecords)
        pt_pageTitle = HelpersObnorelPublic.Resources.GetString(_rm, _pageName, _sectionName, 2, True)
        '
        '   GRID COLUMN HEADERS
        '
        gGrid.ColHeaders.Description = HelpersObnorelPublic.Resources.GetString(_rm, _pageName, _sectionName, 11, True)
        gGrid.ColHeaders.IPAddresses = HelpersObnorelPublic.Resources.GetString(_rm, _pageName, _sectionName, 12, True)
        gGrid.ColHeaders.SchemeGUIDs = HelpersObnorelPublic.Resources.GetString(_rm, _pageName, _sectionName, 13, True)
    End Sub


    Protected Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init
        _initPage()
        Dim rg As RadGrid = sender
        HelpersObnorelTelerik.RadGrid.SetGeneralSettings(rg, True, "Default", 0, 0)
        HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
        HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
        HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"
        With rg.MasterTableView
            ' Keying rows by GUID lets rGrid_ItemCommand read a row's GUID from DataKeyValues.
            .DataKeyNames = {gGrid.GetColName(gGrid.ColNames.GUID)}
            .DataMember = gGrid.DataMember
            .CommandItemDisplay = IIf(pIsWwwMyProvisioningSuperAdmin = True, GridCommandItemDisplay.Top, GridCommandItemDisplay.None)
            .EditFormSettings.EditFormType = GridEditFormType.WebUserControl
            ' Insert and edit forms are rendered by this user control rather than by
            ' grid-generated editors.
            .EditFormSettings.UserControlName = "~/editor/licensing/API_IP_Restriction.ascx"
        End With
        With gGrid.Cols
            ' Cols is Shared, so it is cleared first; otherwise every request would append another
            ' set of columns. The order of the adds is the column order: edit, description, IPs,
            ' schemes, delete.
            .Clear()
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.COMMAND_EDIT), pIsWwwMyProvisioningSuperAdmin, 1, GridButtonColumnType.ImageButton, pt_edit))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.Description), True, gGrid.ColHeaders.Description, 0, Web.UI.WebControls.HorizontalAlign.NotSet, Web.UI.WebControls.HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.IPAddresses), True, gGrid.ColHeaders.IPAddresses, 0, Web.UI.WebControls.HorizontalAlign.NotSet, Web.UI.WebControls.HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.SchemeGUIDs), True, gGrid.ColHeaders.SchemeGUIDs, 0, Web.UI.WebControls.HorizontalAlign.NotSet, Web.UI.WebControls.HorizontalAlign.NotSet))
            .Add(New HelpersObnorelTelerik.RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.COMMAND_DELETE), pIsWwwMyProvisioningSuperAdmin, "", 1, GridButtonColumnType.ImageButton, pt_delete, pa_delete, "ico16_delete.png"))
        End With
        HelpersObnorelTelerik.RadGrid.RenderTableView(rg.MasterTableView, gGrid.Cols)
    End Sub


    Protected Sub rGrid_NeedDataSource(ByVal source As Object, ByVal e As GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        ' Only the master table is bound here; requests from detail tables get no data from this
        ' handler.
        If e.IsFromDetailTable Then Exit Sub
        Dim rg As RadGrid = source
        rg.DataSource = AutoprovLibs.v2.Queries.Licensing.Get_API_IP_Restrictions(True, "")
    End Sub 'rGrid_NeedDataSource


    Protected Sub rGrid_ColumnCreated(sender As Object, e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        ' Applies the stored column settings only to columns of the master table view.
        If e.OwnerTableView.DataMember <> gGrid.DataMember Then Exit Sub
        HelpersObnorelTelerik.RadGrid.RenderColumnCreated(gGrid.Cols, e.OwnerTableView.Columns, True)
    End Sub


    Protected Sub rGrid_ItemCreated(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemCreated
        ' The command row, shown only when CommandItemDisplay is Top, gets the add-new text and
        ' icon.
        If TypeOf e.Item Is Telerik.Web.UI.GridCommandItem Then
            HelpersObnorelTelerik.RadGrid.RenderCommandRow(e.Item, pt_addNew, "", "ico32_add.png")
        End If
    End Sub


    Protected Sub rGrid_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            Dim typedItem As GridDataItem = e.Item

            ' Rows whose DataItem is not this record type are left as rendered; otherwise the IP
            ' and scheme cells get one div per entry. An empty list adds nothing to its cell.
            If TypeOf typedItem.DataItem Is AutoprovLibs.v2.Structures.DB.ninja_keys_license_API_IP_restrictions Then

                Dim dataItem As AutoprovLibs.v2.Structures.DB.ninja_keys_license_API_IP_restrictions = typedItem.DataItem


                For Each ip As String In dataItem.IPs
                    Dim divItem As New HtmlControls.HtmlGenericControl("div")
                    divItem.Attributes.Add("class", "ip")

                    Using desc As New HtmlControls.HtmlGenericControl("span")
                        desc.Attributes.Add("class", "desc")
                        ' InnerText HTML-encodes the value, so an IP string is shown as text and
                        ' never parsed as markup.
                        desc.InnerText = ip
                        divItem.Controls.Add(desc)
                    End Using

                    ' The item indexer takes the column unique name and returns that column's cell
                    ' for this row.
                    typedItem(gGrid.GetColName(gGrid.ColNames.IPAddresses)).Controls.Add(divItem)
                Next


                ' Schemes are shown by their Description, one div per scheme, in the same layout
                ' as the IPs.
                For Each scheme As AutoprovLibs.v2.Structures.DB.ninja_keys_license_API_IP_restrictions.Scheme In dataItem.Schemes
                    Dim divItem As New HtmlControls.HtmlGenericControl("div")
                    divItem.Attributes.Add("class", "scheme")

                    Using desc As New HtmlControls.HtmlGenericControl("span")
                        desc.Attributes.Add("class", "desc")
                        desc.InnerText = scheme.Description
                        divItem.Controls.Add(desc)
                    End Using

                    typedItem(gGrid.GetColName(gGrid.ColNames.SchemeGUIDs)).Controls.Add(divItem)
                Next

            End If
        End If
    End Sub


    Protected Sub rGrid_ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs) Handles rGrid.ItemCommand
        Dim reloadData As Boolean = False
        Dim guid As String = ""
        If e.Item.OwnerTableView.DataMember <> gGrid.DataMember Then Exit Sub
        ' Only data rows have an ItemIndex of 0 or more; the command row has -1, so for InitInsert
        ' guid stays empty. For example, a delete click on the third row reads
        ' DataKeyValues(2)("GUID").
        If e.Item.ItemIndex > -1 Then guid = e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)(gGrid.GetColName(gGrid.ColNames.GUID))
        Select Case e.CommandName
            Case "InitInsert"
                ' Clearing the edit indexes closes any open edit form before the insert form
                ' opens.
                e.Item.OwnerTableView.OwnerGrid.EditIndexes.Clear()
            Case gGrid.GetColName(gGrid.ColNames.COMMAND_EDIT)
                ' Cancels a pending insert so that the insert form and the edit form are not open
                ' at the same time.
                e.Item.OwnerTableView.IsItemInserted = False
            Case gGrid.GetColName(gGrid.ColNames.COMMAND_DELETE)
                ' The grid is rebound only if this call returns True; otherwise the deleted row
                ' stays on screen until the next bind.
                reloadData = Queries2.Common.DELETE_FROM_TABLE("", AutoprovConsts.dbTables.ninja_keys_license_API_IP_restrictions, guid, "GUID")
        End Select
        If reloadData = True Then
            e.Item.OwnerTableView.OwnerGrid.Rebind()
        End If
    End Sub

End Class
