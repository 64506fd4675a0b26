' Shows a custom-paged Telerik RadGrid of licensing log rows returned by
' Queries.Licensing.Get_logs_poll_force_demo, and requires SessionVars in the session. Both the
' page's Init and the grid's Init call InitPage. It runs once per instance, sends the user to the
' error page when the session vars or agent GUID are missing, and fills the shared column headers.
' rGrid_Init configures paging and rebuilds the shared column list gGrid.Cols. NeedDataSource
' builds a paging filter and feeds the grid's total count. ColumnCreated and ItemDataBound then
' apply column settings and reformat the Counter and Reason cells.
Imports System.Web.UI.WebControls
Imports AutoprovLibs.v2
Imports AutoprovLibs.v2.Enums
Imports HelpersObnorelTelerik

Public Class editor_licensing_logsPoll
  Inherits System.Web.UI.Page

#Region "Declarations -----------------------------------------------"
  ''' <summary>
  ''' Read from Session("SessionVariables") in InitPage; it stays Nothing if that read fails.
  ''' </summary>
  Protected vars As SessionVars

  ''' <summary>
  ''' Per-instance guard, so InitPage does its work once even though two Init handlers call it.
  ''' </summary>
  Private pPageInitialized As Boolean = False

  ''' <summary>
  ''' Paging filter for the query; it is Nothing on each new request until NeedDataSource sets it.
  ''' </summary>
  Private pFilter As Queries.Licensing.logs_poll_force_demo_filter

  Private Class gGrid

    ''' <summary>
    ''' Matched against the table view's DataMember in rGrid_ColumnCreated, so column settings apply
    ''' only to this table.
    ''' </summary>
    Friend Const DataMember As String = "SOFTPHONE_ARTICLES_MATCHING"

    ''' <summary>
    ''' Shared across all requests, so rGrid_Init clears it before adding columns again.
    ''' </summary>
    Friend Shared Cols As New List(Of RadGrid.GridColumn)

    ''' <summary>
    ''' Member names double as data field and cell keys through GetColName, so renaming a member
    ''' changes which field it binds.
    ''' </summary>
    Friend Enum ColNames As Integer
      LicenseKey
      PhoneId
      Counter
      Reason
      SchemeDescription
      SchemeGUID
      ParentTagStr
      RoboTimeStamp
    End Enum
    Friend Shared Function GetColName(ByVal colName As ColNames) As String
      ' For example, ColNames.Counter gives "Counter", which indexes the grid cell in
      ' ItemDataBound.
      Return [Enum].GetName(GetType(ColNames), colName)
    End Function

    ''' <summary>
    ''' Shared header texts filled by LoadLabels; they must be set before rGrid_Init builds the
    ''' columns that use them.
    ''' </summary>
    Friend Class ColHeaders
      Friend Shared LicenseKey As String
      Friend Shared PhoneId As String
      Friend Shared Counter As String
      Friend Shared Reason As String
      Friend Shared SchemeDescription As String
      Friend Shared SchemeGUID As String
      Friend Shared ParentTagStr As String
      Friend Shared RoboTimeStamp As String
    End Class
  End Class

  Const pDefaultPageSize As Integer = 20
#End Region

  Protected WithEvents rGrid As Telerik.Web.UI.RadGrid

#Region "Init & load-------------------------------------------------"
  ''' <summary>
  ''' A child control's Init runs before the page's, so rGrid_Init may be the first caller; the flag
  ''' keeps the work to one run.
  ''' </summary>
  Private Sub InitPage()
    If Not pPageInitialized Then
      pPageInitialized = True

      ' Any error reading the session is swallowed, and the Nothing check below then handles it.
      Try
        vars = Session("SessionVariables")
      Catch

      End Try

      ' OrElse skips the GUID check when vars is Nothing, which avoids dereferencing it.
      If vars Is Nothing OrElse vars.agent.GUID = "" Then
        Response.Redirect("../../editor/builder/error.aspx")
      End If

      LoadLabels()
    End If
  End Sub
  Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
    InitPage()
  End Sub
  Private Sub LoadLabels()
    gGrid.ColHeaders.LicenseKey = "LicenseKey"
    gGrid.ColHeaders.PhoneId = "PhoneId"
    gGrid.ColHeaders.Counter = "Counter"
    gGrid.ColHeaders.Reason = "Reason"
    gGrid.ColHeaders.SchemeDescription = "SchemeDescription"
    gGrid.ColHeaders.SchemeGUID = "SchemeGUID"
    gGrid.ColHeaders.ParentTagStr = "ParentTagStr"
    ' Only RoboTimeStamp gets a header, "TimeStamp", that differs from its column name.
    gGrid.ColHeaders.RoboTimeStamp = "TimeStamp"

  End Sub
#End Region

