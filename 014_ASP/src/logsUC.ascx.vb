' Shows log records in a Telerik RadGrid, limited to one scheme when the "sid" query string is
' set. Agents with the delete right can also clear those records. The grid's Init and the
' control's Init both call _initPage, which runs only once; it loads session state, checks rights,
' reads localized labels and builds the clear button. rGrid_Init then defines the columns, paging
' and inline CSS, NeedDataSource supplies the rows and page size, ItemCreated places the clear
' button with a confirmation dialog, and ItemDataBound reformats dates and error codes, shortens
' schemes and masks license keys. Unload writes the session state back.
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports HelpersObnorelPublic
Imports HelpersObnorelTelerik

Public Class editor_logs_logsUC
    Inherits System.Web.UI.UserControl

#Region "DECLARATIONS"
#Region "GENERAL"
    ''' <summary>
    ''' Loaded from Session("SessionVariables") in _initPage and stored back in Page_Unload.
    ''' NeedDataSource reads the agent type, schemes and page-size settings from it, so it must be
    ''' set before the grid binds.
    ''' </summary>
    Protected vars As SessionVars
    ''' <summary>
    ''' Both Page_Init and rGrid_Init call _initPage. In ASP.NET a child control's Init runs before
    ''' its parent's, so the grid usually triggers initialization first; this flag keeps the second
    ''' call from loading everything again.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    ''' <summary>
    ''' Set from the agent's rights in _initPage. The delete flag decides whether the clear button
    ''' exists and whether the command row is shown.
    ''' </summary>
    Private _rightShow As Boolean
    Private _rightDelete As Boolean
#End Region

#Region "RADGRID"
    ''' <summary>
    ''' Filled in rGrid_Init and then read by both RenderTableView and RenderColumnCreated, so it
    ''' must be complete before the grid creates its columns.
    ''' </summary>
    Private _gridCols As New List(Of RadGrid.GridColumn)
    ''' <summary>
    ''' Tag assigned to the master table view so ItemCreated can recognize that table's command
    ''' item.
    ''' </summary>
    Private Const _dataMember As String = "DATAMEMBER"
#End Region

#Region "GRID ELEMENTS"
    ''' <summary>
    ''' These strings name the data fields for the columns and also index the cells in
    ''' ItemDataBound, so a rename must keep both uses in step.
    ''' </summary>
    Private Const _i_CreatedDate As String = "CreatedDate"
    Private Const _i_scheme As String = "scheme"
    Private Const _i_foundAccount As String = "foundAccount"
    Private Const _i_errorIndex As String = "errorIndex"

    Private Const _i_reqLIC As String = "reqLIC"
    Private Const _i_reqLCID As String = "reqLCID"
    Private Const _i_LicenseKey As String = "LicenseKey"
    Private Const _i_VersionID As String = "VersionID"
    Private Const _i_WindowsUser As String = "WindowsUser"
    Private Const _i_LocalIP As String = "LocalIP"

    Private Const _i_reqDisplayName As String = "reqDisplayName"
    Private Const _i_reqUsername As String = "reqUsername"
    Private Const _i_reqAuthUsername As String = "reqAuthUsername"
    Private Const _i_reqPassword As String = "reqPassword"
    Private Const _i_reqIntUsername As String = "reqIntUsername"
    Private Const _i_reqIntPassword As String = "reqIntPassword"
#End Region

#Region "LABELS"
    ''' <summary>
    ''' Filled by LoadLabels from the resource manager for the session language; the values are
    ''' empty until _initPage has run.
    ''' </summary>
    Private _t_ok As String
    Private _t_cancel As String
    Private _t_pageTitle As String
    Private _t_clearLogs As String
    ''' <summary>
    ''' Text for the confirmation dialog before clearing, and for the notice shown after a
    ''' successful clear.
    ''' </summary>
    Private _a_clearLogs As String
    Private _a_logsCleared As String

    ''' <summary>
    ''' Column header captions, passed to the GridColumn definitions in rGrid_Init.
    ''' </summary>
    Private _h_CreatedDate As String
    Private _h_scheme As String
    Private _h_foundAccount As String
    Private _h_errorIndex As String
    Private _h_reqLIC As String
    Private _h_reqLCID As String
    Private _h_reqDisplayName As String
    Private _h_reqUsername As String
    Private _h_reqAuthUsername As String
    Private _h_reqPassword As String
    Private _h_reqIntUsername As String
    Private _h_reqIntPassword As String
    Private _h_LicenseKey As String
    Private _h_VersionID As String
    Private _h_WindowsUser As String
    Private _h_LocalIP As String

#End Region
#End Region

#Region "PROPERTIES"
    Protected WithEvents rGrid As Telerik.Web.UI.RadGrid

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

