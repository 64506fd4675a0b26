' Shows the application-wide license object as an HTML summary, lets the user download the stored
' license file, and lets users with edit rights upload a replacement. Page_Init checks the session
' and rights, loads the localised labels and registers the styling script. On the first request
' only, Page_Load prepares the upload controls and has LoadLicense build one HTML table from
' helper row builders. An upload saves the file to the app data folder and swaps the Application
' license object under lock. It then triggers a license reload and shows a dialog that sends the
' user to the login page.
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Text
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Public Class editor_system_license
    Inherits System.Web.UI.Page


#Region "Controls"

    ''' <summary>
    ''' Fields bound to the page markup; WithEvents lets the click handlers below attach with
    ''' Handles clauses.
    ''' </summary>
    Protected WithEvents lbl_licenseInfo As Label
    Protected WithEvents btn_downloadLicense As ImageButton
    Protected WithEvents lbl_Upload As Label
    Protected WithEvents upl_Upload As FileUpload
    Protected WithEvents btn_Load As Button
    Protected WithEvents tbl_upload As HtmlTable

#End Region


#Region "vars"

    ''' <summary>
    ''' Per-user state read from the session in Page_Init and written back in Page_Unload, so
    ''' changes made during the request survive to the next one.
    ''' </summary>
    Protected vars As SessionVars

    ''' <summary>
    ''' Set once in Page_Init from the agent's rights; _rightEdit later hides the upload table and
    ''' blocks btn_Load_Click on the server side.
    ''' </summary>
    Private _rightShow As Boolean
    Private _rightEdit As Boolean

#End Region


#Region "Labels"

    ''' <summary>
    ''' Filled by LoadLabels and passed to SetPageTitle, so LoadLabels must run first.
    ''' </summary>
    Private _t_pageTitle As String

#End Region


#Region "css"

    ''' <summary>
    ''' These class names go both into the generated table cells and into the selectors of the
    ''' LoadJS script, so renaming one changes both the markup and its styling.
    ''' </summary>
    Private _css_license_info_name As String = "lic_nfo_name"
    Private _css_license_info_value As String = "lic_nfo_value"

#End Region


#Region "Page events"

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

#Region "Vars"

        vars = Session.Item("SessionVariables")
        ' OrElse stops vars.agent from being read when the session holds nothing;
        ' Response.Redirect(url) ends the response, so the rights code below never runs for a
        ' missing session.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")


#Region "Rights"

        ' CInt turns True into -1 and False into 0, which is the form in which both flags reach
        ' HasPageRights.
        Dim agent_ As HelpersObnorelPublic.Structures.Agent = vars.agent
        'Page rights
        _rightShow = HelpersObnorelPublic.PageRights.HasRight(agent_, 95)
        _rightEdit = HelpersObnorelPublic.PageRights.HasRight(agent_, 96)

        'Redirect if user has no active rights
        HelpersObnorelPublic.PageRights.HasPageRights(agent_, CInt(_rightShow), CInt(_rightEdit), "You are not allowed to see this page!")

#End Region

#End Region


#Region "Labels & Objects"

        ' Labels are loaded in Init on every request, including postbacks, because the title
        ' depends on them.
        LoadLabels()
        Helpers.Common.SetPageTitle(_t_pageTitle)

#End Region

        'Load scripts
        LoadJS()

    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The upload attributes and the license HTML are built only on the first request; a
        ' postback does not rebuild them.
        If Not IsPostBack Then
            LoadObjects()
            LoadLicense()
        End If

    End Sub

    ''' <summary>
    ''' Writes the possibly changed vars back under the same key Page_Init read them from.
    ''' </summary>
    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
        'Update the session vars
        If Not vars Is Nothing Then Session.Item("SessionVariables") = vars

    End Sub

#End Region


