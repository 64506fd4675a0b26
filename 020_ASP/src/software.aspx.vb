Imports HelpersAutoprov
Imports HelpersObnorelPublic
Imports HelpersObnorelTelerik

Partial Public Class editor_system_software
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Holds a file path that GridPreRender compares, ignoring case, with each grid row's Path key.
    ''' A matching row is selected and its delete button is disabled. The brand1 field plays the
    ''' same role for the second grid.
    ''' </summary>
    Protected WithEvents hid_brand0_SoftwareTemplatePath As System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_brand1_SoftwareTemplatePath As System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' There is one grid per licence brand. Each grid lists the brand's executables found in the
    ''' Templates folder, and its index (0 or 1) is passed to the shared Grid* helpers.
    ''' </summary>
    Protected WithEvents rGrid_brand0 As Telerik.Web.UI.RadGrid
    Protected WithEvents rGrid_brand1 As Telerik.Web.UI.RadGrid
    ''' <summary>
    ''' These cells hold the second brand's controls. LoadObjects hides them when _enableBrand1 is
    ''' False.
    ''' </summary>
    Protected WithEvents td_01_brand1 As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents lbl_brand0_DownloadInfo As System.Web.UI.WebControls.Label
    Protected WithEvents btn_brand0_UpdateSoftware As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lbl_brand0_alertUpdate As System.Web.UI.WebControls.Label
    Protected WithEvents div_updateSoftware As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_brand1_DownloadInfo As System.Web.UI.WebControls.Label
    Protected WithEvents btn_brand1_UpdateSoftware As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lbl_brand1_alertUpdate As System.Web.UI.WebControls.Label
    Protected WithEvents div1 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents td_02_brand1 As System.Web.UI.HtmlControls.HtmlTableCell
    ''' <summary>
    ''' These are the message areas for showMessage in the client script. The script finds the
    ''' target by replacing the last character of div_message_brand0's ClientID with the brand
    ''' index. The two IDs must therefore differ only in their final character.
    ''' </summary>
    Protected WithEvents div_message_brand0 As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_message_brand1 As System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Filled from Session in _initPage and written back to Session in Page_Unload, so changes made
    ''' during the request persist.
    ''' </summary>
    Protected vars As SessionVars

