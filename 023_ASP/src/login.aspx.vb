' Serves the editor's login page: it sets up per-session settings, shows the login form in English
' or German, checks a captcha and the credentials, and sends the signed-in agent on to the first
' editor page their rights allow. Page_Init runs on every request and loads or creates the
' SessionVars object, picks the language, fills the caption fields and emits the client script.
' Page_Unload writes SessionVars back to the session, so a postback finds the same object again.
' On the first GET only, Page_Init also tidies files under the app data folder, and Page_Load
' issues a new captcha. btn_Login_Click then runs the captcha, server selection, database,
' credential, cookie and redirect steps in that order.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AutoprovConsts
Imports AutoprovConsts.Intern
Imports HelpersAutoprov.XLicense
Imports HelpersObnorelPublic

''' <summary>
''' The page must implement IRequiresSessionState because it reads and writes Session for the
''' captcha text, the database connection index, the chosen primary server and the SessionVars
''' object.
''' </summary>
Public Class editor_builder_login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents hid_Language As System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_a_wrongCaptcha As System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_a_loginError As System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_a_dbConnection As System.Web.UI.WebControls.HiddenField
    Protected WithEvents lbl_loginname As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tbox_loginname As System.Web.UI.WebControls.TextBox
    Protected WithEvents p_loginname As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_loginpsw As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tbox_loginpsw As System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_primaryServers As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents dd_primaryServers As System.Web.UI.WebControls.DropDownList
    Protected WithEvents p_primaryServers As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_captcha As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tbox_captcha As System.Web.UI.WebControls.TextBox
    Protected WithEvents td_captcha As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents rad_lang_1031 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents rad_lang_1033 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents div_language As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btn_login As System.Web.UI.WebControls.Button
    Protected WithEvents btn_reloadCaptcha As System.Web.UI.WebControls.ImageButton
    Protected WithEvents div_login As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_appVersion As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm


#Region "VARS"

    ''' <summary>
    ''' Per-session state. It is restored from Session("SessionVariables") in Page_Init, or built by
    ''' initSession, and saved back in Page_Unload. SetGookieLanguage writes Vars.Language, so Vars
    ''' must exist before that call.
    ''' </summary>
    Protected Vars As SessionVars

    ''' <summary>
    ''' Taken from application state in Page_Init. It decides whether the primary server list
    ''' appears, which servers are offered, and whether a license notice is shown after login.
    ''' </summary>
    Private _license As HelpersAutoprov.XLicense.Lic
    ''' <summary>
    ''' The _t_ fields hold captions and the _a_ fields hold alert texts, one set per LCID (1031
    ''' German, 1033 English). LoadLabels fills them and LoadJS embeds both sets in swapLang. Login
    ''' errors choose a set based on which language radio button is checked.
    ''' </summary>
    Private _t_1031_login As String
    Private _t_1031_reloadCaptcha As String
    Private _t_1033_login As String
    Private _t_1033_reloadCaptcha As String
    Private _t_1031_loginname As String
    Private _t_1031_loginpsw As String
    Private _t_1031_captcha As String
    Private _t_1033_loginname As String
    Private _t_1033_loginpsw As String
    Private _t_1033_captcha As String

    Private _a_1031_wrongCaptcha As String
    Private _a_1031_loginError As String
    Private _a_1033_wrongCaptcha As String
    Private _a_1033_loginError As String
    Private _a_1031_dbConnection As String
    Private _a_1033_dbConnection As String
    ''' <summary>
    ''' Titles for the two language flag buttons, used in the image-radio option strings built in
    ''' LoadObjects.
    ''' </summary>
    Private _t_1031 As String
    Private _t_1033 As String

#End Region 'VARS


#Region "INIT SESSION"

    ''' <summary>
    ''' Builds a fresh SessionVars from the application configuration. If the configuration cannot
    ''' be read, it hides every control, writes a plain error and ends the response, which stops the
    ''' rest of Page_Init.
    ''' </summary>
    Private Sub initSession()
        ' get session timeout from web.config
        Session.Timeout = Consts.ConfigManager.SESSION_TIMEOUT_MINUTES

        ' ########################################################################

        ' TrmDp Path
        Dim sys_softwareFolderPath As String = ""
        ' TrmDp main-Formular Title
        Dim sys_pageTitle As String = ""
        ' TrmDp Recordset Count
        Dim sys_recordsetCountAccounts As Integer = 0
        Dim sys_recordsetCountAgents As Integer = 0
        Dim sys_recordsetCountAllLogs As Integer = 0
        Dim sys_recordsetCountGroups As Integer = 0
        Dim sys_recordsetCountLogs As Integer = 0
        Dim sys_recordsetCountSchemes As Integer = 0

        ' GetAppConfiguration fills the eight locals through its arguments and returns False when
        ' the configuration is not available.
        If Not HelpersAutoprov.Config.GetAppConfiguration(sys_softwareFolderPath, sys_pageTitle, sys_recordsetCountAccounts, sys_recordsetCountAgents, sys_recordsetCountAllLogs, sys_recordsetCountGroups, sys_recordsetCountLogs, sys_recordsetCountSchemes) Then

            For Each ctrl As System.Web.UI.Control In Me.Page.Controls
                ctrl.Visible = False
            Next

            Response.Write("Could not read the configuration data!<br>Please contact us!")
            Response.Flush()
            ' Response.End aborts the request here, so Vars stays Nothing and none of the later
            ' setup in Page_Init runs.
            Response.End()
            Exit Sub
        End If

        ' ########################################################################

        Vars = New SessionVars

        Vars.sys_softwareFolderPath = sys_softwareFolderPath
        ' Only non-empty titles and positive counts replace the SessionVars values. A zero or
        ' empty entry in the configuration leaves that field at its SessionVars default.
        If sys_pageTitle > "" Then Vars.sys_pageTitle = sys_pageTitle

        If sys_recordsetCountAccounts > 0 Then Vars.sys_recordsetCountAccounts = sys_recordsetCountAccounts
        If sys_recordsetCountAgents > 0 Then Vars.sys_recordsetCountAgents = sys_recordsetCountAgents
        If sys_recordsetCountAllLogs > 0 Then Vars.sys_recordsetCountAllLogs = sys_recordsetCountAllLogs
        If sys_recordsetCountGroups > 0 Then Vars.sys_recordsetCountGroups = sys_recordsetCountGroups
        If sys_recordsetCountLogs > 0 Then Vars.sys_recordsetCountLogs = sys_recordsetCountLogs
        If sys_recordsetCountSchemes > 0 Then Vars.sys_recordsetCountSchemes = sys_recordsetCountSchemes

        ' ########################################################################

        ' some additional settings
        Page.Header.Title = sys_pageTitle

    End Sub

#End Region 'INIT SESSION


#Region "LOAD & INIT THE PAGE, SET GLOBAL OBJECT PROPERTIES"

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        ' A fresh GET wipes the whole session. Vars therefore ends up Nothing, and initSession
        ' always runs on the first visit, while postbacks keep their SessionVars and captcha.
        If Not IsPostBack Then Session.Clear()

        Try
            ' The stored value is assigned without a type check. A missing entry gives Nothing,
            ' and any failure is swallowed, so it also leads to initSession.
            Vars = Session("SessionVariables")
        Catch
        End Try

        ' init the session
        If Vars Is Nothing Then
            initSession()
        End If

        ' get license
        _license = Application("AppVarName_License")

        ' register files
        Scripts.RegisterFileHeader(Page, "~/js/jquery.js", False)
        ' These scripts provide the helpers the generated client script calls: inFieldLabels,
        ' ak_InputFilter and imageradio.
        Scripts.RegisterFileHeader(Page, "~/js/jquery-ui.js", False)
        Scripts.RegisterFileHeader(Page, "~/js/jquery.ak.js", False)
        Scripts.RegisterFileHeader(Page, "~/js/jquery.infieldlabel.min.js", False)
        Scripts.RegisterFileHeader(Page, "~/js/jquery.imageradio.js", False)
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.gh_buttons, False)
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.Login, False)
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.jQueryUI, False)
        Styles.RegisterFavIcon(Page, Consts.URLs.Images.Others.favicon, False)

        ' init dialogbox
        Notification.DialogBox.InitDialogBox()

        ' first step: set language cookie if not exist!
        SetGookieLanguage()

        ' second step: load labels
        LoadLabels()

        ' third step: object properties
        LoadObjects()

        ' fourth step: load js
        LoadJS()

        ' ####################################################################
        '
        ' move config-data
        ' ####################################################################

        If IsPostBack = False Then

            Try
                ' For each licensed brand, files named brand name plus ".exe" and then ".zip" are
                ' moved between the app data folder and its Templates subfolder. _filesPath is
                ' reset to empty before each call.
                For Each Brand In _license.Brands
                    Dim _filesPath As String = ""

                    InOut.MoveAllFiles(_filesPath, Consts.ConfigManager.APP_DATA_FOLDER, Consts.ConfigManager.APP_DATA_FOLDER & "Templates\", checkExist:=False, searchPattern:={String.Format("{0}*.exe", Brand.BrandName)})
                    _filesPath = ""
                    InOut.MoveAllFiles(_filesPath, Consts.ConfigManager.APP_DATA_FOLDER, Consts.ConfigManager.APP_DATA_FOLDER & "Templates\", checkExist:=False, searchPattern:={String.Format("{0}*.zip", Brand.BrandName)})
                Next

            Catch ex As Exception
                ' A failure in any brand stops the remaining moves. It is only logged, so the
                ' login page still renders.
                HelpersAutoprov.Log.WriteLog(ex)
            End Try

            ' ################################################################

            ' create setup folders!
            Try
                Dim _filesPath As String = ""
                Dim _appCachingPath As String = ""

                Dim _moveCount As Integer = 0
                Dim _setupCount As Integer = 0
                Dim _autoprovCount As Integer = 0
                Dim _companiesCount As Integer = 0
                Dim _schemesCount As Integer = 0

                ' The configuration is read again into differently named locals. The first value
                ' is used as the files folder, which is created when it does not exist yet.
                If HelpersAutoprov.Config.GetAppConfiguration(_filesPath, _appCachingPath, _moveCount, _setupCount, _autoprovCount, 0, _companiesCount, _schemesCount) Then

                    Dim dirFiles As IO.DirectoryInfo = New IO.DirectoryInfo(_filesPath)
                    If Not dirFiles.Exists Then dirFiles.Create()

                    Dim dirAppData As IO.DirectoryInfo = New IO.DirectoryInfo(Consts.ConfigManager.APP_DATA_FOLDER)

                    For Each dirSub In dirAppData.GetDirectories
                        ' Only subfolders of the app data folder whose names are exactly 32
                        ' characters long are moved under its Setups subfolder, keeping the same
                        ' name. Any exception ends the loop and is logged.
                        If dirSub.Name.Length = 32 Then
                            IO.Directory.Move(dirSub.FullName, IO.Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, "Setups", dirSub.Name))
                        End If
                    Next
                End If
            Catch ex As Exception
                HelpersAutoprov.Log.WriteLog(ex)
            End Try

            ' ################################################################

            Try
                ' The Temp subfolder of the app data folder is removed on every first visit to the
                ' login page. Errors are logged and ignored.
                InOut.DeleteDirectory(IO.Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, "Temp\"))
            Catch ex As Exception
                HelpersAutoprov.Log.WriteLog(ex)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Runs after Page_Init, so the labels, objects and script are already in place. Only the logo
    ''' and the captcha remain.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' fifth step: get logo
        LoadLogo()

        ' last step: reset and clear inputs
        If Not IsPostBack Then ResetInputs()
    End Sub

    ''' <summary>
    ''' Reads the English and then the German resources into the caption fields. GetControlString
    ''' writes straight into the button's Text and ToolTip, so each value is copied out before the
    ''' next language overwrites it.
    ''' </summary>
    Private Sub LoadLabels()
        Dim rm As System.Resources.ResourceManager = Nothing
        Dim file As String = "editor_builder_login"
        Dim id As String = ""

        ' 1033 - english
        rm = Resources.GetResourceManager(1033)

        ' The id stays empty and GetControlString takes the key from the control. Numbered entries
        ' 11–13 give the three field captions and 21–23 the three alert texts.
        Resources.GetControlString(rm, file, id, False, btn_login)
        Resources.GetControlString(rm, file, id, False, btn_reloadCaptcha)

        _t_1033_login = btn_login.Text
        _t_1033_reloadCaptcha = btn_reloadCaptcha.ToolTip

        _t_1033_loginname = Resources.GetString(rm, file, id, 11, False)
        _t_1033_loginpsw = Resources.GetString(rm, file, id, 12, False)
        _t_1033_captcha = Resources.GetString(rm, file, id, 13, False)

        _a_1033_wrongCaptcha = Resources.GetString(rm, file, id, 21, False)
        _a_1033_loginError = Resources.GetString(rm, file, id, 22, False)
        _a_1033_dbConnection = Resources.GetString(rm, file, id, 23, False)

        ' 1031 - german
        rm = Resources.GetResourceManager(1031)

        ' German is loaded last, so the server-rendered button text and tooltip are German. The
        ' client's swapLang replaces them with the selected language once the page is ready.
        Resources.GetControlString(rm, file, id, False, btn_login)
        Resources.GetControlString(rm, file, id, False, btn_reloadCaptcha)

        _t_1031_login = btn_login.Text
        _t_1031_reloadCaptcha = btn_reloadCaptcha.ToolTip

        _t_1031_loginname = Resources.GetString(rm, file, id, 11, False)
        _t_1031_loginpsw = Resources.GetString(rm, file, id, 12, False)
        _t_1031_captcha = Resources.GetString(rm, file, id, 13, False)

        _a_1031_wrongCaptcha = Resources.GetString(rm, file, id, 21, False)
        _a_1031_loginError = Resources.GetString(rm, file, id, 22, False)
        _a_1031_dbConnection = Resources.GetString(rm, file, id, 23, False)

        _t_1031 = "Deutsch"
        _t_1033 = "English"

    End Sub

    ''' <summary>
    ''' Sets Vars.Language from the editor cookie's LCID value. If the cookie has no value, it uses
    ''' the browser's first preferred language, and English stays the default when neither gives a
    ''' number.
    ''' </summary>
    Private Sub SetGookieLanguage()

        Vars.Language = HelpersObnorelPublic.Enums.Language.LANGUAGE_LCID_ENGLISH

        ' A cookie created here is never added to the response, so a value derived from the
        ' browser lasts only for this request. btn_Login_Click is what stores the language.
        Dim cookie As HttpCookie = Request.Cookies("NinjaAutoprovisioningEditor")
        If cookie Is Nothing Then
            cookie = New HttpCookie("NinjaAutoprovisioningEditor")
        End If

        If cookie("LCID") Is Nothing AndAlso Request.UserLanguages IsNot Nothing AndAlso Request.UserLanguages.Length > 0 Then
            ' Example: a first language of "de-DE" gives a specific culture whose CompareInfo.LCID
            ' is 1031, which is then written into the cookie collection.
            Dim _LCID = System.Globalization.CultureInfo.CreateSpecificCulture(Request.UserLanguages(0)).CompareInfo.LCID
            cookie("LCID") = _LCID
        End If

        ' Any numeric cookie value is cast into the Language enum as is. A non-numeric value
        ' leaves the English default in place.
        If IsNumeric(cookie("LCID")) Then
            Dim _LCID As HelpersObnorelPublic.Enums.Language = CInt(cookie("LCID"))
            Vars.Language = _LCID
        End If

    End Sub

    ''' <summary>
    ''' Sets up the controls on every request. Labels start with the English captions and are linked
    ''' to their text boxes through "for". The client script then swaps the captions into the
    ''' selected language.
    ''' </summary>
    Private Sub LoadObjects()
        hid_Language.Value = Vars.Language

        div_login.Attributes.Add("class", "div_login")

        lbl_loginname.InnerHtml = _t_1033_loginname
        lbl_loginpsw.InnerHtml = _t_1033_loginpsw
        lbl_captcha.InnerHtml = _t_1033_captcha

        lbl_loginname.Attributes.Add("for", tbox_loginname.ClientID)
        lbl_loginpsw.Attributes.Add("for", tbox_loginpsw.ClientID)
        lbl_captcha.Attributes.Add("for", tbox_captcha.ClientID)

        tbox_loginname.Columns = 34
        tbox_loginpsw.Columns = 34
        tbox_captcha.Columns = 6
        ' The captcha box accepts four characters, which matches the four-character captcha that
        ' ResetInputs generates.
        tbox_captcha.MaxLength = 4

        tbox_loginpsw.TextMode = TextBoxMode.Password

        btn_reloadCaptcha.ImageUrl = Consts.URLs.Images.Icons.x32.refresh

        ' The primary server selector is shown and filled only when the license server type is
        ' Client. Each item's value is the server GUID that btn_Login_Click matches against.
        p_primaryServers.Visible = _license.serverType = HelpersAutoprov.XLicense.Enums.ServerType.Client

        If _license.serverType = HelpersAutoprov.XLicense.Enums.ServerType.Client Then
            For Each pServer In _license.PrimaryServers
                dd_primaryServers.Items.Add(New System.Web.UI.WebControls.ListItem(pServer.Description, pServer.ServerGUID))
            Next
        End If

        ' language - radiobuttons
        rad_lang_1031.GroupName = "RadioGroupLang"
        rad_lang_1033.GroupName = "RadioGroupLang"
        rad_lang_1031.Attributes("value") = HelpersObnorelPublic.Enums.Language.LANGUAGE_LCID_GERMAN
        rad_lang_1033.Attributes("value") = HelpersObnorelPublic.Enums.Language.LANGUAGE_LCID_ENGLISH

        ' The class attribute carries an option object for the imageradio plugin. The unchecked
        ' and hover images use the flag icon ending in an underscore, and the checked image uses
        ' the plain flag icon.
        rad_lang_1031.InputAttributes.Add("class", String.Format("{{src:'{0}',checked:'{1}',hover:'{0}',title:'{2}'}}" _
                                                                  , Consts.URLs.Images.Icons.x32.flag_1031_ _
                                                                  , Consts.URLs.Images.Icons.x32.flag_1031 _
                                                                  , _t_1031))
        rad_lang_1033.InputAttributes.Add("class", String.Format("{{src:'{0}',checked:'{1}',hover:'{0}',title:'{2}'}}" _
                                                                  , Consts.URLs.Images.Icons.x32.flag_1033_ _
                                                                  , Consts.URLs.Images.Icons.x32.flag_1033 _
                                                                  , _t_1033))

        ' Checked state comes from comparing the radio button's LCID with the hidden language
        ' field as strings. Example: with Vars.Language 1031, only the German button is checked.
        rad_lang_1031.Checked = rad_lang_1031.Attributes("value") = hid_Language.Value
        rad_lang_1033.Checked = rad_lang_1033.Attributes("value") = hid_Language.Value

        '###
        ' label app-version 
        Dim assVersion = New Common.AssemblyVersion()
        ' Builds the version label from the assembly's version parts and its date in
        ' day-month-year form, for example "v.1.2.3 build 4 (…)". The label is pinned to the lower
        ' right corner.
        Dim assVersionDetails = New String() {assVersion.Major, _
                                              assVersion.Minor, _
                                              assVersion.Build, _
                                              assVersion.Revision, _
                                              Format(assVersion.AssemblyDate, "dd-MM-yyyy")}
        div_appVersion.InnerHtml = String.Format("v.{0}.{1}.{2} build {3} ({4})", assVersionDetails)
        With div_appVersion.Style
            .Add("position", "fixed")
            .Add("bottom", "10px")
            .Add("right", "10px")

            .Add("font-weight", "bold")
            .Add("font-size", "9px")
        End With


    End Sub

    ''' <summary>
    ''' Shows the large logo as the page background. When the logo file is missing, it is first
    ''' recreated from the global logo setting stored in the database.
    ''' </summary>
    Private Sub LoadLogo()
        Dim _cnt As Boolean = False
        Dim _logoDlgPath As String = String.Format(Consts.URLs.Images.Logo.LogoBig_PhysicalPathFormat, Request.PhysicalApplicationPath)
        Dim _fi As IO.FileInfo = New IO.FileInfo(_logoDlgPath)
        If _fi.Exists = False Then
            Dim _logoBytes As Byte() = Queries2.Settings.GetSettingData(AutoprovConsts.Intern.SettingType.Setting_Global_LogoForDlg)
            If Not _logoBytes Is Nothing AndAlso _logoBytes.Length > 0 Then
                Dim _fileName As String = ""
                Call InOut.BytesToFile(_fileName, _logoBytes, _logoDlgPath)
                ' The background script is registered only when _fileName is still empty after
                ' BytesToFile. With no stored logo bytes, nothing is registered.
                If _fileName = "" Then
                    _cnt = True
                End If
            End If
        Else
            _cnt = True
        End If

        If _cnt Then
            Dim sb As New System.Text.StringBuilder()
            sb.Append("$(document).ready(function(){")
            sb.AppendFormat(" $('body').css('background', 'url({0}) no-repeat 50% top');" _
                            , Consts.URLs.Images.Logo.LogoBig_Path)
            sb.Append("});")

            ' Registered under a fixed key, so the logo script appears at most once per page.
            Scripts.RegisterBlockHeader(sb.ToString(), "js_login_logo")
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Starts a new captcha round: a random four-character text goes into the session, and the
    ''' captcha image is rebuilt and the input cleared, so a fresh image is requested.
    ''' </summary>
    Private Sub ResetInputs(Optional ByVal loginPsw As String = "")
        ' ###

        Session("SessionLoginCaptcha") = Common.GetRandomString(4, HelpersObnorelPublic.Enums.RamdomType.All)

        Dim _img As New System.Web.UI.WebControls.Image
        ' The image URL asks for a 96 by 36 picture. The query values only set the size, and the
        ' captcha text itself comes from the session.
        _img.ImageUrl = String.Format("../../editor/builder/captcha.aspx?w={0}&h={1}", 96, 36)
        td_captcha.Controls.Clear()
        td_captcha.Controls.Add(_img)
        tbox_captcha.Text = ""
    End Sub

    ''' <summary>
    ''' Generates the page's startup script: field filters and in-field labels, a guard against
    ''' empty submits, centring on resize, image radio buttons, and the swapLang function that
    ''' switches every caption and alert text on the client.
    ''' </summary>
    Private Sub LoadJS()
        Dim sb As New System.Text.StringBuilder()
        Dim LC As String = Environment.NewLine


        ' startup script - call on ready event
        sb.Append(LC & "$(function(){")

        '###
        sb.Append(LC & "        $('label').inFieldLabels({fadeOpacity:0.1});")

        sb.AppendFormat(LC & "  $('#{0}').ak_InputFilter(21);", tbox_loginname.ClientID)
        sb.AppendFormat(LC & "  $('#{0}').ak_InputFilter(21);", tbox_loginpsw.ClientID)
        sb.AppendFormat(LC & "  $('#{0}').ak_InputFilter(0);", tbox_captcha.ClientID)

        sb.AppendFormat(LC & "  $('#{0}').show();", form1.ClientID)

        sb.AppendFormat(LC & "  $('#{0}').addClass('button primary').click(function(e) {{", btn_login.ClientID)

        ' Blocks the submit on the client when login name, password or captcha is empty. The
        ' server still checks the captcha and the credentials on its own.
        sb.AppendFormat(LC & "      if ( $('#{0}').val()=='' || $('#{1}').val()=='' || $('#{2}').val()=='' ) e.preventDefault();", tbox_loginname.ClientID, tbox_loginpsw.ClientID, tbox_captcha.ClientID)
        sb.Append(LC & "        });")

        sb.AppendFormat(LC & "  $('table').width($('#{0}').width());", p_loginname.ClientID)

        ' stelle sicher, dass dio über den gesamten Bildschirm verfügt
        sb.AppendFormat(LC & "  systemObject.center($('#{0}'));", form1.ClientID)

        ' wenn ein Resize erkannt wird, dann erneut die Objekte suchen
        sb.Append(LC & "        $(window).resize(function() {")

        ' wenn ein Resize erkannt wird, dann erneut die Objekte suchen
        sb.AppendFormat(LC & "      systemObject.resize($('#{0}'));", form1.ClientID)

        sb.Append(LC & "        });")

        '###
        ' radio update
        sb.AppendFormat(LC & "  $('#{0}').imageradio();", div_language.ClientID)

        ' The startup call applies the language held in the hidden field, which LoadObjects set
        ' from Vars.Language.
        sb.AppendFormat(LC & "  swapLang($('#{0}').val());", hid_Language.ClientID)

        ' end of startup script
        sb.Append(LC & "});")


        ' swapLang
        sb.Append(LC & "function swapLang(lang){")

        ' swapLang stores the chosen LCID in the hidden field and rewrites the button, tooltip,
        ' labels and hidden alert fields. An LCID other than 1033 or 1031 changes only the hidden
        ' field.
        sb.AppendFormat(LC & "$('#{0}').val(lang);", hid_Language.ClientID)

        sb.AppendFormat(LC & "if (lang=={0}) {{", CInt(HelpersObnorelPublic.Enums.Language.LANGUAGE_LCID_ENGLISH))

        sb.AppendFormat(LC & "  $('#{0}').val('{1}');", btn_login.ClientID, _t_1033_login)
        sb.AppendFormat(LC & "  $('#{0}').attr('title', '{1}').attr('alt', '{1}');", btn_reloadCaptcha.ClientID, _t_1033_reloadCaptcha)

        ' loginname & psw
        sb.AppendFormat(LC & "  $('#{0}').html('{1}');", Me.lbl_loginname.ClientID, _t_1033_loginname)
        sb.AppendFormat(LC & "  $('#{0}').html('{1}');", Me.lbl_loginpsw.ClientID, _t_1033_loginpsw)
        sb.AppendFormat(LC & "  $('#{0}').html('{1}');", Me.lbl_captcha.ClientID, _t_1033_captcha)

        ' These hidden fields post back the alert texts in the language chosen on the client. The
        ' server shows its own texts for the checked language radio button instead.
        sb.AppendFormat(LC & "  $('#{0}').val('{1}');", hid_a_wrongCaptcha.ClientID, _a_1033_wrongCaptcha)
        sb.AppendFormat(LC & "  $('#{0}').val('{1}');", hid_a_loginError.ClientID, _a_1033_loginError)
        sb.AppendFormat(LC & "  $('#{0}').val('{1}');", hid_a_dbConnection.ClientID, _a_1033_dbConnection)

        sb.AppendFormat(LC & "}} else if (lang=={0}) {{", CInt(HelpersObnorelPublic.Enums.Language.LANGUAGE_LCID_GERMAN))

        sb.AppendFormat(LC & "  $('#{0}').val('{1}');", btn_login.ClientID, _t_1031_login)
        sb.AppendFormat(LC & "  $('#{0}').attr('title', '{1}').attr('alt', '{1}');", btn_reloadCaptcha.ClientID, _t_1031_reloadCaptcha)
        ' loginname & psw
        sb.AppendFormat(LC & "  $('#{0}').html('{1}');", Me.lbl_loginname.ClientID, _t_1031_loginname)
        sb.AppendFormat(LC & "  $('#{0}').html('{1}');", Me.lbl_loginpsw.ClientID, _t_1031_loginpsw)
        sb.AppendFormat(LC & "  $('#{0}').html('{1}');", Me.lbl_captcha.ClientID, _t_1031_captcha)

        sb.AppendFormat(LC & "  $('#{0}').val('{1}');", hid_a_wrongCaptcha.ClientID, _a_1031_wrongCaptcha)
        sb.AppendFormat(LC & "  $('#{0}').val('{1}');", hid_a_loginError.ClientID, _a_1031_loginError)
        sb.AppendFormat(LC & "  $('#{0}').val('{1}');", hid_a_dbConnection.ClientID, _a_1031_dbConnection)

        sb.Append(LC & "      }")
        sb.Append(LC & "};")

        'Hauptbody
        Scripts.RegStartupScript(sb.ToString(), "js_login")


    End Sub

    ''' <summary>
    ''' Issues a new captcha image and text without checking anything else.
    ''' </summary>
    Protected Sub btn_reloadCaptcha_Click(sender As Object, e As ImageClickEventArgs) Handles btn_reloadCaptcha.Click
        ResetInputs()
    End Sub

    ''' <summary>
    ''' Reads the posted raw values, then rejects a wrong captcha before anything touches the
    ''' database. In client mode it selects the primary server's connection, checks the connection
    ''' and the credentials, and finally stores the agent and language before redirecting.
    ''' </summary>
    Protected Sub btn_Login_Click(sender As Object, e As EventArgs) Handles btn_login.Click
        Dim loginName = Request.Form(tbox_loginname.UniqueID)
        Dim loginPsw = Request.Form(tbox_loginpsw.UniqueID)
        Dim captcha = Request.Form(tbox_captcha.UniqueID)

        ' The agent is cleared first, so every failed attempt leaves the session without a
        ' signed-in agent.
        Vars.agent = Nothing

        ' An empty session captcha is always rejected. This covers a session that was reset, and
        ' the value cleared after a successful login, so that captcha cannot be reused.
        If String.IsNullOrEmpty(CStr(Session("SessionLoginCaptcha"))) OrElse Not captcha = Session("SessionLoginCaptcha") Then
            ResetInputs(loginPsw)
            Notification.DialogBox.ShowDialogBox(If(rad_lang_1031.Checked, _a_1031_wrongCaptcha, _a_1033_wrongCaptcha), False, 0)
            Exit Sub
        End If

        ' wenn es ein client-server ist
        If _license.serverType = HelpersAutoprov.XLicense.Enums.ServerType.Client Then
            ' The posted GUID is matched against the licensed primary servers. If none matches, no
            ' connection index or primary server is written to the session.
            Dim _primaryServerGUID = Request.Form(dd_primaryServers.UniqueID)

            For Each pServer In _license.PrimaryServers
                If _primaryServerGUID = pServer.ServerGUID Then
                    Dim DB_ConnectionIndex = 0

                    ' Takes the Index of the application connection whose ServerID equals the
                    ' GUID. The last match wins, and 0 is used when none matches.
                    For Each p As SQL2.DB_Connection In Application("AppDbConnections")
                        If p.ServerID = _primaryServerGUID Then
                            DB_ConnectionIndex = p.Index
                        End If
                    Next

                    Session("SessDbConnectionIndex") = DB_ConnectionIndex
                    Session("Session_PrimaryServer") = pServer

                    Try
                        ' Table checks and a base configuration import run on each client-mode
                        ' login. Failures are swallowed so the login can continue to the
                        ' connection check.
                        HelpersAutoprov.Queries.CheckDB.CheckDbTables(_license.serverType, _license.Licensing.Enabled, _license.Licensing.UseInternRequest)
                        If HelpersAutoprov.Queries.CheckDB.ImportBaseConfiguration = True Then
                            Queries2.ImportExport.ImportData(HelpersAutoprov.Queries.CheckDB.BaseConfigurationData, _
                                                             False, 0, 0, 0, 0, False, False)
                        End If
                    Catch
                    End Try

                    Try
                        HelpersAutoprov.Queries.CheckDB.CheckDefaultConfig()
                        HelpersAutoprov.Queries.CheckDB.CheckDefaultAgent()
                    Catch
                    End Try

                    Exit For
                End If
            Next
        End If

        ' On a failed connection, CheckConnection has already shown the error dialog, so only a
        ' new captcha is needed here.
        If Not CheckConnection() Then
            ResetInputs(loginPsw)
            Exit Sub
        End If

        ' Returns a row-like object with the agent's fields, or Nothing when the name and password
        ' do not match.
        Dim agent = Queries2.Agents.GetAgent(loginName, loginPsw)
        If agent Is Nothing Then
            ResetInputs(loginPsw)
            Notification.DialogBox.ShowDialogBox(If(rad_lang_1031.Checked, _a_1031_loginError, _a_1033_loginError), False, 0)
            Exit Sub
        End If

        ' ####################################################################
        ' open page
        ' ####################################################################

        Dim _agentType As HelpersObnorelPublic.Enums.AgentType = IIf(agent("IsSuperAdmin"), HelpersObnorelPublic.Enums.AgentType.SuperAdmin, HelpersObnorelPublic.Enums.AgentType.Admin)
        Dim _agent As New Structures.Agent(agent("GUID"), _
                                          _agentType, _
                                          agent("Rights"), _
                                          agent("Schemes"), _
                                          agent("Firstname"), _
                                          agent("Lastname"), _
                                          agent("Email"), _
                                          New Date(1899, 12, 31))

        ' set vars-agent
        Vars.agent = _agent

        ' clear captcha
        Session("SessionLoginCaptcha") = ""

        ' set language
        ' language - radiobuttons
        Dim lang As HelpersObnorelPublic.Enums.Language = HelpersObnorelPublic.Enums.Language.LANGUAGE_LCID_ENGLISH
        ' If both buttons were somehow checked English wins, because it is tested last. If neither
        ' is checked, English stays the default.
        If rad_lang_1031.Checked Then lang = HelpersObnorelPublic.Enums.Language.LANGUAGE_LCID_GERMAN
        If rad_lang_1033.Checked Then lang = HelpersObnorelPublic.Enums.Language.LANGUAGE_LCID_ENGLISH

        Dim cookie As HttpCookie = Request.Cookies("NinjaAutoprovisioningEditor")
        If cookie Is Nothing Then
            cookie = New HttpCookie("NinjaAutoprovisioningEditor")
        End If
        ' The cookie is stored with no expiry set, so browsers keep it only for their current
        ' session. SetGookieLanguage reads it on the next visit.
        cookie("LCID") = lang
        Response.Cookies.Add(cookie)

        Vars.Language = lang

        ' open page
        RedirectTo(_agent)

    End Sub

    ''' <summary>
    ''' Returns whether the database can be reached. When the check throws, it shows the localized
    ''' connection alert followed by the exception text.
    ''' </summary>
    Private Function CheckConnection() As Boolean
        Dim b As Boolean = False
        Try
            b = SQL2.DbIsAccessible
        Catch ex As Exception
            Dim msg As String = Converts.Exceptions.Exception2String(ex)
            msg = Replace(msg, Environment.NewLine, "<br>")
            ' The message is escaped for embedding in a client script string: newlines become
            ' <br>, and single and double quotes get a backslash.
            msg = Replace(msg, "'", "\'")
            msg = Replace(msg, Chr(34), "\" & Chr(34))
            msg = String.Format("{0}<br><br>Exception:<br>{1}", If(rad_lang_1031.Checked, _a_1031_dbConnection, _a_1033_dbConnection), msg)
            Notification.DialogBox.ShowDialogBox(msg, False, 0)
        Finally

        End Try

        Return b ' True - wenn die Verbindung erstellt werden kann
    End Function

    ''' <summary>
    ''' Picks the first editor page in a fixed order of rights, falling back to the builder editor.
    ''' It then either redirects there directly or shows a license notice first.
    ''' </summary>
    Private Sub RedirectTo(ByVal agent As Structures.Agent)
        Dim strUrl As String = "../../editor/builder/editor.aspx"
        If Me.HasRight(agent, AutoprovLibs.v2.Enums.Rights.SchemesShow) Then
            strUrl = "../../editor/phone_params/schemes.aspx"
        ElseIf Me.HasRight(agent, AutoprovLibs.v2.Enums.Rights.ParamsErrorsShow) Then
            strUrl = "../../editor/phone_params/errorParams.aspx"
        ElseIf Me.HasRight(agent, AutoprovLibs.v2.Enums.Rights.MessagesShow) Then
            strUrl = "../../editor/phone_params/messages.aspx"
        ElseIf Me.HasRight(agent, AutoprovLibs.v2.Enums.Rights.LogsShow) Then
            strUrl = "../../editor/logs/logs.aspx"
        ElseIf Me.HasRight(agent, AutoprovLibs.v2.Enums.Rights.AgentsShow) Then
            strUrl = "../../editor/system/agents.aspx"
        ElseIf Me.HasRight(agent, AutoprovLibs.v2.Enums.Rights.ImportExportEdit) Then
            strUrl = "../../editor/system/importExport.aspx"
        ElseIf Me.HasRight(agent, AutoprovLibs.v2.Enums.Rights.ConfigurationShow) Then
            strUrl = "../../editor/system/configuration.aspx"
        ElseIf Me.HasRight(agent, AutoprovLibs.v2.Enums.Rights.SoftwareShow) Then
            strUrl = "../../editor/system/software.aspx"
        ElseIf Me.HasRight(agent, AutoprovLibs.v2.Enums.Rights.LicenseShow) Then
            strUrl = "../../editor/system/license.aspx"
        End If

        Dim isValidLicense As Boolean = False
        Dim licMsg As String = ""

        ' Only license dates later than the year 1899 are evaluated. Otherwise no notice is shown
        ' and the redirect happens directly.
        If _license.licenseDate.Year > 1899 Then
            ' tsDay counts days since the license date plus one year. Example: if that anniversary
            ' was 5 days ago, tsDay is 5 and the expiry text reads "5 days". If it lies 3 days
            ' ahead, tsDay is −3, and since that is inside the 14-day window the text reads "3
            ' days".
            Dim tsDay As Integer = Today.Subtract(_license.licenseDate.AddYears(1)).Days
            Dim tsS As String = IIf(Math.Abs(tsDay) > 1, "s", "")
            If Today > _license.licenseDate.AddYears(1) Then
                isValidLicense = True
                licMsg = String.Format("Your license has expired (since {0} day{1}).<br>Please contact Fabrikam Networks to update your license.", tsDay, tsS)
            ElseIf Today > _license.licenseDate.AddYears(1).AddDays(-14) Then
                isValidLicense = True
                licMsg = ""
                licMsg = String.Format("Your license will expire in {0} day{1}.<br>Please contact Fabrikam Networks to update your license.", tsDay * -1, tsS)
            End If
        End If

        If isValidLicense Then
            ' With a notice, the dialog alert is registered with the target URL, its "OK" button
            ' and a 360 width, in place of an immediate redirect.
            jQueryUI.RegisterDialogAlert(licMsg, "OK", strUrl, 360, False, True)
        Else
            Response.Redirect(strUrl)
        End If
    End Sub

    Private Function HasRight(ByVal agent As Structures.Agent, ByVal rightShow As AutoprovLibs.v2.Enums.Rights) As Boolean
        ' A right also counts when the agent holds the right whose enum value is one higher.
        ' Either of the two checks is enough.
        Return PageRights.HasRight(agent, rightShow) Or PageRights.HasRight(agent, rightShow + 1)
    End Function

    ''' <summary>
    ''' Saves Vars back into the session at the end of each request, so the next postback's
    ''' Page_Init finds it again.
    ''' </summary>
    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
        ' save session vars
        If Not Vars Is Nothing Then
            Session("SessionVariables") = Vars
        End If
    End Sub
End Class