#Region "Load"

    Private Sub LoadJS()
        ' Builds a jQuery ready handler that styles the holder div and the two cell classes used
        ' by licenseInfoAppend and drawLicBrandTR.
        Dim str_ As New StringBuilder()

        Dim nl As String = Environment.NewLine
        str_.Append(nl & "$(document).ready(function(){")
        str_.Append(nl & "    $('.div_holder').css({ 'width':'720px', 'padding':'10px', 'margin':'10px', 'border':'solid 1px gray', '-webkit-border-radius':'7px', '-moz-border-radius':'7px', 'border-radius':'7px','background':'#ddd' });")
        ' Doubled braces are AppendFormat escapes for the literal braces of the JavaScript object;
        ' single braces would be read as format placeholders.
        str_.AppendFormat(nl & "  $('.{0}').css({{ 'padding-left':'8px', 'padding-right':'4px', 'font-weight':'bold' }})", _css_license_info_name)
        str_.AppendFormat(nl & "  $('.{0}').css({{ 'padding-left':'16px' }})", _css_license_info_value)
        str_.Append(nl & "});")

        HelpersObnorelPublic.Scripts.RegisterBlockHeader(str_.ToString, "")

    End Sub

    Private Sub LoadLabels()
        Dim lnk_, txt_ As String
        Dim resm_ As System.Resources.ResourceManager
        ' The resource manager follows the session language, and all four lookups share the page
        ' key set on the next line.
        resm_ = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)

        lnk_ = "editor_builder_system_licenseInfo"

        txt_ = ""
        _t_pageTitle = HelpersObnorelPublic.Resources.GetString(resm_, lnk_, txt_, 2, False)

        HelpersObnorelPublic.Resources.GetControlString(resm_, lnk_, txt_, True, lbl_Upload)

        HelpersObnorelPublic.Resources.GetControlString(resm_, lnk_, txt_, False, btn_Load)

        HelpersObnorelPublic.Resources.GetControlString(resm_, lnk_, txt_, False, btn_downloadLicense)

    End Sub

    Private Sub LoadObjects()
        ' The accept attribute only narrows the browser's file picker; btn_Load_Click checks the
        ' extension again on the server.
        upl_Upload.Attributes.Add("accept", ".lic")
        upl_Upload.Attributes.Add("size", "70")

        ' The client handler returns false when no file is chosen, which cancels the postback, so
        ' an empty upload never reaches the server from this button.
        btn_Load.OnClientClick = String.Format("return $('#{0}').val().length>0", upl_Upload.ClientID)
        btn_downloadLicense.ImageUrl = Consts.URLs.Images.Icons.x48.downloadfile

        ' Non-edit users see no upload table and a disabled button; btn_Load_Click repeats the
        ' check on the server.
        tbl_upload.Visible = _rightEdit
        btn_Load.Enabled = _rightEdit

    End Sub

    Private Sub LoadLicense()
        Dim showHolderName As Boolean
        ' The license is shared through Application state under the same key that btn_Load_Click
        ' replaces after an upload.
        Dim lic_ As HelpersAutoprov.XLicense.Lic = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)

        Dim licInfo_ As New StringBuilder()
        licInfo_.Append("<b><u><i>License information:</i></u></b>")
        licInfo_.Append("<br /><br />")

        'Check if license is valid
        If lic_.cpuID = "" Or lic_.holderCpuID = "" Or lic_.seats < 0 Or lic_.pollTimer < 0 Then
            ' Reached when either CPU id is empty or seats or pollTimer is negative; VB's Or
            ' evaluates every test. The demo notice then lists this machine's CPU ids joined by
            ' ";".
            licInfo_.AppendFormat("<span class=""isDemo"">{0}</span>", "DEMO&nbsp;VERSION")
            licInfo_.Append("<br /><i><span style=""color:red"">License is not valid or can't be found!</span></i>")
            licInfo_.AppendFormat("<br /><span style=""color:red;font-size:9px"">(CPU id: {0})</span>", HelpersObnorelPublic.Common.ArrayToString(HelpersObnorelPublic.Common.GetCPUID, ";"))
        Else

            Dim seats_ As String = CStr(lic_.seats)
            ' Zero seats means unlimited; any other count, for example 25, is shown as the plain
            ' number "25".
            If lic_.seats = 0 Then seats_ = "<span style=""color:green"">Unlimited license</span>"

            Dim cpuID_ As String = ""
            ' The result only chooses between the authorised and blocked icons; the license is
            ' shown either way.
            If (HelpersAutoprov.Common.IsValidCpuId(lic_.cpuID, lic_.holderCpuID)) Then
                cpuID_ = String.Format("<img src=""{0}"" title=""Authorised CPU"">", Consts.URLs.Images.Icons.x16.[true])
            Else
                cpuID_ = String.Format("<img src=""{0}"" title=""Blocked CPU"">", Consts.URLs.Images.Icons.x16.[false])
            End If

            Dim licensedate_ As String = "~"
            ' A license dated more than one year before the compilation date is shown in red,
            ' otherwise green. For example, 13 months before is red and 11 months before is green.
            If lic_.licenseDate < AutoprovConsts.Intern.Application.CompilationDate.AddYears(-1) Then
                licensedate_ = "<span style=""color:red"">" & HelpersObnorelPublic.Common.FormatDate(lic_.licenseDate, False) & "</span>"

            Else
                licensedate_ = "<span style=""color:green"">" & HelpersObnorelPublic.Common.FormatDate(lic_.licenseDate, False) & "</span>"
            End If

            ' &quot; renders a double quote after the number, so 30 shows as 30". The value is
            ' replaced by a red icon when the poll timer is not activated.
            Dim polltimer_ As String = String.Format("{0}&quot;", lic_.pollTimer)
            If lic_.activatePollTimer = False Then
                polltimer_ = String.Format("<img src=""{0}"" title=""PollTimer not activated"">", Consts.URLs.Images.Icons.x16.[false])
            End If

            licInfo_.Append("<table cellpadding=0 cellspacing=0 border=0>")

            ' A valid license can still be marked as demo, which adds a full-width red banner row
            ' at the top of the table.
            If lic_.isDemoLicense = True Then
                licInfo_.AppendFormat("<tr><td colspan=""2"" style=""font:bold 24px arial;color:red;"">{0}</td></tr>", "DEMO&nbsp;VERSION")
            End If

            If lic_.enableBranding = True Then
                Dim _drawBrand As String = String.Format("<img src=""{0}"" title=""Branding enabled"">", Consts.URLs.Images.Icons.x16.[true])
                licenseInfoAppend(licInfo_, "Enable branding", _drawBrand)
            End If

            If lic_.enableSignSoftware = True Then
                Dim _drawSignSoftware As String = String.Format("<img src=""{0}"" title=""Branding sign software"">", Consts.URLs.Images.Icons.x16.[true])
                licenseInfoAppend(licInfo_, "Enable sign software", _drawSignSoftware)
            End If

            'CPU ID checked
            licenseInfoAppend(licInfo_, "CPU ID checked", cpuID_)

            'IF fallback mode, OR if second server is enabled next line ADD server-type primary/fallback
            If lic_.serverType = HelpersAutoprov.XLicense.Enums.ServerType.Secondary Or (lic_.serverType = HelpersAutoprov.XLicense.Enums.ServerType.Primary And lic_.enableFallback = True) Then
                ' The server type row appears only for a secondary server or a primary one with
                ' fallback enabled; Enum.GetName shows the member name, such as Secondary.
                licenseInfoAppend(licInfo_, "Server type", System.Enum.GetName(GetType(HelpersAutoprov.XLicense.Enums.ServerType), lic_.serverType))

                'Draw primary servers when current server is secondary
                If lic_.serverType = HelpersAutoprov.XLicense.Enums.ServerType.Secondary Then
                    licenseInfoAppend(licInfo_, "Primary servers", "")
                    ' The empty label becomes &nbsp; in licenseInfoAppend, so the nested server
                    ' table sits in the value column under its heading row.
                    licenseInfoAppend(licInfo_, "", drawLicPrimaryServers(lic_.PrimaryServers))
                End If
            End If

            'Number of seats
            licenseInfoAppend(licInfo_, "Number of seats", seats_)

            'License date
            licenseInfoAppend(licInfo_, "License date", licensedate_)

            'Allow disable polling
            If lic_.allowDisablePolling = True Then
                Dim _drawAllowDisablePolling As String = String.Format("<img src=""{0}"" title=""Allow disable polling"">", Consts.URLs.Images.Icons.x16.[true])
                licenseInfoAppend(licInfo_, "Allow disable polling", _drawAllowDisablePolling)
            End If

            'Poll timer
            licenseInfoAppend(licInfo_, "Poll timer", polltimer_)

            'Salt Key
            licenseInfoAppend(licInfo_, "Salt key", lic_.saltKey)

            'Autoprov URL
            licenseInfoAppend(licInfo_, "Autoprov. URL", lic_.autoprovURL)

            'Autoprov fallback URL
            If lic_.enableFallback = True Then
                licenseInfoAppend(licInfo_, "Autoprov. fallback URL", lic_.fallbackAutoprovURL)
            End If


            'Licensing (or redirect)
            If (lic_.Licensing.Enabled = True) Then
                Dim str_licensing As New StringBuilder
                Dim str_licensingIPs As New StringBuilder

                ' IIf evaluates both branches and returns Object; with an intern request a fixed
                ' text is shown in place of RequestURL.
                Dim _urlInfo As String = IIf(lic_.Licensing.UseInternRequest = True, "Use intern license request", lic_.Licensing.RequestURL)
                str_licensing.Append("<table cellpadding=""0"" cellspacing=""0"">")
                str_licensing.AppendFormat("<tr><td><img src=""{0}"" /></td><td style=""padding-left:8px"">{1}</td></tr>", Consts.URLs.Images.Icons.x16.[true], _urlInfo)
                str_licensing.Append("</table>")

                licenseInfoAppend(licInfo_, "Licensing", str_licensing.ToString())


                'Validate remote IPS (if enabled)
                If lic_.Licensing.RequestRemoteIPs.Count > 0 Then
                    ' The empty 16px first cell lines the IP addresses up under the URL text of
                    ' the Licensing row, past its icon column.
                    str_licensingIPs.Append("<table cellpadding=""0"" cellspacing=""0"">")
                    For Each _ip As String In lic_.Licensing.RequestRemoteIPs
                        str_licensingIPs.AppendFormat("<tr><td style=""width:16px""></td><td style=""padding-left:8px;font-weight:bold"">{0}</td></tr>", _ip)

                    Next

                    str_licensingIPs.Append("</table>")

                    licenseInfoAppend(licInfo_, "", str_licensingIPs.ToString)

                End If

            End If

            'Brands
            licenseInfoAppend(licInfo_, "Brands", "")

            ' The Brands heading and its table are always written, even when the list is empty,
            ' unlike the Modules and nFon sections.
            Dim draw As New StringBuilder()
            draw.Append("<table cellpadding='0' cellspacing='0'>")
            For Each brand As HelpersAutoprov.XLicense.LicBrand In lic_.Brands
                draw.Append(drawLicBrandTR(brand))
            Next
            draw.Append("</table>")

            licenseInfoAppend(licInfo_, "", draw.ToString())


            'Modules
            showHolderName = False
            ' Stops at the first enabled module; if none is enabled, the whole Modules section is
            ' left out.
            For Each licModule As HelpersAutoprov.XLicense.LicModule In lic_.Modules

                If licModule.Enabled = True Then
                    showHolderName = True
                    Exit For
                End If
            Next

            If showHolderName Then
                licenseInfoAppend(licInfo_, "Modules", "")
                licenseInfoAppend(licInfo_, "", drawLicModules(lic_.Modules))
                ' An empty row on both sides acts as a spacer before the next section.
                licenseInfoAppend(licInfo_, "", "")

            End If


            'Params
            licenseInfoAppend(licInfo_, "Params", "")
            licenseInfoAppend(licInfo_, "", drawLicParams(lic_.Params))
            licenseInfoAppend(licInfo_, "", "")


            'nFon redirect
            If lic_.nFon.Count > 0 Then
                ' The section appears only when at least one nFon redirection exists; each one
                ' becomes a row from drawLicNfonTR.
                licenseInfoAppend(licInfo_, "nFon Licensing Redirections", "")

                Dim nfon_ As New StringBuilder
                nfon_.Append("<table cellpadding='0' cellspacing='0'>")
                For Each _nfon As HelpersAutoprov.XLicense.LicNfon In lic_.nFon
                    nfon_.Append(drawLicNfonTR(_nfon))
                Next
                nfon_.Append("</table>")

                licenseInfoAppend(licInfo_, "", nfon_.ToString())
                licenseInfoAppend(licInfo_, "", "")

            End If


            'CPU-ID
            licenseInfoAppend(licInfo_, "CPU-ID", HelpersObnorelPublic.Common.ArrayToString(HelpersObnorelPublic.Common.GetCPUID, ";"))


            'Server-GUID (if available)
            If lic_.serverGUID > "" Then
                ' VB string comparison treats Nothing as empty, so the row is skipped for both an
                ' empty and a missing GUID.
                licenseInfoAppend(licInfo_, "Server-GUID", lic_.serverGUID)
            End If

            licInfo_.Append("</table>")

        End If

        ' The label's text is the whole built markup and renders as HTML.
        lbl_licenseInfo.Text = licInfo_.ToString

    End Sub

    ''' <summary>
    ''' Appends one two-cell table row. A non-empty label gets a colon, so "Salt key" becomes "Salt
    ''' key&amp;nbsp;:". An empty label becomes &amp;nbsp;, so a value-only row still keeps its
    ''' first cell.
    ''' </summary>
    Private Sub licenseInfoAppend(ByRef licInfo As StringBuilder, ByVal text1 As String, ByVal text2 As String)
        'Check if text1 is empty
        text1 = IIf(text1 = "", "&nbsp;", String.Format("{0}&nbsp;:", text1))

        licInfo.Append("<tr>")
        licInfo.AppendFormat("<td class='{0}'>{1}</td>", _css_license_info_name, text1)
        licInfo.AppendFormat("<td class='{0}'>{1}</td>", _css_license_info_value, text2)
        licInfo.Append("</tr>")

    End Sub

    ''' <summary>
    ''' Returns one row for a brand: an enabled icon, then the ID, name and template URL, each after
    ''' a bold caption cell.
    ''' </summary>
    Private Function drawLicBrandTR(ByVal brand As HelpersAutoprov.XLicense.LicBrand) As String
        Dim str_ As New StringBuilder
        str_.Append("<tr>")
        ' true_false is a format template; {0} receives Boolean.ToString, so "True" or "False"
        ' picks the icon file.
        str_.AppendFormat("<td><img src=""{0}""></td>", String.Format(Consts.URLs.Images.Icons.x16.true_false, brand.Enabled.ToString()))
        str_.AppendFormat("<td class='{0}'>BID:</td>", _css_license_info_name)
        str_.AppendFormat("<td>{0}</td>", brand.BrandID)
        str_.AppendFormat("<td class='{0}'>Name:</td>", _css_license_info_name)
        str_.AppendFormat("<td>{0}</td>", brand.BrandName)
        str_.AppendFormat("<td class='{0}'>URL:</td>", _css_license_info_name)
        str_.AppendFormat("<td>{0}</td>", brand.TemplateURL)
        str_.Append("</tr>")

        Return str_.ToString()

    End Function

    ''' <summary>
    ''' Each server produces two rows: the enabled icon with the autoprov URL, then an empty cell
    ''' with the server GUID in parentheses. The server Table control is rendered to a string so it
    ''' can be embedded in the StringBuilder output.
    ''' </summary>
    Private Function drawLicPrimaryServers(ByVal primaryServers As List(Of HelpersAutoprov.XLicense.LicPrimaryServer)) As String
        'PrimaryServer section
        Dim _tblServer As New Table()
        Dim _cell As TableCell = Nothing
        Dim _row As TableRow = Nothing

        For Each licPS As HelpersAutoprov.XLicense.LicPrimaryServer In primaryServers
            _row = New TableRow
            _cell = New TableCell
            _cell.Text = String.Format("<img src=""{0}"">", String.Format(Consts.URLs.Images.Icons.x16.true_false, licPS.Enabled.ToString))
            _row.Cells.Add(_cell)

            _cell = New TableCell
            _cell.Text = licPS.AutoprovURL
            _cell.Style.Add("padding-left", "16px")
            _row.Cells.Add(_cell)

            _tblServer.Rows.Add(_row)

            _row = New TableRow
            _cell = New TableCell
            _cell.Text = "&nbsp;"
            _row.Cells.Add(_cell)
            _cell = New TableCell
            _cell.Text = String.Format("({0})", licPS.ServerGUID)
            _cell.Style.Add("padding-left", "16px")
            _row.Cells.Add(_cell)
            _tblServer.Rows.Add(_row)
        Next

        With _tblServer
            .CellPadding = 0
            .CellSpacing = 0
        End With

        Return HelpersObnorelPublic.HTML.RenderControl(_tblServer)

    End Function

    ''' <summary>
    ''' One row per module, listing all modules, with an enabled icon and the module name. The
    ''' caller only reaches this when at least one module is enabled.
    ''' </summary>
    Private Function drawLicModules(ByVal licModules As List(Of HelpersAutoprov.XLicense.LicModule)) As String
        Dim _tblModuels As New Table()
        Dim _cell As TableCell = Nothing
        Dim _row As TableRow = Nothing

        For Each licMod As HelpersAutoprov.XLicense.LicModule In licModules
            _row = New TableRow
            _cell = New TableCell
            _cell.Text = String.Format("<img src=""{0}"">", String.Format(Consts.URLs.Images.Icons.x16.true_false, licMod.Enabled.ToString))
            _row.Cells.Add(_cell)

            _cell = New TableCell
            _cell.Text = licMod.Name
            _cell.Style.Add("padding-left", "4px")
            _row.Cells.Add(_cell)

            _tblModuels.Rows.Add(_row)
        Next

        With _tblModuels
            .CellPadding = 0
            .CellSpacing = 0
        End With

        Return HelpersObnorelPublic.HTML.RenderControl(_tblModuels)

    End Function

    ''' <summary>
    ''' One row per parameter, showing the name and the value in a bold, centred cell.
    ''' </summary>
    Private Function drawLicParams(ByVal licParams As List(Of HelpersAutoprov.XLicense.LicParam)) As String
        Dim _tblModuels As New Table()
        Dim _cell As TableCell = Nothing
        Dim _row As TableRow = Nothing
        Dim _value As String

        ' Parameters named here are shown as a true or false icon, but only when their value is
        ' numeric 0 or 1.
        Dim _isTrueFalse() As String = New String() {
            "\OutlookPlugin\IsLicensed",
            "\Tapi\Enabled",
            "\P2PEncryption\Enabled",
            "\DesktopSharing\Enabled",
            "\System\Codecs\1080",
            "\System\Videocodecs\1001",
            "\System\Videocodecs\1002"
        }

        For Each licParam As HelpersAutoprov.XLicense.LicParam In licParams
            ' For a listed name, "1" becomes the true icon and "0" the false icon, while "2" stays
            ' as text. Unlisted names always show their raw value; AndAlso keeps CDbl from running
            ' on non-numeric text.
            _value = licParam.Value

            'Check for  True/False
            If Array.IndexOf(_isTrueFalse, licParam.Name) > -1 AndAlso _
                (IsNumeric(_value) = True AndAlso (CDbl(_value) = 0 Or CDbl(_value) = 1)) Then

                ' String.Format turns the Boolean into "True" or "False", the same form used by
                ' the other true_false icons.
                _value = String.Format("<img src=""{0}"">", String.Format(Consts.URLs.Images.Icons.x16.true_false, CBool(_value)))
            End If


            _row = New TableRow
            _cell = New TableCell
            _cell.Text = licParam.Name
            _row.Cells.Add(_cell)

            _cell = New TableCell
            _cell.Text = _value
            _cell.Style.Add("padding-left", "16px")
            _cell.Style.Add("font-weight", "bold")
            _cell.Style.Add("text-align", "center")
            _row.Cells.Add(_cell)

            _tblModuels.Rows.Add(_row)
        Next

        With _tblModuels
            .CellPadding = 0
            .CellSpacing = 0
        End With

        Return HelpersObnorelPublic.HTML.RenderControl(_tblModuels)

    End Function

    ''' <summary>
    ''' One row per nFon redirection: the scheme GUID, then the description styled as a caption.
    ''' </summary>
    Private Function drawLicNfonTR(ByVal nfon As HelpersAutoprov.XLicense.LicNfon) As String
        Dim str_ As New StringBuilder
        str_.Append("<tr>")
        str_.AppendFormat("<td>{0}</td>", nfon.SchemeGUID)
        str_.AppendFormat("<td class='{0}'>{1}</td>", _css_license_info_name, nfon.Description)
        str_.Append("</tr>")

        Return str_.ToString()

    End Function

