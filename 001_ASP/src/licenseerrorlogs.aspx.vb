' Shows license error log entries in a paged Telerik grid. `_initPage` loads the session
' variables, checks rights and loads the localized column headers. It is guarded by a flag and
' called from both `rGrid_Init` and `Page_Init`, because the grid's Init event fires before the
' page's, and the column definitions need the headers. `NeedDataSource` loads a DataSet with an
' error-log table and a scheme table for the "key" query value. `ItemDataBound` then reformats
' each row's date and swaps the scheme GUID for the scheme's description. The session variables
' are written back to the session on Unload.
Imports Telerik.Web.UI

Imports HelpersAutoprov.XLicense
Imports HelpersObnorelTelerik
Imports HelpersObnorelPublic

Imports Res = HelpersObnorelPublic.Resources

Partial Class editor_licensing_licenseErrorLogs
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region " declarations "


#Region " grid "
    ''' <summary>
    ''' Read from the session in `_initPage` and stored back in `Page_Unload`, so changes made
    ''' during the request persist.
    ''' </summary>
    Protected vars As SessionVars

#End Region

    Protected WithEvents _rAjaxManager As Telerik.Web.UI.RadAjaxManager
    Protected WithEvents _rAjaxLoadPanel As Telerik.Web.UI.RadAjaxLoadingPanel

    ''' <summary>
    ''' Set on the first call so that later calls from `Page_Init` or `rGrid_Init` return at once,
    ''' and columns and labels are not loaded twice.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    Private _license As Lic
    Private _rightShow As Boolean = False, _rightEdit As Boolean = False
    ''' <summary>
    ''' Filled once in `rGrid_Init` and read again in `rGrid_ColumnCreated`, so both see the same
    ''' column definitions.
    ''' </summary>
    Private _gridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)

    ''' <summary>
    ''' Names of the tables expected in the DataSet returned by `GetErrorLogs`. The grid binds to
    ''' the first, and the second is only used to look up scheme descriptions.
    ''' </summary>
    Private Const pDM_errorLogs As String = "ErrorLogs"
    Private Const pDM_schems As String = "Schemes"

    ''' <summary>
    ''' Column names double as the unique keys for the `GridDataItem` indexer in `ItemDataBound`, so
    ''' they must match the data fields.
    ''' </summary>
    Private Const _i_CreatedDate As String = "CreatedDate"
    Private Const _i_SchemeGUID As String = "SchemeGUID"
    Private Const _i_CustomerNumber As String = "CustomerNumber"
    Private Const _i_MD5 As String = "MD5"
    Private Const _i_BrandID As String = "BrandID"
    Private Const _i_ErrorType As String = "ErrorType"
    Private Const _i_ErrorString As String = "ErrorString"

    ''' <summary>
    ''' Header texts set in `LoadLabels`; they must be filled before `rGrid_Init` builds the
    ''' columns.
    ''' </summary>
    Private _h_SchemeGUID As String
    Private _h_CustomerNumber As String
    Private _h_MD5 As String
    Private _h_BrandID As String
    Private _h_ErrorType As String
    Private _h_ErrorString As String

#End Region

#Region " init "

    Protected Sub _initPage()
        If _pageInitialized Then
            Return
        End If
        _pageInitialized = True

        ' `DirectCast` of a missing session entry gives Nothing, which leads to the redirect
        ' below, just as an agent with an empty GUID does.
        vars = DirectCast(Session.Item("SessionVariables"), SessionVars)
        If Not vars Is Nothing Then
            If vars.agent.GUID = "" Then
                ' `Response.Redirect` with one argument ends the response, so the rights check
                ' below runs only for a valid agent.
                Response.Redirect("../../editor/builder/error.aspx")
            End If
        Else
            Response.Redirect("../../editor/builder/error.aspx")
        End If

        With vars.agent
            _rightShow = PageRights.HasRight(vars.agent, 121)
            _rightEdit = PageRights.HasRight(vars.agent, 122)
            PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
        End With

        _license = Application("AppVarName_License")

        Me.LoadLabels()
        Me.LoadJS()
    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        _initPage()

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.LoadAjax()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        If Not vars Is Nothing Then
            Session.Item("SessionVariables") = vars
        End If
    End Sub

    Private Sub LoadAjax()
        ' The ajax manager and loading panel live on the master page; if either is missing, the
        ' `AddAjaxSetting` call below fails on Nothing.
        _rAjaxManager = DirectCast(Master.FindControl("rAjaxManager"), Telerik.Web.UI.RadAjaxManager)
        _rAjaxLoadPanel = DirectCast(Master.FindControl("rAjaxLoadPanel"), Telerik.Web.UI.RadAjaxLoadingPanel)
        ' The grid is both the trigger and the updated control, so its own paging postbacks
        ' re-render only the grid, with the loading panel shown.
        _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.rGrid, Me.rGrid, _rAjaxLoadPanel)
    End Sub

    Private Sub LoadLabels()
        ' The session language selects the resource set, and each numeric id selects one string
        ' from the page's resource file.
        Dim rm As System.Resources.ResourceManager = Res.GetResourceManager(CInt(vars.Language))
        Dim resFile As String = "editor_builder_licensing_licenseErrorLogs"
        Dim _nfttt As String = "NotFoundInObnorelTelerikResourceManager"
        Dim infoScreen As String = Res.GetString(rm, resFile, _nfttt, 1, False)
        _h_SchemeGUID = Res.GetString(rm, resFile, _nfttt, 11, True)
        _h_CustomerNumber = Res.GetString(rm, resFile, _nfttt, 12, True)
        _h_MD5 = Res.GetString(rm, resFile, _nfttt, 14, True)
        _h_BrandID = Res.GetString(rm, resFile, _nfttt, 15, True)
        _h_ErrorType = Res.GetString(rm, resFile, _nfttt, 16, True)
        _h_ErrorString = Res.GetString(rm, resFile, _nfttt, 17, True)
    End Sub

    Private Sub LoadJS()

    End Sub


#End Region

#Region " controls "

    Protected Sub rGrid_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles rGrid.Init
        _initPage()

        ' Shared defaults go first, so the page-specific paging and style settings below override
        ' them.
        HelpersObnorelTelerik.RadGrid.SetGeneralSettings(Me.rGrid, True, "Default", 0, 0)

        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()
        HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
        HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
        HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"
        With Me.rGrid
            .AllowPaging = True
            .PagerStyle.Position = Telerik.Web.UI.GridPagerPosition.Top
            .PagerStyle.Mode = GridPagerMode.NextPrevAndNumeric
            .SelectedItemStyle.ForeColor = System.Drawing.Color.Gray

            With .MasterTableView
                ' Points the master table at the error-log table inside the bound DataSet rather
                ' than its first table.
                .DataMember = pDM_errorLogs
                .CommandItemDisplay = Telerik.Web.UI.GridCommandItemDisplay.None

            End With
        End With

        ' The date column gets an empty header text, unlike the other six columns, which use the
        ' localized headers.
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(
                      _i_CreatedDate,
                      True,
                      "",
                      0,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(
                      _i_SchemeGUID,
                      True,
                      _h_SchemeGUID,
                      0,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(
                      _i_CustomerNumber,
                      True,
                      _h_CustomerNumber,
                      0,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(
                      _i_MD5,
                      True,
                      _h_MD5,
                      0,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(
                      _i_BrandID,
                      True,
                      _h_BrandID,
                      0,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(
                      _i_ErrorType,
                      True,
                      _h_ErrorType,
                      0,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(
                      _i_ErrorString,
                      True,
                      _h_ErrorString,
                      0,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet,
                      System.Web.UI.WebControls.HorizontalAlign.NotSet))

        ' Applies the collected column definitions to the master table view after all seven are
        ' added.
        HelpersObnorelTelerik.RadGrid.RenderTableView(Me.rGrid.MasterTableView, _gridCols)
    End Sub

    Protected Sub rGrid_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        ' The "key" query value filters the logs; without it, `QueryString` yields Nothing, which
        ' is passed on unchanged.
        Dim MD5 As String = Request.QueryString("key")
        Me.rGrid.DataSource = Queries2.Licensing.GetErrorLogs(MD5, pDM_errorLogs, pDM_schems)
        ' Set on each data request, so every page shows at most 10 entries.
        Me.rGrid.PageSize = 10
    End Sub


    Protected Sub rGrid_ColumnCreated(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        ' Re-applies the stored definitions to the columns the grid creates, which is why
        ' `_gridCols` is a field and not a local.
        HelpersObnorelTelerik.RadGrid.RenderColumnCreated(_gridCols, e.OwnerTableView.Columns, True)

    End Sub

    Protected Sub rGrid_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf e.Item Is Telerik.Web.UI.GridDataItem Then

            Dim item As GridDataItem = DirectCast(e.Item, GridDataItem)
            ' `CDate` parses the cell text, so text that is not a date throws here; the result is
            ' always formatted with the German language code.
            item(_i_CreatedDate).Text = Formatting.FormatDate(CDate(item(_i_CreatedDate).Text), HelpersObnorelPublic.LanguageCodes.deDE, True, True, True, True)
            Dim schemeGUID As String = item(_i_SchemeGUID).Text
            ' Linear search of the scheme table for each bound row: with 10 rows per page and 50
            ' schemes, up to 500 comparisons. The first matching GUID wins, and a row with no
            ' match keeps showing the raw GUID.
            For Each schemeRow As DataRow In DirectCast(item.OwnerTableView.DataSource, DataSet).Tables(pDM_schems).Rows
                If schemeRow("GUID") = schemeGUID Then
                    item(_i_SchemeGUID).Text = schemeRow("description")
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region

End Class