#Region "OBJECTS"
    ''' <summary>
    ''' Declared WithEvents, so assigning a new ImageButton in LoadObjects automatically attaches
    ''' _btn_clearLogs_Click. Without the delete right it stays Nothing.
    ''' </summary>
    Protected WithEvents _btn_clearLogs As ImageButton
#End Region

#Region "PAGE METHODS"
    Private Sub _initPage()
        If _pageInitialized Then Exit Sub
        _pageInitialized = True
        '________________________________________________________________________________________________________
        'LOAD SESSION VARS 2.0
        vars = DirectCast(Session("SessionVariables"), SessionVars)
        'CHECK IF HE HAS PERMISSIONS
        If vars Is Nothing OrElse vars.agent.GUID = "" Then
            Response.Redirect("../../editor/builder/error.aspx")
        End If
        ' Reads the show and delete rights for the current agent into the flags used across the
        ' control.
        With vars.agent : _rightShow = PageRights.HasRight(vars.agent, 61) : _rightDelete = PageRights.HasRight(vars.agent, 62) : End With
        PageRights.HasPageRights(vars.agent, _rightShow, _rightDelete, "You are not allowed to see this page!")
        '________________________________________________________________________________________________________
        LoadLabels()
        LoadObjects()
        Helpers.Common.SetPageTitle(_t_pageTitle)
    End Sub

    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        _initPage()
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
        ' Writes the possibly changed vars back so later requests see them.
        If vars IsNot Nothing Then Session("SessionVariables") = vars
    End Sub
#End Region

#Region "LOCAL METHODS"
    ''' <summary>
    ''' Each label is looked up by number within the "editor_builder_logs_logs" resource category;
    ''' the final Boolean argument differs between entries.
    ''' </summary>
    Private Sub LoadLabels()
        Dim cat As String = "editor_builder_logs_logs"
        Dim area As String = ""
        Dim def As String
        '___________________________________________________________________
        Dim rm As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
        def = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 1, False)
        '___________________________________________________________________
        _t_ok = HelpersObnorelPublic.Resources.GetGeneralString(rm, HelpersObnorelPublic.Resources.GeneralStrings.OK, "", True)
        _t_cancel = HelpersObnorelPublic.Resources.GetGeneralString(rm, HelpersObnorelPublic.Resources.GeneralStrings.Cancel, "", True)
        '___________________________________________________________________
        _t_pageTitle = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 2, True)
        _t_clearLogs = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 6, False)
        '___________________________________________________________________
        _a_clearLogs = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 7, False)
        _a_logsCleared = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 8, False)
        '___________________________________________________________________
        _h_CreatedDate = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 11, True)
        _h_scheme = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 12, True)
        _h_foundAccount = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 13, True)
        _h_errorIndex = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 14, True)
        _h_reqLIC = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 16, True)
        _h_reqLCID = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 17, True)
        _h_reqDisplayName = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 18, True)
        _h_reqUsername = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 19, True)
        _h_reqAuthUsername = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 20, True)
        _h_reqPassword = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 21, True)
        _h_reqIntUsername = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 22, True)
        _h_reqIntPassword = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 23, True)
        _h_LicenseKey = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 31, True)
        _h_VersionID = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 32, True)
        _h_WindowsUser = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 33, True)
        _h_LocalIP = HelpersObnorelPublic.Resources.GetString(rm, cat, area, 34, True)
    End Sub

    Private Sub LoadObjects()
        ' The button is created only for agents with the delete right.
        If _rightDelete Then
            _btn_clearLogs = New ImageButton
            _btn_clearLogs.ID = "btn_clearLogs"
            _btn_clearLogs.ImageUrl = Consts.URLs.Images.Icons.x32.clearLogs
            _btn_clearLogs.ToolTip = _t_clearLogs
        End If
    End Sub
#End Region

#Region "BUTTONS"
    Protected Sub _btn_clearLogs_Click(sender As Object, e As ImageClickEventArgs) Handles _btn_clearLogs.Click
        Dim success As Boolean
        ' A missing "sid" gives Nothing, and in VB Nothing = "" is True, so both a missing and an
        ' empty sid take the first branch.
        Dim sid As String = Request.QueryString("sid")
        ' With no scheme, the whole logs table is cleared; otherwise only rows whose SchemeGUID
        ' equals sid are deleted.
        If sid = "" Then
            success = Queries2.Common.CLEAR_TABLE("page_allLogs.btn_ClearLoggs_Click()", AutoprovConsts.dbTables.logs)
        Else
            success = Queries2.Common.DELETE_FROM_TABLE("page_allLogs.btn_ClearLoggs_Click()", AutoprovConsts.dbTables.logs,
                                               sid, "SchemeGUID")
        End If
        ' In a single-line If, both statements after Then are conditional, so the grid rebinds,
        ' and NeedDataSource runs again, only on success.
        If success Then Notification.DialogBox.ShowDialogBox(_a_logsCleared, True, 3) : rGrid.Rebind()
    End Sub
