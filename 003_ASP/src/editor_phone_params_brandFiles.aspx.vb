' Lists, downloads, uploads and deletes files stored for the scheme whose identifier arrives in
' the "sid" query string. InitPage runs once per request from whichever Init handler fires first,
' since the grid's Init precedes the page's; it loads the session variables, checks page rights,
' reads the edit right and loads the label texts that the grid columns need. The grid then gets
' its rows from the files query and reformats size and date on each bound row. Upload and delete
' both check the edit right again on the server. The session variables are written back on unload.
Imports Consts.Cache
Imports HelpersObnorelPublic
Imports HelpersObnorelTelerik
Imports Telerik.Web.UI
Imports Consts.URLs

Partial Class editor_phone_params_brandFiles
    Inherits System.Web.UI.Page

#Region "GENERICE variables"

    Protected vars As SessionVars
    ''' <summary>
    ''' Guard so the session check, rights check and label loading run only once, though both
    ''' rGrid_Init and Page_Init call InitPage.
    ''' </summary>
    Private pageInitialized As Boolean = False
#End Region

#Region "GRID variables"
    ''' <summary>
    ''' Filled in rGrid_Init and read again in rGrid_ColumnCreated, so both handlers work from the
    ''' same column list.
    ''' </summary>
    Private _gridCols As New List(Of HelpersObnorelTelerik.RadGrid.GridColumn)

    ''' <summary>
    ''' Command names that rGrid_ItemCommand matches against e.CommandName.
    ''' </summary>
    Private Const _c_Delete As String = "COMM_delete"
    Private Const _c_download As String = "COMM_Download"

    ''' <summary>
    ''' Field names of the file rows; GUID is also the grid's data key.
    ''' </summary>
    Private Const _i_GUID As String = "GUID"
    Private Const _i_FileName As String = "FileName"
    Private Const _i_FileSize As String = "FileSize"
    Private Const _i_CreatedDate As String = "CreatedDate"

#Region "labels"
    ''' <summary>
    ''' Filled by LoadLabels and needed before rGrid_Init builds the download and delete columns.
    ''' </summary>
    Private _t_noRecords As String
    Private _t_download As String
    Private _t_delete As String
    Private _a_delete As String
    Private _t_fileDeleted As String
    Private _t_filesUploaded As String
    Private _t_fileExists As String
    Private _t_fileTooBig As String
#End Region

#End Region

#Region "RIGHT variables"
    ''' <summary>
    ''' Stays False unless InitPage finds the right, so upload and delete are off by default.
    ''' </summary>
    Private _rightEdit As Boolean = False
#End Region

#Region "INIT, LOAD"
    Private Sub InitPage()
        If Not pageInitialized Then
            pageInitialized = True
            '
            '           get sassion variables
            '
            Try
                ' A failed cast is swallowed and leaves vars Nothing, which the next check turns
                ' into a redirect.
                vars = CType(Session("SessionVariables"), SessionVars)
            Catch : End Try

            ' OrElse keeps vars.agent from being read when vars is Nothing.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then
                Response.Redirect("../../editor/builder/error.aspx")
            End If

            With vars.agent
                PageRights.HasPageRights(vars.agent, 81, 82,
                                         "You are not allowed to see this page!")

                ' Only this second right enables upload and delete; the first only grants viewing.
                _rightEdit = PageRights.HasRight(vars.agent, 82)

            End With

            ' Runs after the session check because LoadLabels reads vars.Language.
            LoadLabels()

        End If

    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitPage()
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The hidden field is set only on the first load; the upload, grid and download
            ' handlers read "sid" from the query string directly.
            hid_SchemeGUID.Value = Request.QueryString("sid")
            If hid_SchemeGUID.Value = "" Then
                PageRights.ClearPageControls("")
            Else
                LoadObjetcs()
            End If
        End If
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        If vars IsNot Nothing Then
            ' Stores the possibly changed session object back for the next request.
            Session("SessionVariables") = vars
        End If
    End Sub
#End Region