#Region "Init"
    ''' <summary>
    ''' Guard flag, because _initPage is called both from Page_Init and from GridInit. A grid's Init
    ''' fires before the page's Init, so the first caller does the work and the second returns at
    ''' once.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    ''' <summary>
    ''' Read from PageRights with the codes 81 and 82. _rightEdit controls the update area, the
    ''' delete column and whether a delete command runs.
    ''' </summary>
    Private _rightShow, _rightEdit As Boolean
    Private _rAjaxManager As Telerik.Web.UI.RadAjaxManager
    Private _rAjaxLoadPanel As Telerik.Web.UI.RadAjaxLoadingPanel
    Private _license As XLicense.Lic

    ''' <summary>
    ''' True only when the licence has at least two brands and the second one is enabled with a
    ''' positive BrandID. Every access to Brands(1) elsewhere is guarded by this flag or sits in a
    ''' brand1 handler.
    ''' </summary>
    Private _enableBrand1 As Boolean

    ''' <summary>
    ''' The texts below are filled once per request by LoadLabels. They feed the grid strings, the
    ''' download info label, the client-side messages and the confirm dialog.
    ''' </summary>
    Private _t_addNew As String
    Private _t_edit As String
    Private _t_setActivated, _t_setDesactivated, _t_delete, _t_restore, _t_remove As String
    Private _a_delete, _a_remove, _a_dataSaved As String
    Private _t_noRecords As String

    Private _t_pageTitle As String
    Private _t_downloadInfoEnabled, _t_downloadInfoDisabled, _t_downloadInfoDisabledLicence As String
    Private _t_updateSuccessful As String
    Private _a_selectScheme As String
    Private _a_noSchemeFound As String
    Private _a_updateSoftware As String
    Private _a_noSoftwareFound As String
    Private _a_softwareGeneratedFormat As String
    Private _t_select As String
    Private _t_setup As String
    Private _t_formatEmptyDownloadFrom, _t_formatCouldNotSaveFileOn, _t_downloadTemplateNotEnabledDueToLicenseDate, _t_downloadTemplateNotEnabledDueToLicenseDate2 As String
    Private _t_formatFileInfoLocal, _t_formatFileInfoOnline, _t_formatFileInfoActualSoftware As String
    Private _t_dialogOK, _t_dialogCancel As String


#End Region


#Region "Grids"
    ''' <summary>
    ''' Fixed pixel sizes for the grids. _gridWidthScroll is 20 px narrower and is applied by
    ''' GridNeedDataSource when more than 8 rows are listed.
    ''' </summary>
    Private Const _divHolderWidth As Integer = 450
    Private Const _gridWidth As Integer = 448
    Private Const _gridHeight As Integer = 240
    Private Const _gridWidthScroll As Integer = 448 - 20
    ''' <summary>
    ''' Column lists are rebuilt in GridInit on every request. RenderColumnCreated in the
    ''' ColumnCreated handlers reads them, so Init must have run before columns are created.
    ''' </summary>
    Private _gridCols0, _gridCols1 As List(Of RadGrid.GridColumn)
#End Region


#Region "Variables"
    ''' <summary>
    ''' These are both DataTable column names and grid DataKeyNames. "Build" also appears literally
    ''' in the sort expression of GridNeedDataSource, so renaming it needs both places changed.
    ''' </summary>
    Private Const _i_path As String = "Path"
    Private Const _i_name As String = "Name"
    Private Const _i_version As String = "Version"
    Private Const _i_build As String = "Build"

    ''' <summary>
    ''' Command name of the delete button column, matched in GridItemCommand and used to find the
    ''' button cell in GridPreRender.
    ''' </summary>
    Private Const _c_delete As String = "COMMAND_Delete"
#End Region


#Region "Page events"
    ''' <summary>
    ''' Loads the session variables, checks rights, reads the licence and the labels, and sets the
    ''' page title. Everything later in the page assumes these fields are set.
    ''' </summary>
    Private Sub _initPage()
        If Not _pageInitialized Then
            _pageInitialized = True

            vars = Session("SessionVariables")
            ' Sends the user to the error page when no session object exists or its agent has an
            ' empty GUID.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")

            With vars.agent
                _rightShow = PageRights.HasRight(vars.agent, 81)
                _rightEdit = PageRights.HasRight(vars.agent, 82)

                ' Access check using the two rights read above. On failure it uses the given
                ' message.
                PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
            End With

            ' The licence is shared application state. Brands(0) is always read, and Brands(1)
            ' only when _enableBrand1 allows it.
            _license = Application("AppVarName_License")
            ' AndAlso short-circuits, so Brands(1) is indexed only after Count > 1 has been
            ' confirmed.
            _enableBrand1 = (_license.Brands.Count > 1 AndAlso
                             _license.Brands(1).Enabled AndAlso _license.Brands(1).BrandID > 0)

            LoadLabels()
            Helpers.Common.SetPageTitle(_t_pageTitle)

            ' The update area is shown only for agent types ranked below Reseller. LoadObjects
            ' hides it again when the edit right is missing.
            div_updateSoftware.Visible = vars.agent.AgentType < Validations.AgentType.Reseller
        End If
    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        _initPage()
    End Sub

    ''' <summary>
    ''' Ajax wiring and client script are registered on every request, including the async postbacks
    ''' from the update buttons. LoadObjects runs only on the first load, and after an update
    ''' UpdateSoftware calls it itself.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadAjax()

        If IsPostBack = False Then LoadObjects()

        LoadJS()
    End Sub

    ''' <summary>
    ''' Stores the possibly modified session object back, skipping the write when _initPage never
    ''' loaded one.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
        If vars Is Nothing = False Then Session("SessionVariables") = vars
    End Sub
#End Region