#End Region

#Region "RADGRID"
    Protected Sub rGrid_Init(sender As Object, e As EventArgs) Handles rGrid.Init

        ' The grid can fire Init before the user control does, so labels and rights must be ready
        ' here for the headers and command row.
        _initPage()
        'SET RADGRID GENERAL SETTINGS
        RadGrid.SetGeneralSettings(rGrid, True, "Default", 0, 0)
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()

        ' Image folder and file names that the RadGrid helper uses for edit, update and cancel
        ' icons.
        RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        RadGrid.ImgURLEdit = "ico16_edit.png"
        RadGrid.ImgURLUpdate = "ico16_update.png"
        RadGrid.ImgURLCancel = "ico16_cancel.png"
        'DEFINE GRID COLUMNS
        With _gridCols
            ' Each entry gives a field key, a visibility flag and a header caption, in the order
            ' they are added.
            .Add(New RadGrid.GridColumn(_i_CreatedDate, True, _h_CreatedDate, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_foundAccount, True, _h_foundAccount, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_errorIndex, True, _h_errorIndex, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            ' The scheme column is visible only when no sid is given; with a sid, every row
            ' belongs to that one scheme.
            .Add(New RadGrid.GridColumn(_i_scheme, Request.QueryString("sid") = "", _h_scheme, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

            .Add(New RadGrid.GridColumn(_i_reqLIC, True, _h_reqLIC, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_reqLCID, True, _h_reqLCID, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

            .Add(New RadGrid.GridColumn(_i_reqDisplayName, True, _h_reqDisplayName, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_reqUsername, True, _h_reqUsername, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_reqAuthUsername, True, _h_reqAuthUsername, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_reqPassword, True, _h_reqPassword, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_reqIntUsername, True, _h_reqIntUsername, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_reqIntPassword, True, _h_reqIntPassword, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_LicenseKey, True, _h_LicenseKey, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_VersionID, True, _h_VersionID, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

            .Add(New RadGrid.GridColumn(_i_WindowsUser, True, _h_WindowsUser, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
            .Add(New RadGrid.GridColumn(_i_LocalIP, True, _h_LocalIP, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        End With

        ' Applies the finished column list to the master table view; columns added to _gridCols
        ' after this call would not be rendered.
        RadGrid.RenderTableView(rGrid.MasterTableView, _gridCols)
        'LOAD COLUMS
        With rGrid.MasterTableView

            .DataMember = _dataMember  'WITH THIS PROPERTY GETTING INTO QUERYSTRING WE CAN SAY THAT ITEMCREATED/DATABOUND..WILL BE DONE ON THIS TABLE ONLY
            '-------------------------------------------
            .CommandItemDisplay = CType(IIf(_rightDelete, Telerik.Web.UI.GridCommandItemDisplay.Top, Telerik.Web.UI.GridCommandItemDisplay.None), Telerik.Web.UI.GridCommandItemDisplay)
            .AllowPaging = True
            .PagerStyle.Mode = Telerik.Web.UI.GridPagerMode.NextPrevAndNumeric
            .PagerStyle.Position = Telerik.Web.UI.GridPagerPosition.Top
        End With

        ' Initial page size; NeedDataSource replaces it with the session setting every time it
        ' supplies data.
        rGrid.PageSize = 50

        'DEFINE INLINE CSS STYLE
        Dim skin As String = "Default"
        Dim css As New StringBuilder
        Dim nl As String = Environment.NewLine
        ' Builds a comma-separated selector list for the "Default" skin, the same skin passed to
        ' SetGeneralSettings. For example, the first line becomes ".RadGrid_Default .rgRow td,",
        ' and the last selector has no comma before the shared rule block.
        css.AppendFormat(nl & ".RadGrid_{0} .rgRow td,", skin)
        css.AppendFormat(nl & ".RadGrid_{0} .rgAltRow td,", skin)
        css.AppendFormat(nl & ".RadGrid_{0} .rgEditRow td,", skin)
        css.AppendFormat(nl & ".RadGrid_{0} .rgFooter td,", skin)
        css.AppendFormat(nl & ".RadGrid_{0} .rgFilterRow td,", skin)
        css.AppendFormat(nl & ".RadGrid_{0} .rgHeader,", skin)
        css.AppendFormat(nl & ".RadGrid_{0} .rgResizeCol,", skin)
        css.AppendFormat(nl & ".RadGrid_{0} .rgGroupHeader td", skin)
        css.Append(nl & "{")
        css.Append(nl & "   font-size:80% !important;")
        css.Append(nl & "   padding-left:3px !important;")
        css.Append(nl & "   padding-right:3px !important;")
        css.Append(nl & "}")
        Styles.RegisterStyleBlock(css, "")
    End Sub

    Protected Sub rGrid_NeedDataSource(source As Object, e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        Dim sid As String = Request.QueryString("sid")

        ' Passes the sid, an empty string, a flag for agent types below 2 and the agent's schemes;
        ' the rows come back already filtered by these values.
        rGrid.DataSource = Queries2.Logs.getLogs(sid, "", vars.agent.AgentType < 2, vars.agent.Schemes)
        '___________________________________________________________________
        rGrid.PageSize = IIf(sid = "", vars.sys_recordsetCountAllLogs, vars.sys_recordsetCountLogs)
    End Sub

    Protected Sub rGrid_ColumnCreated(sender As Object, e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        ' Applies the stored column definitions to each column the grid creates.
        RadGrid.RenderColumnCreated(_gridCols, e.OwnerTableView.Columns, True)
    End Sub

    Protected Sub rGrid_ItemCreated(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs) Handles rGrid.ItemCreated
        '________________________________________________________________________________________________________
        'COMMAND ITEM
        If TypeOf e.Item Is Telerik.Web.UI.GridCommandItem AndAlso e.Item.OwnerTableView.DataMember = _dataMember Then
            ' Places the clear button in the command row and ties it to a jQuery UI confirmation
            ' that uses _a_clearLogs as its text and the OK and Cancel labels as its buttons.
            RadGrid.RenderCommandRow(DirectCast(e.Item, Telerik.Web.UI.GridCommandItem), False, "", "", "", _btn_clearLogs)
            jQueryUI.RegisterDialogConfirm(_btn_clearLogs, _a_clearLogs, _t_ok, _t_cancel, True, "", "", True)
        End If
    End Sub

    Protected Sub rGrid_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs) Handles rGrid.ItemDataBound
        '________________________________________________________________________________________________________
        'MODIFY ITEMS
        If TypeOf e.Item Is Telerik.Web.UI.GridDataItem Then
            With DirectCast(e.Item, Telerik.Web.UI.GridDataItem)
                ' Parses the rendered date text with CDate under the current culture, then
                ' reformats it through MySqlDate; text that is not a date would throw here.
                .Item(_i_CreatedDate).Text = HelpersObnorelPublic.Common.MySqlDate(CDate(.Item(_i_CreatedDate).Text), True)
                ' The cell holds a number, which is cast to an ErrorTypes value and replaced with
                ' its readable error string.
                .Item(_i_errorIndex).Text = Helpers.Logs.GetErrorString(CType(CInt(.Item(_i_errorIndex).Text), AutoprovConsts.ErrorTypes))

                'CUT CONTENTS
                Dim value As String
                ' String comparison with > "" is True for any non-empty text.
                value = .Item(_i_scheme).Text
                ' Cuts long scheme names: a 20-character name becomes its first 12 characters plus
                ' "...", while 12 or fewer are left as is.
                If value > "" AndAlso value.Length > 12 Then .Item(_i_scheme).Text = value.Substring(0, 12) & "..."

                'CUT LICENSE KEY AS STAND IT IN DB WITHOUT + CHARACTERS
                value = .Item(_i_LicenseKey).Text
                ' An empty cell renders as "&nbsp;", so that value is left unmasked and unchanged.
                If value > "" And value <> "&nbsp;" Then
                    ' Masks the key by length. For "ABCDEFGHIJKLMNOPQRST" (20 characters) it
                    ' yields "ABCD"+"EFGH"+"xxxx"+"xxxx"+"xx"+"ST" = "ABCDEFGHxxxxxxxxxxST". A
                    ' 10-character key keeps only its first 8, a 16 to 19-character key becomes
                    ' the first 8 plus "xxxxxxxx", and a key of 3 or fewer becomes empty.
                    Dim csb As New StringBuilder
                    If value.Length > 3 Then csb.Append(value.Substring(0, 4))
                    If value.Length > 7 Then csb.AppendFormat("{0}", value.Substring(4, 4))
                    If value.Length > 11 Then csb.Append("xxxx")
                    If value.Length > 15 Then csb.Append("xxxx")
                    If value.Length > 19 Then csb.AppendFormat("xx{0}", value.Substring(18, 2))
                    .Item(_i_LicenseKey).Text = csb.ToString
                End If

            End With
        End If
    End Sub
#End Region

End Class