#Region "rLoad Labels, LoadObjetcs"
    Private Sub LoadLabels()
        Dim rm As System.Resources.ResourceManager = Resources.GetResourceManager(vars.Language)
        Dim page As String = "editor_builder_phone_params_brandFiles"
        Dim section As String = ""
        Dim key As String = ""
        Dim txt As String = ""

        key = Resources.GetString(rm, page, section, 1, False)
        ' These are the only places in this page where _t_delete, _a_delete and _t_noRecords are
        ' set.
        Resources.SetGridStrings(rm, key, "", "", "", "", _t_delete, _a_delete, "", "", "", "", "", "", _t_noRecords)
        Resources.GetControlString(rm, page, section, False, btn_Upload)

        _t_download = Resources.GetString(rm, page, section, 11, False)
        _t_fileDeleted = Resources.GetString(rm, page, section, 12, False)
        _t_filesUploaded = Resources.GetString(rm, page, section, 13, False)
        _t_fileExists = Resources.GetString(rm, page, section, 14, False)
        _t_fileTooBig = Resources.GetString(rm, page, section, 15, False)

    End Sub

    Private Sub LoadObjetcs()

        ' The upload row is shown only to users with the edit right.
        tr_upload.Visible = _rightEdit

        btn_Upload.ImageUrl = Consts.URLs.Images.Icons.x32.upload
        upl_file.Attributes.Add("size", "62")

    End Sub
#End Region