#Region "Set Grid-------------------------------------------------"

  Protected Sub rGrid_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles rGrid.Init
    InitPage()

    Dim grid = CType(sender, Telerik.Web.UI.RadGrid)

    RadGrid.SetGeneralSettings(grid, True, "Default", 0, 0)
    RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
    RadGrid.ImgURLEdit = "ico16_edit.png"
    RadGrid.ImgURLUpdate = "ico16_update.png"
    RadGrid.ImgURLCancel = "ico16_cancel.png"

    With grid.MasterTableView
      .DataMember = gGrid.DataMember

      .CommandItemDisplay = Telerik.Web.UI.GridCommandItemDisplay.None
      .AllowPaging = True
      ' With custom paging the grid does not slice rows itself. The data source supplies one page,
      ' and VirtualItemCount supplies the total for the pager.
      .AllowCustomPaging = True
      .PageSize = pDefaultPageSize
      .PagerStyle.Mode = Telerik.Web.UI.GridPagerMode.NextPrevAndNumeric
      .PagerStyle.Position = Telerik.Web.UI.GridPagerPosition.Top
    End With

    'columns -------------------------
    gGrid.Cols.Clear()

    gGrid.Cols.Add(New RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.LicenseKey), True, gGrid.ColHeaders.LicenseKey, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    gGrid.Cols.Add(New RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.PhoneId), True, gGrid.ColHeaders.PhoneId, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    ' Counter and RoboTimeStamp are the only columns with a nonzero number (40 and 160) and right
    ' alignment; the others pass 0 and NotSet.
    gGrid.Cols.Add(New RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.Counter), True, gGrid.ColHeaders.Counter, 40, HorizontalAlign.Right, HorizontalAlign.Right))
    gGrid.Cols.Add(New RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.Reason), True, gGrid.ColHeaders.Reason, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    gGrid.Cols.Add(New RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.SchemeDescription), True, gGrid.ColHeaders.SchemeDescription, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    gGrid.Cols.Add(New RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.SchemeGUID), True, gGrid.ColHeaders.SchemeGUID, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    gGrid.Cols.Add(New RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.ParentTagStr), True, gGrid.ColHeaders.ParentTagStr, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
    gGrid.Cols.Add(New RadGrid.GridColumn(gGrid.GetColName(gGrid.ColNames.RoboTimeStamp), True, gGrid.ColHeaders.RoboTimeStamp, 160, HorizontalAlign.Right, HorizontalAlign.Right))

    ' Applies the freshly rebuilt column list to the master table view.
    RadGrid.RenderTableView(grid.MasterTableView, gGrid.Cols)

  End Sub

#End Region

#Region "Filters & data source-------------------------------------------------"
  Private Sub ResetFilterValues()
    ' Built from the page size alone; it is used on initial load, before any page index is chosen.
    pFilter = New Queries.Licensing.logs_poll_force_demo_filter(rGrid.MasterTableView.PageSize)
  End Sub
  Private Sub SetFilter(ByVal pageIndex As Integer, ByVal pageSize As Integer)
    pFilter = New Queries.Licensing.logs_poll_force_demo_filter(pageIndex, pageSize)
  End Sub
  Protected Sub rGrid_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
    Dim virtualItemCount As Integer = 0

    ' An initial load always resets the filter. Other rebinds, such as paging, use the current
    ' page index and size, but only when no filter exists yet in this request.
    If e.RebindReason = Telerik.Web.UI.GridRebindReason.InitialLoad Then
      ResetFilterValues()
    Else
      If pFilter Is Nothing Then
        SetFilter(rGrid.MasterTableView.CurrentPageIndex, rGrid.MasterTableView.PageSize)
      End If
    End If

    ' The grid's total becomes whatever virtualItemCount holds after this call; it stays 0 unless
    ' the query sets it through a ByRef parameter.
    rGrid.DataSource = Queries.Licensing.Get_logs_poll_force_demo(virtualItemCount, pFilter)
    rGrid.MasterTableView.VirtualItemCount = virtualItemCount

  End Sub
#End Region

#Region "Columns created and items binding"
  Protected Sub rGrid_ColumnCreated(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
    Select Case e.OwnerTableView.DataMember
      Case gGrid.DataMember
        RadGrid.RenderColumnCreated(gGrid.Cols, e.OwnerTableView.Columns, True)
    End Select

  End Sub
  Protected Sub rGrid_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs) Handles rGrid.ItemDataBound
    If TypeOf e.Item Is Telerik.Web.UI.GridDataItem Then
      Dim gItem As Telerik.Web.UI.GridDataItem = CType(e.Item, Telerik.Web.UI.GridDataItem)

      ' The cell text is converted implicitly to Integer, so it must hold a number.
      Dim Counter As Integer = gItem(gGrid.GetColName(gGrid.ColNames.Counter)).Text

      ' The text is converted to the enum through its underlying numeric value, so the cell must
      ' hold the reason's number, not its name.
      Dim Reason As ForceDemoReason = gItem(gGrid.GetColName(gGrid.ColNames.Reason)).Text

      ' Format with "00" pads to at least two digits: 7 becomes "07", and 123 stays "123".
      gItem(gGrid.GetColName(gGrid.ColNames.Counter)).Text = (Format(Counter, "00"))
      ' Replaces the number with the member name; Enum.GetName returns Nothing for an undefined
      ' value, which leaves the cell text empty.
      gItem(gGrid.GetColName(gGrid.ColNames.Reason)).Text = [Enum].GetName(GetType(ForceDemoReason), Reason)


    End If
  End Sub

#End Region

End Class