#Region "Load"
    ''' <summary>
    ''' Reads all page texts from resource section r by numeric entry, in the user's language. Entry
    ''' 1 holds the key of the section that supplies the grid texts.
    ''' </summary>
    Private Sub LoadLabels()
        Dim Resman As System.Resources.ResourceManager = Resources.GetResourceManager(vars.Language)
        Dim r As String = "editor_builder_system_software"
        Dim gridKey As String = Resources.GetString(Resman, r, "", 1, False)

        Resources.SetGridStrings(Resman, gridKey, _t_addNew, _t_edit, "", "", _t_delete, _a_delete, _t_restore, _t_remove, _a_remove, _t_setActivated, _t_setDesactivated, _a_dataSaved, _t_noRecords)

        _t_dialogOK = Resources.GetGeneralString(Resman, Resources.GeneralStrings.g11_AcceptAndClose, "", True)
        _t_dialogCancel = Resources.GetGeneralString(Resman, Resources.GeneralStrings.g12_Cancel, "", True)

        _t_pageTitle = Resources.GetString(Resman, r, "", 2, True)

        _t_downloadInfoEnabled = Resources.GetString(Resman, r, "", 4, True)
        _t_downloadInfoDisabled = Resources.GetString(Resman, r, "", 5, True)
        _t_downloadInfoDisabledLicence = Resources.GetString(Resman, r, "", 6, True)

        _a_updateSoftware = Resources.GetString(Resman, r, "", 7, False)
        _a_noSchemeFound = Resources.GetString(Resman, r, "", 8, True)
        _t_updateSuccessful = Resources.GetString(Resman, r, "", 9, True)
        _a_noSoftwareFound = Resources.GetString(Resman, r, "", 10, True)
        _a_selectScheme = Resources.GetString(Resman, r, "", 11, True)


        _a_softwareGeneratedFormat = Resources.GetString(Resman, r, "", 14, True)
        _t_select = Resources.GetString(Resman, r, "", 15, True)
        _t_setup = Resources.GetString(Resman, r, "", 16, False)

        _t_formatEmptyDownloadFrom = Resources.GetString(Resman, r, "", 21, False)
        _t_formatCouldNotSaveFileOn = Resources.GetString(Resman, r, "", 22, False)

        _t_downloadTemplateNotEnabledDueToLicenseDate = Resources.GetString(Resman, r, "", 31, False)
        _t_downloadTemplateNotEnabledDueToLicenseDate2 = Resources.GetString(Resman, r, "", 32, False)

        _t_formatFileInfoLocal = Resources.GetString(Resman, r, "", 36, False)
        _t_formatFileInfoOnline = Resources.GetString(Resman, r, "", 37, False)
        _t_formatFileInfoActualSoftware = Resources.GetString(Resman, r, "", 38, False)
    End Sub

    ''' <summary>
    ''' Each update button refreshes both update buttons, its own info label and its own grid. The
    ''' loading panel is shown only on the buttons and grids. Each grid refreshes itself on its own
    ''' commands.
    ''' </summary>
    Private Sub LoadAjax()
        _rAjaxManager = Master.FindControl("rAjaxManager")
        _rAjaxLoadPanel = Master.FindControl("rAjaxLoadPanel")

        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid_brand0, rGrid_brand0, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_brand0_UpdateSoftware, btn_brand0_UpdateSoftware, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_brand0_UpdateSoftware, btn_brand1_UpdateSoftware, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_brand0_UpdateSoftware, lbl_brand0_DownloadInfo, Nothing)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_brand0_UpdateSoftware, rGrid_brand0, Nothing)


        _rAjaxManager.AjaxSettings.AddAjaxSetting(rGrid_brand1, rGrid_brand1, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_brand1_UpdateSoftware, btn_brand1_UpdateSoftware, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_brand1_UpdateSoftware, btn_brand0_UpdateSoftware, _rAjaxLoadPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_brand1_UpdateSoftware, lbl_brand1_DownloadInfo, Nothing)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_brand1_UpdateSoftware, rGrid_brand1, Nothing)


        Try
            Dim scriptManager As System.Web.UI.ScriptManager = Master.FindControl("sm")
            ' 360 seconds, so a slow download during an async postback is not cut off by the
            ' default timeout. If the master page has no "sm" control, the resulting exception is
            ' swallowed and the default timeout stays.
            scriptManager.AsyncPostBackTimeout = 360 ' 6 minuti max

        Catch ex As Exception

        End Try
    End Sub

    Private Sub LoadObjects()
        Dim allSchemes As Boolean = vars.agent.AgentType < Validations.AgentType.Reseller
        Dim dt As DataTable = Queries2.Schemes.getSchemesList(allSchemes, vars.agent.Schemes)

        td_01_brand1.Visible = _enableBrand1
        td_02_brand1.Visible = _enableBrand1

        If _rightEdit Then
            ' The download info and update button are filled for brand 0 always, and for brand 1
            ' only when it is licensed. Without the edit right the whole update area is hidden
            ' instead.
            LoadSoftwareVersion(_license.Brands(0))

            If _enableBrand1 Then LoadSoftwareVersion(_license.Brands(1))
        Else
            div_updateSoftware.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Compares the local template executable of a brand with the version published next to its
    ''' template URL. It then fills that brand's info label, button icon, enabled state and confirm
    ''' dialog.
    ''' </summary>
    Private Sub LoadSoftwareVersion(ByVal brand As XLicense.LicBrand)
        Dim MyVersion, Build As String : MyVersion = "" : Build = ""
        Dim ShowUpdate As Boolean = False
        Dim ShowInfo As Boolean = False
        Dim brandName As String = ""
        Dim MyOnlineSoftwareDate As Date
        Dim Version, InfoOnline, Path As String
        Dim templateURL As String = ""
        Dim info As New Text.StringBuilder

        If brand.BrandID = _license.Brands(0).BrandID Then
            brandName = _license.Brands(0).BrandName
            templateURL = _license.Brands(0).TemplateURL
        ElseIf _enableBrand1 AndAlso brand.BrandID = _license.Brands(1).BrandID Then
            brandName = _license.Brands(1).BrandName
            templateURL = _license.Brands(1).TemplateURL
        End If

        ' Preferred local file is Templates\<brand>.exe. If it is missing, the last entry returned
        ' for <brand>_*.exe is used. For brand Foo with only Foo_<timestamp>.exe present, that
        ' archived copy (the naming UpdateSoftware uses) becomes Path.
        Path = String.Format("{0}{1}.exe", Consts.ConfigManager.APP_DATA_FOLDER & "Templates\", brandName)
        If IO.File.Exists(Path) = False Then
            Dim searchPattern As String = String.Format("{0}_*.exe", brandName)
            If IO.Directory.Exists(Consts.ConfigManager.APP_DATA_FOLDER & "Templates\") = False Then IO.Directory.CreateDirectory(Consts.ConfigManager.APP_DATA_FOLDER & "Templates\")

            Dim array() As String = IO.Directory.GetFiles(Consts.ConfigManager.APP_DATA_FOLDER & "Templates\", searchPattern, IO.SearchOption.TopDirectoryOnly)

            If array.Length > 0 Then
                Path = array(array.Length - 1)
            End If
        End If

        If IO.File.Exists(Path) Then
            Dim _fi As FileVersionInfo = FileVersionInfo.GetVersionInfo(Path)
            MyVersion = _fi.ProductVersion.Trim
            Build = _fi.FileVersion.Trim
        Else
            ' No local file means an update is offered, provided a template URL exists and the
            ' licence date check below allows it.
            ShowUpdate = True
        End If
        ' Empty or missing version fields become "0", so the numeric comparisons below always get
        ' a value.
        If MyVersion = "" Then MyVersion = "0"
        If Build = "" Then Build = "0"

        ' The online date defaults to a far-future date. A missing or unparsable date in
        ' version.txt therefore makes the licence-date check below block the update.
        Version = "" : InfoOnline = "" : MyOnlineSoftwareDate = New Date(2099, 12, 31)
        Dim _urlTemplate As String = templateURL
        If _urlTemplate = "" Then
            ShowInfo = False
        Else
            ShowInfo = True

            ' version.txt sits in the same folder as the template. For a template URL a/b/Foo.exe
            ' this requests a/b/version.txt.
            Dim url As String = String.Format("{0}/version.txt", _urlTemplate.Substring(0, _urlTemplate.LastIndexOf("/")))
            Dim status As Net.HttpStatusCode = Net.HttpStatusCode.OK
            Dim fileContent As String = HTTP.ReadFromURL(status, url, 10)

            If status = Net.HttpStatusCode.OK Then
                ' Expected content is version;build;yyyyMMdd. Missing trailing parts leave
                ' Version, InfoOnline or the date empty, and any extra parts are ignored.
                Dim line() As String = Split(fileContent, ";")
                Dim onlineDate As String = ""
                If line.Length > 0 Then Version = line(0)
                If line.Length > 1 Then InfoOnline = line(1)
                If line.Length > 2 Then onlineDate = line(2)

                Try
                    ' A parse failure keeps the far-future default date.
                    MyOnlineSoftwareDate = Date.ParseExact(onlineDate, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
                Catch ex As Exception

                End Try
            End If

            ' Versions are compared only when a local file exists. Otherwise ShowUpdate is already
            ' True.
            If ShowUpdate = False Then
                ' Identical version and build strings mean no update. Otherwise an update is
                ' offered if either the local version or the local build is numerically lower. For
                ' example, local 2.1 build 500 against online 2.1 build 510 gives 500 < 510, so
                ' ShowUpdate becomes True. A conversion error keeps the button off.
                If (MyVersion = Version And Build = InfoOnline) Then

                Else
                    Try
                        If (SoftwareNEW.SoftwareVersionToInteger(MyVersion) < SoftwareNEW.SoftwareVersionToInteger(Version) _
                            Or
                            HelpersObnorelPublic.Common.StringToDouble(Build) < HelpersObnorelPublic.Common.StringToDouble(InfoOnline)) Then
                            ShowUpdate = True
                        End If
                    Catch ex As Exception
                        ShowUpdate = False
                    End Try
                End If

            End If

        End If

        ' Without a template URL nothing can be downloaded, so the button is disabled and only the
        ' licence message is shown.
        If ShowInfo = False Then
            ShowUpdate = False

            info.Append(_t_downloadInfoDisabledLicence)


        ElseIf ShowUpdate And MyOnlineSoftwareDate > _license.licenseDate.AddYears(1).AddDays(7) Then
            ' An online release dated after licence date + 1 year + 7 days is not offered. With
            ' licence date L, a release at L+1y+8d is blocked, while one at exactly L+1y+7d still
            ' passes because the test is strictly greater.
            ShowUpdate = False

            info.Append(_t_downloadTemplateNotEnabledDueToLicenseDate)
            info.Append("<br>")
            info.AppendFormat(_t_formatFileInfoLocal, MyVersion, Build)
            info.Append("<br>")
            info.AppendFormat(_t_formatFileInfoOnline, Version, InfoOnline, Formatting.FormatDate(MyOnlineSoftwareDate, LanguageCodes.ITA, False, False, False, True))

        ElseIf ShowUpdate Then
            ' An update is available, so the label shows the enabled text followed by the local
            ' and online version, build and date.
            info.Append(_t_downloadInfoEnabled)
            info.Append("<br>")
            info.AppendFormat(_t_formatFileInfoLocal, MyVersion, Build)
            info.Append("<br>")
            info.AppendFormat(_t_formatFileInfoOnline, Version, InfoOnline, Formatting.FormatDate(MyOnlineSoftwareDate, LanguageCodes.ITA, False, False, False, True))

        Else
            ' No update is needed, so only the current local version and build are shown.
            info.Append(_t_downloadInfoDisabled)
            info.Append("<br>")
            info.AppendFormat(_t_formatFileInfoActualSoftware, MyVersion, Build)

        End If

        ' Results go to the controls of the brand that matches by BrandID. The sync icon is active
        ' only when an update is possible, and the same flag enables the button.
        If brand.BrandID = _license.Brands(0).BrandID Then
            btn_brand0_UpdateSoftware.ImageUrl = IIf(ShowUpdate, Consts.URLs.Images.Icons.x48.sync, Consts.URLs.Images.Icons.x48.sync_)
            lbl_brand0_DownloadInfo.Text = info.ToString
            btn_brand0_UpdateSoftware.Enabled = ShowUpdate

            ' A client-side confirm dialog must be accepted before the button posts back.
            jQueryUI.RegisterDialogConfirm(btn_brand0_UpdateSoftware, _a_updateSoftware, _t_dialogOK, _t_dialogCancel, True, "", "", True)

        ElseIf _enableBrand1 AndAlso brand.BrandID = _license.Brands(1).BrandID Then
            btn_brand1_UpdateSoftware.ImageUrl = IIf(ShowUpdate, Consts.URLs.Images.Icons.x48.sync, Consts.URLs.Images.Icons.x48.sync_)
            lbl_brand1_DownloadInfo.Text = info.ToString
            btn_brand1_UpdateSoftware.Enabled = ShowUpdate

            jQueryUI.RegisterDialogConfirm(btn_brand1_UpdateSoftware, _a_updateSoftware, _t_dialogOK, _t_dialogCancel, True, "", "", True)

        End If
    End Sub

    ''' <summary>
    ''' Each click handler passes its brand index, which selects the message area, along with its
    ''' brand's name, URL and grid.
    ''' </summary>
    Protected Sub btn_brand0_UpdateSoftware_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btn_brand0_UpdateSoftware.Click
        UpdateSoftware(0, _license.Brands(0).BrandName, _license.Brands(0).TemplateURL, rGrid_brand0)
    End Sub

    Protected Sub btn_brand1_UpdateSoftware_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btn_brand1_UpdateSoftware.Click
        UpdateSoftware(1, _license.Brands(1).BrandName, _license.Brands(1).TemplateURL, rGrid_brand1)
    End Sub

    ''' <summary>
    ''' Downloads the template, archives any existing &lt;brand&gt;.exe, saves the new file,
    ''' optionally signs it and fetches the matching zip. It then reloads the version info and the
    ''' grid, and reports the outcome in the brand's message area.
    ''' </summary>
    Private Sub UpdateSoftware(ByVal index As Integer, ByVal brandName As String, ByVal templateURL As String, ByVal gridToUpdate As Telerik.Web.UI.RadGrid)
        Dim obtainedFile() As Byte
        Dim path As String = String.Format("{0}{1}.exe", Consts.ConfigManager.APP_DATA_FOLDER & "Templates\", brandName)

        obtainedFile = HTTP.DownloadFromURL(templateURL)

        ' When nothing is downloaded, the existing file is left in place and an error naming the
        ' URL is shown.
        If obtainedFile Is Nothing OrElse obtainedFile.Length = 0 Then
            Dim errMessage As String = String.Format(_t_formatEmptyDownloadFrom, templateURL)
            LoadJSMessage(index, errMessage, False)

        Else
            Dim fi As New IO.FileInfo(path)
            If fi.Exists Then

                'move and rename the actual file
                Dim MovedFilename As String
                Dim Filename1 As String, Extension As String, UniqueNumb As Integer
                Dim ActualdateAndTime As Date

                ' Splits ...\Templates\Foo.exe into ...\Templates\Foo and .exe. The archive name
                ' is Foo_<yyyyMMddHHmm>.exe from the file's last write time. Further collisions
                ' become Foo_<stamp>_(2).exe, then (3), and so on, since UniqueNumb is raised
                ' before its first use. These names still contain the brand name, so the grid
                ' lists them.
                Filename1 = Left(path, path.LastIndexOf("."))
                Extension = Right(path, Len(path) - Len(Filename1))

                ActualdateAndTime = IO.File.GetLastWriteTime(path)
                MovedFilename = String.Format("{0}_{1}{2}", Filename1, Format(ActualdateAndTime, "yyyyMMddHHmm"), Extension)
                UniqueNumb = 1
                While IO.File.Exists(MovedFilename)
                    UniqueNumb += 1
                    Dim arguments() As String = New String() {Filename1, Format(ActualdateAndTime, "yyyyMMddHHmm"), CStr(UniqueNumb), Extension}
                    MovedFilename = String.Format("{0}_{1}_({2}){3}", arguments)
                End While

                fi.MoveTo(MovedFilename)
            End If

            Dim savPath As String = ""
            ' The new file is written only after the old one has been moved away, so the path is
            ' free.
            If InOut.BytesToFile(savPath, obtainedFile, path) Then
                ' Signing happens only when the check on the licence's customer GUID returns True.
                Dim isSigned As Boolean = HelpersAutoprov.Common.IsMelvaRex(_license.customerGUID)
                If isSigned Then
                    AutoprovLibs.v2.Setup.SignSoftware(path)
                End If

                ' The .zip beside the executable is refreshed only after the .exe was saved
                ' successfully.
                RefreshDeployZipFile(index, path, brandName, templateURL)

                ' Recomputes the download info, which normally disables the button now that local
                ' and online versions match, and reloads the file list.
                LoadObjects()
                gridToUpdate.Rebind()

                LoadJSMessage(index, _t_updateSuccessful, True)

            Else
                Dim errMessage As String = String.Format(_t_formatCouldNotSaveFileOn, path)
                LoadJSMessage(index, errMessage, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Derives the zip URL and the local zip path from the executable ones. For a/b/Foo.exe and
    ''' ...\Templates\Foo.exe it downloads a/b/Foo.zip into ...\Templates\Foo.zip. Download errors
    ''' are shown as a message and do not stop the update.
    ''' </summary>
    Private Sub RefreshDeployZipFile(ByVal index As Integer, ByVal savePath As String, ByVal brandName As String, ByVal templateURL As String)
        templateURL = Left(templateURL, templateURL.LastIndexOf(".exe"))
        templateURL = String.Format("{0}.zip", templateURL)

        savePath = String.Format("{0}\{1}", Left(savePath, savePath.LastIndexOf("\")), String.Format("{0}.zip", brandName))

        Try
            HTTP.DownloadFromURL(templateURL, savePath)

        Catch ex As Exception
            LoadJSMessage(index, ex.Message, False)
        End Try

    End Sub

    ''' <summary>
    ''' Emits a call to showMessage that runs once the DOM is ready. The message is escaped for the
    ''' single-quoted literal, and the Boolean is lowercased into a JavaScript true or false.
    ''' Registering with ScriptManager is what delivers the script during async Ajax postbacks.
    ''' </summary>
    Private Sub LoadJSMessage(ByVal index As Integer, ByVal message As String, ByVal trueFalse As Boolean)
        Dim js As New Text.StringBuilder
        Dim LF As String = Environment.NewLine

        js.AppendFormat("$(function(){{ showMessage({0}, '{1}', {2}) }});", index, HttpUtility.JavaScriptStringEncode(message), trueFalse.ToString.ToLower)
        Scripts.RegisterClientScriptBlock(js.ToString, "js_editor_system_software_message")

        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Page, Page.GetType, "js_editor_system_software_message", js.ToString, True)
    End Sub

    ''' <summary>
    ''' Defines the client functions used by the page. showMessage is the one that LoadJSMessage
    ''' calls after an update.
    ''' </summary>
    Private Sub LoadJS()
        Dim js As New Text.StringBuilder
        Dim LF As String = Environment.NewLine

        js.Append(LF & "function schemeSelected(index, $obj) {")
        ' A non-empty selected value compares greater than the empty string, so the action
        ' proceeds. Otherwise a warning is shown and false cancels it.
        js.Append(LF & "    if ($obj.val() > '') return true;")
        js.AppendFormat(LF & "  showMessage(index, '{0}', false);", _a_selectScheme)
        js.AppendFormat(LF & "  return false;")
        js.Append(LF & "}")

        js.Append(LF & "function templateNotEnabled(index) {")
        js.AppendFormat(LF & "  showMessage(index, '{0}', false);", _t_downloadTemplateNotEnabledDueToLicenseDate2)
        js.AppendFormat(LF & "  return false;")
        js.Append(LF & "}")

        js.Append(LF & "function showMessage(index, message, true_false){")
        js.Append(LF & "        $div_message = $('<div>').html(message).addClass('div_message').addClass( true_false ? 'div_message_ok':'div_message_nok');")
        ' Starts from brand0's ClientID, drops its last character and appends the index. For
        ' example, an ID ending in div_message_brand0 with index 1 yields the ID ending in
        ' div_message_brand1.
        js.AppendFormat(LF & "  $divClientId = '{0}';", div_message_brand0.ClientID)
        js.Append(LF & "        $divClientId = $divClientId.substring(0, $divClientId.length-1) + index;")
        ' Toggles the area visible and adds the message. Clicking the area empties and hides it
        ' again.
        js.Append(LF & "        $('#'+$divClientId).toggle()")
        js.Append(LF & "                 .append($div_message)")
        js.Append(LF & "                 .click(function(){")
        js.Append(LF & "                    $(this).empty().toggle();")
        js.Append(LF & "                 });")

        js.Append(LF & "}")


        ' Registered under a fixed key on every load, both through the page helper and through
        ' ScriptManager, so the functions exist after full and async postbacks.
        Scripts.RegisterClientScriptBlock(js.ToString, "js_editor_system_software")
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Page, Page.GetType, "js_editor_system_software", js.ToString, True)
    End Sub
#End Region


#Region "Grid and Properties"
    'GRID BRAND 1
    Protected Sub rGrid_brand0_Init(sender As Object, e As EventArgs) Handles rGrid_brand0.Init
        ' Builds this grid's columns and settings. The column list must exist before ColumnCreated
        ' fires.
        GridInit(rGrid_brand0, _gridCols0)
    End Sub

    Protected Sub rGrid_brand0_NeedDataSource(sender As Object, e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rGrid_brand0.NeedDataSource
        ' The brand 0 grid is always filled, filtered by brand 0's name.
        GridNeedDataSource(rGrid_brand0, True, _license.Brands(0).BrandName)
    End Sub

    Protected Sub rGrid_brand0_ColumnCreated(sender As Object, e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles rGrid_brand0.ColumnCreated
        RadGrid.RenderColumnCreated(_gridCols0, e.OwnerTableView.Columns, True)
    End Sub

    Protected Sub rGrid_brand0_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles rGrid_brand0.ItemCommand
        GridItemCommand(e.Item, e.CommandName, 0)
    End Sub


    'GRID BRAND 2
    Protected Sub rGrid_brand1_Init(sender As Object, e As EventArgs) Handles rGrid_brand1.Init
        GridInit(rGrid_brand1, _gridCols1)
    End Sub

    Protected Sub rGrid_brand1_NeedDataSource(sender As Object, e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles rGrid_brand1.NeedDataSource
        ' When the second brand is not licensed, GridNeedDataSource receives False and binds an
        ' empty table.
        Dim brandName As String = ""
        If _enableBrand1 Then brandName = _license.Brands(1).BrandName

        GridNeedDataSource(rGrid_brand1, _enableBrand1, brandName)
    End Sub

    Protected Sub rGrid_brand1_ColumnCreated(sender As Object, e As Telerik.Web.UI.GridColumnCreatedEventArgs) Handles rGrid_brand1.ColumnCreated
        RadGrid.RenderColumnCreated(_gridCols1, e.OwnerTableView.Columns, True)
    End Sub

    Protected Sub rGrid_brand1_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles rGrid_brand1.ItemCommand
        GridItemCommand(e.Item, e.CommandName, 1)
    End Sub

    'GENERAL
    Private Sub GridInit(ByVal rGrid As Telerik.Web.UI.RadGrid, ByRef gridCols As List(Of RadGrid.GridColumn))
        ' Grid Init runs before Page_Init, so the page state is initialised here first. _rightEdit
        ' and the texts used for the delete column would not be set otherwise.
        _initPage()

        RadGrid.SetGeneralSettings(rGrid, True, "Default", _gridWidth, _gridHeight)
        Style.RadGrid.SetStyle_Autoprov()

        RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
        RadGrid.ImgURLEdit = "ico16_edit.png"
        RadGrid.ImgURLUpdate = "ico16_update.png"
        RadGrid.ImgURLCancel = "ico16_cancel.png"


        ' The Path column is hidden and serves as the key. Name, Version and Build are shown, and
        ' the delete button column is visible only with the edit right.
        gridCols = New List(Of RadGrid.GridColumn)
        gridCols.Add(New RadGrid.GridColumn(_i_path, False, "", 0, System.Web.UI.WebControls.HorizontalAlign.NotSet, System.Web.UI.WebControls.HorizontalAlign.NotSet))
        gridCols.Add(New RadGrid.GridColumn(_i_name, True, "", 0, System.Web.UI.WebControls.HorizontalAlign.NotSet, System.Web.UI.WebControls.HorizontalAlign.NotSet))


        gridCols.Add(New RadGrid.GridColumn(_i_version, True, "", 0, System.Web.UI.WebControls.HorizontalAlign.NotSet, System.Web.UI.WebControls.HorizontalAlign.NotSet))
        gridCols.Add(New RadGrid.GridColumn(_i_build, True, "", 0, System.Web.UI.WebControls.HorizontalAlign.NotSet, System.Web.UI.WebControls.HorizontalAlign.NotSet))
        gridCols.Add(New RadGrid.GridColumn(_c_delete, _rightEdit, "", 1, Telerik.Web.UI.GridButtonColumnType.ImageButton, _t_delete, _a_delete, "ico16_delete.png"))

        RadGrid.RenderTableView(rGrid.MasterTableView, gridCols)

        With rGrid.MasterTableView
            ' Path, Version and Build are data keys, so command and render code can read a row's
            ' file path through GetKeyValue.
            .DataKeyNames = {_i_path, _i_version, _i_build}
            .CommandItemDisplay = Telerik.Web.UI.GridCommandItemDisplay.None
            .ShowHeader = False
        End With
    End Sub

    ''' <summary>
    ''' Lists every .exe in the Templates folder whose name contains the brand name, ignoring case.
    ''' For each one it gives the full path, the file name, and the product and file versions with
    ''' spaces removed.
    ''' </summary>
    Private Sub GridNeedDataSource(ByVal rGrid As Telerik.Web.UI.RadGrid, ByVal brandEnabled As Boolean, ByVal brandName As String)
        Dim dt As New DataTable
        dt.Columns.Add(New DataColumn(_i_path, GetType(String)))
        dt.Columns.Add(New DataColumn(_i_name, GetType(String)))
        dt.Columns.Add(New DataColumn(_i_version, GetType(String)))
        dt.Columns.Add(New DataColumn(_i_build, GetType(String)))

        Dim d As New IO.DirectoryInfo(Consts.ConfigManager.APP_DATA_FOLDER & "Templates\")
        If brandEnabled Then
            If IO.Directory.Exists(d.FullName) = False Then IO.Directory.CreateDirectory(d.FullName)

            For Each fi As IO.FileInfo In d.GetFiles
                If fi.Name.ToLower.IndexOf(brandName.ToLower) > -1 And fi.Extension.ToLower = ".exe" Then
                    Dim dr As DataRow = dt.NewRow
                    Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(fi.FullName)

                    dr.Item(_i_path) = fi.FullName
                    dr.Item(_i_name) = fi.Name
                    dr.Item(_i_version) = Replace(version.ProductVersion, " ", "")
                    dr.Item(_i_build) = Replace(version.FileVersion, " ", "")

                    dt.Rows.Add(dr)
                End If
            Next
        End If

        ' Rows are ordered by the Build text in descending order. Because the column is String,
        ' the comparison is textual.
        rGrid.DataSource = dt.Select("", "Build DESC")

        ' More than 8 rows make the grid scroll, so the table is narrowed to leave room for the
        ' scrollbar.
        If dt.Rows.Count > 8 Then
            rGrid.MasterTableView.Width = System.Web.UI.WebControls.Unit.Pixel(_gridWidthScroll)
        End If
    End Sub


    ''' <summary>
    ''' Reads the file path key only for real data rows, where ItemIndex is 0 or more. The delete
    ''' command removes the file only when the user has the edit right and the file exists, then
    ''' rebinds the grid of the given brand.
    ''' </summary>
    Private Sub GridItemCommand(ByVal item As Telerik.Web.UI.GridDataItem, ByVal commandName As String, ByVal index As Integer)
        Dim nodeText As String = ""

        If item.ItemIndex > -1 Then
            nodeText = RadGrid.GetKeyValue(item, _i_path)
        End If

        Select Case commandName
            Case _c_delete  'elimina file selezionato
                Dim fi As New IO.FileInfo(nodeText)
                If _rightEdit AndAlso fi.Exists Then
                    InOut.DeleteFile(nodeText)
                    If index = 0 Then
                        rGrid_brand0.Rebind()
                    ElseIf index = 1 Then
                        rGrid_brand1.Rebind()
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Adjusts the delete buttons per row. Files written after licence date + 1 year + 7 days are
    ''' left unchanged. The row whose path equals the hidden field is selected and its button is
    ''' neutralised. Without the edit right every button is neutralised. Errors on a single row are
    ''' ignored so the rest are still processed.
    ''' </summary>
    Private Sub GridPreRender(ByVal gridItems As Telerik.Web.UI.GridDataItemCollection, ByVal hid_softwareTemplatePath As System.Web.UI.WebControls.HiddenField, ByVal dd_scheme As System.Web.UI.WebControls.DropDownList, ByVal index As Integer)
        Dim itm As Telerik.Web.UI.GridDataItem
        Dim btn As System.Web.UI.WebControls.ImageButton
        Dim path As String

        For Each itm In gridItems
            Try
                btn = itm(_c_delete).Controls(0)
                path = RadGrid.GetKeyValue(itm, _i_path)

                Dim fi As New IO.FileInfo(path)
                If fi.LastWriteTime > _license.licenseDate.AddYears(1).AddDays(7) Then
                    'do nothing
                ElseIf path.ToLower = hid_softwareTemplatePath.Value.ToLower Then
                    itm.Selected = True
                    btn.ImageUrl = Consts.URLs.Images.Icons.x16.delete_
                    btn.OnClientClick = "return false"
                End If

                If _rightEdit = False Then
                    btn.ImageUrl = Consts.URLs.Images.Icons.x16.delete_
                    btn.OnClientClick = "return false"
                End If
            Catch

            End Try
        Next
    End Sub
#End Region

End Class