#Region "rUpload"
    Protected Sub btn_Upload_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btn_Upload.Click
        Dim files As HttpFileCollection = Request.Files
        Dim fileName As String
        Dim fileSize As Integer
        Dim fileBytes() As Byte
        Dim allowedSize As Int32
        Dim os As String
        Dim msg As String

        ' Checked again here so a posted upload without the right does nothing.
        If _rightEdit AndAlso files.Count > 0 Then

            fileName = files.Get(0).FileName
            fileSize = files.Get(0).ContentLength

            ' Keeps only the part after the last backslash when a full client path is sent, e.g.
            ' "C:\docs\a.pdf" becomes "a.pdf".
            If fileName.IndexOf("\") > -1 Then
                fileName = fileName.Substring(fileName.LastIndexOf("\") + 1)
            End If

            ' A name already stored for this scheme is rejected before the size is checked.
            If Queries2.Files.FileExists(Request.QueryString("sid"), fileName) Then
                os = String.Format(_t_fileExists, fileName)
                Notification.DialogBox.ShowDialogBox(os, False, 0)

            Else
                ' 5 × 1024 × 1024 = 5,242,880 bytes; a file of exactly this size still passes
                ' because the test is strictly greater.
                allowedSize = 5 * 1024 * 1024
                If fileSize > allowedSize Then
                    msg = String.Format(_t_fileTooBig, Common.GetFileSize(allowedSize, True))
                    Notification.DialogBox.ShowDialogBox(msg, False, 0)

                ElseIf fileName > "" Then
                    ' Reads exactly ContentLength bytes from the uploaded stream.
                    fileBytes = InOut.StreamToByteArray(files.Get(0).InputStream, fileSize)

                    If Queries2.Files.SaveFile(Request.QueryString("sid"), fileName, fileSize, fileBytes) Then
                        msg = String.Format(_t_filesUploaded, 1)
                        Notification.DialogBox.ShowDialogBox(msg, True, 3)

                    End If

                    ' Rebinds even when SaveFile returns False; only the success message is
                    ' skipped.
                    rGrid.Rebind()
                End If
            End If


        End If
    End Sub
#End Region

#Region "rGrid_Init, rGrid_NeedDataSource, rGrid_ColumnCreated, rGrid_ItemDataBound, rGrid_ItemCommand"
    Protected Sub rGrid_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles rGrid.Init
        InitPage()

        HelpersObnorelTelerik.RadGrid.SetGeneralSettings(rGrid, True, "Default", 580, 160)
        HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()

        HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
        HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
        HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"

        ' The second argument is False for the GUID column, and _rightEdit for the delete column
        ' below.
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_GUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_FileName, True, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_FileSize, True, "", 0, HorizontalAlign.NotSet, HorizontalAlign.Right))
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_CreatedDate, True, "", 0, HorizontalAlign.NotSet, HorizontalAlign.Center))

        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_download, True, "", 1, GridButtonColumnType.ImageButton, _t_download, "", "ico16_download.png"))
        ' The delete column follows the edit right and carries the delete text and its
        ' confirmation text.
        _gridCols.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_Delete, _rightEdit, "", 1, GridButtonColumnType.ImageButton, _t_delete, _a_delete, "ico16_delete.png"))

        HelpersObnorelTelerik.RadGrid.RenderTableView(rGrid.MasterTableView, _gridCols)

        With rGrid.MasterTableView
            ' Makes DataKeyValues in rGrid_ItemCommand hold each row's GUID under the key "GUID".
            .DataKeyNames = New String() {_i_GUID}
            .CommandItemDisplay = GridCommandItemDisplay.None

            .ShowHeader = False
        End With
    End Sub

    Protected Sub rGrid_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rGrid.NeedDataSource
        ' Runs on first bind and on every Rebind, so uploads and deletes show up at once.
        rGrid.DataSource = Queries2.Files.GetFiles(Request.QueryString("sid"), False)

    End Sub

    Protected Sub rGrid_ColumnCreated(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles rGrid.ColumnCreated
        HelpersObnorelTelerik.RadGrid.RenderColumnCreated(_gridCols, e.OwnerTableView.Columns, True)
    End Sub

    Protected Sub rGrid_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs) Handles rGrid.ItemDataBound
        If TypeOf e.Item Is GridDataItem Then
            Dim iCol As GridDataItem = CType(e.Item, GridDataItem)

            ' The cells still hold the raw bound values here; these conversions expect a number
            ' and a parseable date and would throw on anything else.
            Dim dSize As Double = CDbl(iCol(_i_FileSize).Text)
            Dim dDate As Date = CDate(iCol(_i_CreatedDate).Text)

            iCol(_i_FileSize).Text = Common.GetFileSize(dSize, True)
            ' Dates are always formatted in German, whatever the session language.
            iCol(_i_CreatedDate).Text = Formatting.FormatDate(dDate, LanguageCodes.German, False, False, False, True)
        End If
    End Sub

    Protected Sub rGrid_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles rGrid.ItemCommand
        Dim useRebind As Boolean = False
        Dim rowGUID As String = ""

        ' Items that aren't data rows have ItemIndex -1 and leave rowGUID empty.
        If e.Item.ItemIndex > -1 Then
            rowGUID = CStr(CType(e.Item.OwnerTableView.DataKeyValues.Item(e.Item.ItemIndex), System.Collections.Hashtable).Item(_i_GUID))

        End If
        Select Case e.CommandName
            Case _c_Delete
                If _rightEdit Then
                    ' Returns whether the delete succeeded, which drives the rebind and message
                    ' below.
                    useRebind = Queries2.Common.DELETE_FROM_TABLE("page_BrandFiles.rGrid_ItemCommand()", AutoprovConsts.dbTables.AB_BrandFiles, rowGUID, _i_GUID)
                End If

            Case _c_download
                ' Nothing comes back when no file matches rowGUID, and then nothing is sent.
                Dim oData As DataRow = Queries2.Files.GetFile(rowGUID)
                If oData IsNot Nothing Then
                    Dim fileName As String = CStr(oData.Item(_i_FileName))
                    Dim fileBytes() As Byte = CType(oData.Item("FileBytes"), Byte())

                    ' Writes the stored bytes to the response as a download under the stored file
                    ' name.
                    HTTP.ResponseBYTE(fileBytes, fileName, HTTP.ResponseType.Download, Nothing)
                End If

        End Select

        ' Only a successful delete sets useRebind; downloads never rebind the grid.
        If useRebind Then
            e.Item.OwnerTableView.Rebind()
            Notification.DialogBox.ShowDialogBox(_t_fileDeleted, True, 3)
        End If

    End Sub
#End Region

End Class