#End Region


#Region "btn_click"

    Protected Sub btn_downloadLicense_Click(sender As Object, e As ImageClickEventArgs) Handles btn_downloadLicense.Click
        ' The file on disk is named licence.lic, the same path btn_Load_Click writes to. The
        ' download is offered to the browser as license.lic.
        Dim licPath_ As String = Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, "licence.lic")
        Dim arr_() As Byte = HelpersObnorelPublic.InOut.FileToByteArray("", licPath_)

        HelpersObnorelPublic.HTTP.ResponseBYTE(arr_, "license.lic", HelpersObnorelPublic.HTTP.ResponseType.Force, Nothing)
    End Sub

    Protected Sub btn_Load_Click(sender As Object, e As EventArgs) Handles btn_Load.Click

        ' Repeats the edit check on the server, since a postback can arrive even though the button
        ' is disabled for this user.
        If Not _rightEdit Then Return

        ' Only the first posted file is handled; any further files are ignored.
        Dim filez_ As HttpFileCollection = Request.Files
        If filez_.Count > 0 Then
            'Check if file exist
            If filez_(0).FileName > "" Then
                Dim name_, eks_ As String
                name_ = Path.GetFileName(filez_(0).FileName)
                ' The extension is lower-cased first, so "file.LIC" passes the check below.
                eks_ = Path.GetExtension(filez_(0).FileName).ToLower()

                'Check file extension (.lic)
                If eks_ <> ".lic" Then
                    ' A wrong extension shows a message and returns before anything is saved or
                    ' reloaded.
                    HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox("Select a valid "".lic"" file to upload!", False, 0)
                    Return
                End If

                'Save file
                filez_(0).SaveAs(Path.Combine(Consts.ConfigManager.APP_DATA_FOLDER, "licence.lic"))

                'Reload new setup details
                Application.Lock()
                ' The new object replaces the shared license while Application state is locked, so
                ' it does not interleave with other code that locks it. The file was saved just
                ' before, so it is already on disk here.
                Application("AppVarName_License") = New HelpersAutoprov.XLicense.Lic(True, True, "")
                Application.UnLock()

                ' Signals the license service to reload its application data after the new file is
                ' in place.
                HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(AutoprovSharedLibs.Enums.Services.ServiceType.License)

                'Info
                ShowReport("License loaded successfuly!<br><br>You will be redirected...")

            End If

        End If

    End Sub

    ''' <summary>
    ''' Registers a jQuery UI modal dialog showing the report. Both closing the dialog and pressing
    ''' OK replace the location with the login page. The report is placed inside single quotes in
    ''' the script, so it must not contain a single quote or a line break.
    ''' </summary>
    Private Sub ShowReport(ByVal report As String)
        Dim str_ As New StringBuilder()

        Dim nl As String = Environment.NewLine
        str_.Append(nl & "$(document).ready(function(){")
        str_.Append(nl & "        $('<div></div>')")
        str_.Append(nl & "        .appendTo('body')")
        str_.Append(nl & "        .empty()")
        str_.Append(nl & "        .css({'text-align':'center'})")
        str_.AppendFormat(nl & "  .html('{0}')", report)
        str_.Append(nl & "        .dialog({")
        str_.Append(nl & "            bgiframe: true,")
        str_.Append(nl & "            autoOpen: true,")
        str_.Append(nl & "            modal: true,")
        ' Doubled braces survive AppendFormat as the literal braces of the JavaScript function
        ' body.
        str_.AppendFormat(nl & "      close: function() {{ window.location.replace('{0}') }},", "../../editor/builder/login.aspx")
        str_.Append(nl & "            buttons: {")
        str_.AppendFormat(nl & "          OK: function() {{ window.location.replace('{0}') }}", "../../editor/builder/login.aspx")
        str_.Append(nl & "            }")
        str_.Append(nl & "        });")
        str_.Append(nl & "});")

        HelpersObnorelPublic.Scripts.RegisterBlockHeader(str_.ToString(), False)

    End Sub

#End Region

End Class
