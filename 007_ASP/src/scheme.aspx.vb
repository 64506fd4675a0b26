Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports HelpersObnorelPublic

''' <summary>
''' Page that shows and saves one scheme record in one of two modes picked by the "type" query
''' value. General mode edits activity, polling, licensing, fetch, ACS and force settings.
''' Compilation mode edits branding, brand and setup template. Page_Init loads the record into
''' gScheme on every request. btn_save_Click then copies posted values back over it for the current
''' mode only, validates, saves and asks the services to reload.
''' </summary>
Public Class editor_phone_params_scheme
    Inherits System.Web.UI.Page

#Region " CONTROLS "
    ''' <summary>
    ''' Carries the scheme GUID across postbacks. On the first request it takes the "sid" query
    ''' value. When the record turns out to be new, LoadValues overwrites it with the generated
    ''' GUID.
    ''' </summary>
    Protected WithEvents hid_schemeGUID As HiddenField
    Protected WithEvents lbl_GUID As Label
    Protected WithEvents tbox_GUID As TextBox
    Protected WithEvents lbl_phoneId As Label
    Protected WithEvents tbox_phoneId As TextBox
    Protected WithEvents lbl_Description As Label
    Protected WithEvents tbox_Description As TextBox
    Protected WithEvents div_block_desc As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_active As Label
    Protected WithEvents cbox_active As CheckBox
    Protected WithEvents div_block_active As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_isBrand As Label
    Protected WithEvents cbox_isBrand As CheckBox
    Protected WithEvents div_isBrand As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_brandId As Label
    Protected WithEvents dd_brandId As DropDownList
    Protected WithEvents lbl_setupTemplate As Label
    Protected WithEvents dd_setupTemplate As DropDownList
    Protected WithEvents val_altSetupTemplate As Label
    Protected WithEvents lbl_compiledVersion As Label
    Protected WithEvents val_compiledVersion As Label
    Protected WithEvents lbl_compiledOn As Label
    Protected WithEvents val_compiledOn As Label
    Protected WithEvents div_block_brand As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_disablePoll As Label
    Protected WithEvents cbox_disablePoll As CheckBox
    Protected WithEvents div_disablePoll As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_pollTimer As Label
    Protected WithEvents dd_pollTimer As DropDownList
    Protected WithEvents lbl_priorPoll As Label
    Protected WithEvents cbox_priorPoll As CheckBox
    Protected WithEvents lbl_pollIndex As Label
    Protected WithEvents dd_pollIndex As DropDownList
    Protected WithEvents div_block_poll As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_maxLicences As Label
    Protected WithEvents tbox_maxLicences As TextBox
    Protected WithEvents lbl_validUntil As Label
    Protected WithEvents rDate_validUntil As Telerik.Web.UI.RadDatePicker
    Protected WithEvents div_block_bounds As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_trialDays As Label
    Protected WithEvents tbox_trialDays As TextBox
    Protected WithEvents div_block_licensing As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_fetchUrlSequence As Label
    Protected WithEvents dd_fetchUrlSequence As DropDownList
    Protected WithEvents div_block_fetch As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_ACSActive As Label
    Protected WithEvents cbox_ACSActive As CheckBox
    Protected WithEvents lbl_ACSServer As Label
    Protected WithEvents tbox_ACSServer As TextBox
    Protected WithEvents div_block_acs As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents cbox_forceDisplayName As CheckBox
    Protected WithEvents cbox_forceUsername As CheckBox
    Protected WithEvents cbox_forceAuthUsername As CheckBox
    Protected WithEvents cbox_forcePassword As CheckBox
    Protected WithEvents div_block_force As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btn_save As ImageButton
#End Region

#Region " PUBLIC VARIABLES "
    ''' <summary>
    ''' Session state for the signed-in agent. It is read in Page_Init and written back in
    ''' Page_Unload, so changes made during the request (such as agent.Schemes on save) stay in the
    ''' session.
    ''' </summary>
    Protected vars As SessionVars
#End Region
#Region " PRIVATE VARIABLES "
    Private pInitPage As Boolean
    Private pLicense As HelpersAutoprov.XLicense.Lic

    ''' <summary>
    ''' Parsed from the "type" query value. It decides both which blocks LoadObjects shows and which
    ''' fields btn_save_Click reads back.
    ''' </summary>
    Private pEditorType As EditorType
    ''' <summary>
    ''' Reloaded in Page_Init on every request, postbacks included. Saving therefore starts from the
    ''' stored record, and fields not handled by the current mode keep their stored values.
    ''' </summary>
    Private gScheme As AutoprovLibs.v2.Structures.DB.Scheme
    ''' <summary>
    ''' The three flags below come from the license in Page_Init. Each one both hides a block in
    ''' LoadObjects and makes btn_save_Click reset the matching fields instead of reading them.
    ''' </summary>
    Private pEnableACSProvisioning As Boolean
    Private pMultiServerLandscape As Boolean
    Private pLicensingEnabled As Boolean

#Region " Alert messages variables "
    ''' <summary>
    ''' Validation texts filled by LoadLabels and pushed into the alerts list by btn_save_Click.
    ''' </summary>
    Private pa_emptySchemeGUID As String
    Private pa_emptyPhoneID As String
    Private pa_emptyDescription As String
    Private pa_invalidmMaxLicences As String
    Private pa_existingDescription As String
    Private pa_existingPhoneId As String
#End Region
#Region " Popup messages variables "
    ''' <summary>
    ''' pt_saving is embedded in the client script as the loading text. pt_savedOK heads the success
    ''' dialog. pt_savedNOK becomes an alert when Queries2.Schemes.Save returns False.
    ''' </summary>
    Private pt_saving As String
    Private pt_savedOK As String
    Private pt_savedNOK As String
#End Region

#End Region

#Region " PRIVATE ENUMS "
    ''' <summary>
    ''' Enum.TryParse in Page_Init accepts either a member name ("General", "Compilation") or a
    ''' numeric string ("0", "1") from the query.
    ''' </summary>
    Private Enum EditorType
        General = 0
        Compilation = 1
    End Enum
#End Region

#Region " EVENTS "
    ''' <summary>
    ''' Runs in Init, so all state is ready before the save click event fires. The order matters:
    ''' LoadLabels must run before LoadJs, which embeds pt_saving. The license flags must be set
    ''' before LoadObjects. gScheme must be loaded before LoadValues.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        '//
        Try
            ' A session value of another type makes CType throw. The empty Catch leaves vars as
            ' Nothing, and the next line then redirects.
            vars = CType(Session("SessionVariables"), SessionVars)
        Catch
        End Try
        ' Response.Redirect with one argument ends the response, so nothing after it runs for an
        ' anonymous or expired session.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")
        PageRights.HasPageRights(vars.agent, 81, 82, "You are not allowed to see this page!")
        If Not [Enum].TryParse(Of EditorType)(Me.Request.QueryString("type"), pEditorType) Then
            ' With a missing or unparsable type, none of the loading below runs and gScheme stays
            ' Nothing.
            PageRights.ClearPageControls("Not enabled to load this editor type!")
        Else
            Dim cSchemeGUID As String = Request.QueryString("sid")
            If Not IsPostBack Then hid_schemeGUID.Value = cSchemeGUID
            ' During Init, posted values are not yet loaded into controls, so the hidden field is
            ' read straight from Request.Form by its UniqueID.
            If IsPostBack Then cSchemeGUID = Request.Form(hid_schemeGUID.UniqueID)
            '//
            gScheme = AutoprovLibs.v2.Queries.Scheme.GetScheme(cSchemeGUID, False, False)
            '//
            pLicense = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
            pEnableACSProvisioning = HelpersAutoprov.XLicense.ModuleIsenabled(pLicense, HelpersAutoprov.XLicense.Enums.Modules.ACSProvision)
            ' True for a Scalable server or a non-empty fallback URL. In VB, Nothing compares
            ' equal to "", so a Nothing fallback URL counts as empty.
            pMultiServerLandscape = pLicense.serverType = HelpersAutoprov.XLicense.Enums.ServerType.Scalable Or pLicense.fallbackAutoprovURL > ""
            pLicensingEnabled = pLicense.Licensing.Enabled
            '//
            LoadLabels()
            LoadJs()
            LoadCss()
            LoadObjects()
            LoadValues()
            '//
        End If
    End Sub

    ''' <summary>
    ''' Stores the possibly changed vars back so the save handler's additions to agent.Schemes
    ''' survive to the next request.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If vars IsNot Nothing Then Session("SessionVariables") = vars
    End Sub
#End Region
#Region " PRIVATE "
    ''' <summary>
    ''' Resolves every label and text from the resource manager for the session language. All
    ''' lookups share one page key and an empty control key. The alert strings are fetched by
    ''' numeric index.
    ''' </summary>
    Private Sub LoadLabels()
        Dim pm As System.Resources.ResourceManager = Resources.GetResourceManager(vars.Language)
        Dim pageID As String = "editor_builder_phone_params_scheme"
        Dim control As String = ""
        '//
        pt_saving = Resources.GetGeneralString(pm, Resources.GeneralStrings.Please_wait_Saving_selected_data___, "", False)
        pt_savedOK = Resources.GetGeneralString(pm, Resources.GeneralStrings.Data_received_successfully, "", False)
        pt_savedNOK = Resources.GetGeneralString(pm, Resources.GeneralStrings.Data_UNSUCCESSFULY_received, "", False)
        '//
        Resources.GetControlString(pm, pageID, control, False, lbl_GUID)
        Resources.GetControlString(pm, pageID, control, False, lbl_phoneId)
        Resources.GetControlString(pm, pageID, control, False, lbl_Description)
        Resources.GetControlString(pm, pageID, control, False, lbl_active)
        Resources.GetControlString(pm, pageID, control, False, lbl_isBrand)
        Resources.GetControlString(pm, pageID, control, False, lbl_brandId)
        Resources.GetControlString(pm, pageID, control, False, lbl_setupTemplate)
        Resources.GetControlString(pm, pageID, control, False, lbl_compiledVersion)
        Resources.GetControlString(pm, pageID, control, False, lbl_compiledOn)
        '//
        Resources.GetControlString(pm, pageID, control, False, lbl_disablePoll)
        Resources.GetControlString(pm, pageID, control, False, lbl_pollTimer)
        Resources.GetControlString(pm, pageID, control, False, lbl_priorPoll)
        Resources.GetControlString(pm, pageID, control, False, lbl_pollIndex)
        '//
        Resources.GetControlString(pm, pageID, control, False, lbl_ACSActive)
        Resources.GetControlString(pm, pageID, control, False, lbl_ACSServer)
        '//
        Resources.GetControlString(pm, pageID, control, False, lbl_maxLicences)
        Resources.GetControlString(pm, pageID, control, False, lbl_validUntil)
        Resources.GetControlString(pm, pageID, control, False, lbl_trialDays)
        Resources.GetControlString(pm, pageID, control, False, lbl_fetchUrlSequence)
        Resources.GetControlString(pm, pageID, control, True, cbox_forceDisplayName)
        Resources.GetControlString(pm, pageID, control, True, cbox_forceUsername)
        Resources.GetControlString(pm, pageID, control, True, cbox_forceAuthUsername)
        Resources.GetControlString(pm, pageID, control, True, cbox_forcePassword)

        '//Alert messages
        pa_emptySchemeGUID = Resources.GetString(pm, pageID, control, 21, False)
        pa_emptyPhoneID = Resources.GetString(pm, pageID, control, 22, False)
        pa_emptyDescription = Resources.GetString(pm, pageID, control, 23, False)
        pa_invalidmMaxLicences = Resources.GetString(pm, pageID, control, 24, False)
        pa_existingDescription = Resources.GetString(pm, pageID, control, 25, False)
        pa_existingPhoneId = Resources.GetString(pm, pageID, control, 26, False)
        '//
    End Sub

    ''' <summary>
    ''' Registers a style block named "cssRadDatePicker" that restyles the text box inside the
    ''' Telerik date picker.
    ''' </summary>
    Private Sub LoadCss()
        Dim builder As New StringBuilder()
        builder.Append(".RadPicker .RadInput .riTextBox {")
        builder.Append("    color: black;")
        builder.Append("    border: solid 1px gray;")
        builder.Append("    background: #d4dbe3;")
        builder.Append("    font-size:11px;")
        builder.Append("    padding:3px 2px 3px 2px;")
        builder.Append("    -webkit-border-radius: 3px;")
        builder.Append("    -moz-border-radius: 3px;")
        builder.Append("    border-radius: 3px;")
        builder.Append("}")
        Styles.RegisterStyleBlock(builder, "cssRadDatePicker")
    End Sub

    ''' <summary>
    ''' Builds the client script that drives the brand and setup template pair. It emits one array
    ''' entry per setup template of the licensed brands. setSetupTemplates rebuilds the template
    ''' list for a brand, and a ready handler wires the brand change and save click.
    ''' </summary>
    Private Sub LoadJs()
        Dim builder As New StringBuilder()
        Dim nl As String = Environment.NewLine
        builder.Append(nl & "var savedBrandID = 0;")
        builder.Append(nl & "var savedSetupTemplate = '';")
        ' savedBrandID and savedSetupTemplate keep these defaults unless LoadValues registers its
        ' own script, which it does only when there is no alternative template.
        builder.Append(nl & "var arrSetupTemplates = new Array();")
        '//
        For Each template As AutoprovLibs.v2.Structures.SetupTemplate In Queries2.Schemes.GetSetupTemplates(pLicense.Brands)
            ' A template with BrandID 3, Version "2.1" and Build "45" emits
            ' arrSetupTemplates.push( [3, '2.1/45'] ). "2.1/45" is both the option text and the
            ' value that save stores in setupTemplate.
            builder.AppendFormat(nl & "arrSetupTemplates.push( [{0}, '{1}/{2}'] );", template.BrandID, template.Version, template.Build)
        Next
        '//
        builder.Append(nl & "function setSetupTemplates(brand_id, selected_value){")
        ' Finds the list by the CSS class that LoadObjects assigns, not by ClientID.
        builder.Append(nl & "    var dd_setupTemplate = $('.dd_setup_template');")
        builder.Append(nl & "    dd_setupTemplate.find('option').remove();")
        ' The leading empty option lets the list have no template selected.
        builder.Append(nl & "    dd_setupTemplate.append($('<option/>'));")
        builder.Append(nl & "    for (var i=0; i<arrSetupTemplates.length; i++) {")
        builder.Append(nl & "        if (parseInt(arrSetupTemplates[i][0])==parseInt(brand_id)) {")
        ' Switching back to the saved brand restores the stored template. For example, with saved
        ' brand 2 and template '1.0/7', choosing brand 5 lists its templates unselected, and
        ' choosing 2 again reselects '1.0/7'.
        builder.Append(nl & "            if (parseInt(brand_id)==savedBrandID) selected_value=savedSetupTemplate;")
        builder.Append(nl & "            var opt = $('<option/>').val(arrSetupTemplates[i][1]).html(arrSetupTemplates[i][1]);")
        builder.Append(nl & "            if (selected_value==arrSetupTemplates[i][1]) opt.attr('selected', 'selected');")
        builder.Append(nl & "            dd_setupTemplate.append( opt );")
        builder.Append(nl & "        }")
        builder.Append(nl & "    }")
        builder.Append(nl & "}")
        '//
        builder.Append(nl & "$(function(){")
        builder.Append(nl & "    $('.div_block').after($('<hr>'));")
        ' The doubled braces are AppendFormat escapes that output a single "{".
        builder.AppendFormat(nl & "  $('#{0}').change(function(){{", dd_brandId.ClientID)
        builder.Append(nl & "            setSetupTemplates( $(this).val(), '' );")
        builder.Append(nl & "        });")
        builder.AppendFormat(nl & "  $('#{0}').click(function(){{", btn_save.ClientID)
        ' Shows the loading overlay with the saving text. The click is not cancelled, so the
        ' postback still happens.
        builder.AppendFormat(nl & "      akLoadingShow('{0}');", pt_saving)
        builder.Append(nl & "        });")
        builder.Append(nl & "});")
        '//
        ScriptManager.RegisterClientScriptBlock(Me.Page, Me.Page.GetType(), "js_editor_phone_params_scheme", builder.ToString, True)
        '//
    End Sub

    ''' <summary>
    ''' Sets block visibility from the editor type and license flags, fills the drop-downs and sets
    ''' input limits and filters. It runs on every request, before LoadValues selects the stored
    ''' values.
    ''' </summary>
    Private Sub LoadObjects()
        '//
        div_block_desc.Visible = True
        ' General mode shows everything except the brand block, while Compilation mode shows only
        ' the description and brand blocks. Licensing, fetch and ACS blocks also need their
        ' license flag.
        div_block_active.Visible = (pEditorType = EditorType.General)
        div_block_brand.Visible = (pEditorType = EditorType.Compilation)
        div_block_poll.Visible = (pEditorType = EditorType.General)
        div_block_bounds.Visible = (pEditorType = EditorType.General)
        div_block_licensing.Visible = (pEditorType = EditorType.General) And pLicensingEnabled
        div_block_fetch.Visible = (pEditorType = EditorType.General) And pMultiServerLandscape
        div_block_acs.Visible = (pEditorType = EditorType.General) And pEnableACSProvisioning
        div_block_force.Visible = (pEditorType = EditorType.General)
        '//
        Dim liPolls As List(Of HelpersObnorelPublic.Structures.Enumm) = Converts.EnumToGeneric(GetType(AutoprovConsts.Polls), True)
        Dim liFetchURLs As List(Of HelpersObnorelPublic.Structures.Enumm) = Converts.EnumToGeneric(GetType(AutoprovConsts.fetchUrlSequence), True)
        ' The same comparison in btn_save_Click decides whether maxLicences is read back, so the
        ' two must stay in step.
        Dim isAdmin As Boolean = vars.agent.AgentType < HelpersObnorelPublic.Enums.AgentType.Agent
        '//
        div_isBrand.Visible = pLicense.enableBranding
        div_disablePoll.Visible = pLicense.allowDisablePolling
        With dd_pollIndex
            ' The poll entry whose Value is 2 is left out of the choices.
            .DataSource = liPolls.FindAll(Function(x) x.Value <> 2)
            .DataTextField = "Name"
            .DataValueField = "Value"
            .DataBind()
        End With
        With dd_brandId
            ' Only enabled licensed brands are listed. The item value is BrandID, which save posts
            ' back into gScheme.brandId.
            For Each licBrand As HelpersAutoprov.XLicense.LicBrand In pLicense.Brands.FindAll(Function(x) x.Enabled = True)
                .Items.Add(New System.Web.UI.WebControls.ListItem(licBrand.BrandName, licBrand.BrandID))
            Next
        End With
        '//
        With dd_setupTemplate
            ' This class is the hook that setSetupTemplates uses to find the list on the client.
            .CssClass = "dd_setup_template"
            '//
        End With
        '//
        With dd_fetchUrlSequence
            .DataSource = liFetchURLs
            .DataTextField = "Name"
            .DataValueField = "Value"
            .DataBind()
        End With
        '//
        For Each item As Integer In {10, 12, 15, 20, 25, 30, 40, 45, 50, 60, 90, 120, 180, 240, 300, 360, 420, 480, 540, 600}
            dd_pollTimer.Items.Add(New System.Web.UI.WebControls.ListItem($"{item}""", item))
        Next
        '//
        With btn_save
            .ImageUrl = Consts.URLs.Images.Icons.x48.save
        End With
        '//
        With tbox_GUID
            .Columns = 34
            .ReadOnly = True
            .CssClass = "tBoxDisabled"
        End With
        '//
        With tbox_phoneId
            .Columns = 34
            .MaxLength = 32
            .ReadOnly = True
            .CssClass = "tBoxDisabled"
        End With
        '//
        With tbox_Description
            .Columns = 60
            .MaxLength = 255
            Helpers.Scripts.RegisterInputFilterAJAX(.ClientID, Helpers.Scripts.InputFilterType.FullPathChars)
        End With
        '//
        With tbox_ACSServer
            .Columns = 60
            .MaxLength = 255
        End With
        '//
        With tbox_maxLicences
            .Columns = 4
            .MaxLength = 6
            ' Only admins may edit the license limit, and non-admins see it read-only.
            If isAdmin Then
                Helpers.Scripts.RegisterInputFilterAJAX(.ClientID, Helpers.Scripts.InputFilterType.Digits)
            Else
                .ReadOnly = True
                .CssClass = "tBoxDisabled"
            End If
        End With
        '//
        With tbox_trialDays
            .Columns = 4
            .MaxLength = 6
            Helpers.Scripts.RegisterInputFilterAJAX(.ClientID, Helpers.Scripts.InputFilterType.Digits)
        End With
        '//
        With rDate_validUntil
            .RegisterWithScriptManager = True
            .Width = Web.UI.WebControls.Unit.Pixel(90)
            .DateInput.DateFormat = "dd.MM.yyyy"
            .DateInput.DisplayDateFormat = "dd.MM.yyyy"
        End With
        '//
    End Sub

    ''' <summary>
    ''' Copies gScheme into the controls. An empty GUID marks a new scheme, which gets generated
    ''' identifiers and defaults. An existing scheme gets its compiled build information shown
    ''' instead.
    ''' </summary>
    Private Sub LoadValues()
        If gScheme.GUID = "" Then
            '//NEW
            gScheme.GUID = Common.NewGUID(32)
            gScheme.phoneId = Common.NewGUID(32)
            gScheme.active = True
            gScheme.isBrand = vars.Brands
            ' The default brand is the first licensed brand, so an empty Brands list makes this
            ' index throw.
            gScheme.brandId = pLicense.Brands(0).BrandID
            ' Keeps the generated GUID in the hidden field so the following postback asks for this
            ' GUID.
            hid_schemeGUID.Value = gScheme.GUID
            '//
        Else
            ' BrandSetups is configured through type-level members before the call, and its
            ' results are read afterwards from BuildInfo and BuildDate. This order must be kept.
            Helpers.BrandSetups.NoVersionInfoText = " ??? "
            Helpers.BrandSetups.VersionInfoFormat = "{0}/{1}"
            Helpers.BrandSetups.getBuildVersionNumber(vars.sys_softwareFolderPath, gScheme.GUID, True)
            val_compiledVersion.Text = Helpers.BrandSetups.BuildInfo
            val_compiledOn.Text = Common.FormatDate(Helpers.BrandSetups.BuildDate, True)
        End If
        '//
        If gScheme.HasAlternativeSetupTemplate Then
            dd_setupTemplate.Visible = False
            val_altSetupTemplate.Text = $"<span style='color:red'>ALT.Template</span> ""{gScheme.AlternativeSetupTemplate}"""
            '//
        Else
            val_altSetupTemplate.Visible = False
            '//
            Dim builder As New StringBuilder()
            Dim nl As String = Environment.NewLine
            builder.Append(nl & "$(function(){")
            builder.AppendFormat(nl & "  savedBrandID={0};", gScheme.brandId)
            ' JavaScriptStringEncode escapes quotes and backslashes so the stored template cannot
            ' break out of the script string.
            builder.AppendFormat(nl & "  savedSetupTemplate='{0}';", System.Web.HttpUtility.JavaScriptStringEncode(gScheme.setupTemplate))
            builder.Append(nl & "        setSetupTemplates(savedBrandID, savedSetupTemplate)")
            builder.Append(nl & "});")
            ' This block runs setSetupTemplates on page ready, filling the template list for the
            ' stored brand with the stored template selected.
            ScriptManager.RegisterClientScriptBlock(Me.Page, Me.Page.GetType(), "", builder.ToString, True)
        End If
        '//
        tbox_GUID.Text = gScheme.GUID
        tbox_phoneId.Text = gScheme.phoneId
        '//
        tbox_Description.Text = gScheme.Description
        cbox_active.Checked = gScheme.active
        cbox_isBrand.Checked = gScheme.isBrand
        '//
        cbox_disablePoll.Checked = Not gScheme.disablePoll
        HelpersObnorelPublic.Controls.SetSelectedItem(dd_pollTimer, gScheme.pollTimer)
        cbox_priorPoll.Checked = gScheme.priorPoll
        HelpersObnorelPublic.Controls.SetSelectedItem(dd_pollIndex, gScheme.pollIndex)
        HelpersObnorelPublic.Controls.SetSelectedItem(dd_brandId, gScheme.brandId)
        '//
        cbox_ACSActive.Checked = gScheme.ACSActive
        tbox_ACSServer.Text = gScheme.ACSServer
        '//
        tbox_maxLicences.Text = IIf(gScheme.maxLicences > 0, gScheme.maxLicences, "")
        tbox_trialDays.Text = gScheme.trialDays
        '//
        If gScheme.validUntil.Year > 1899 Then rDate_validUntil.SelectedDate = gScheme.validUntil
        '//
        cbox_forceDisplayName.Checked = gScheme.forceDisplayName
        cbox_forceUsername.Checked = gScheme.forceUsername
        cbox_forceAuthUsername.Checked = gScheme.forceAuthUsername
        cbox_forcePassword.Checked = gScheme.forcePassword
        '//
    End Sub
#End Region
#Region " EVENTS "
    ''' <summary>
    ''' Copies posted values into gScheme and collects validation messages. Only with no messages
    ''' does it save, reload the poll and scheme services, and show a dialog. Values are read from
    ''' Request.Form by UniqueID, matching how Page_Init reads the hidden GUID.
    ''' </summary>
    Private Sub btn_save_Click(sender As Object, e As Web.UI.ImageClickEventArgs) Handles btn_save.Click
        Dim alerts As New System.Collections.ArrayList
        '//
        gScheme.Description = Request.Form(tbox_Description.UniqueID)
        If pEditorType = EditorType.General Then
            gScheme.active = CBool(HelpersObnorelPublic.Controls.GetCheckBoxValue(cbox_active))
            '//
            gScheme.disablePoll = False
            ' Only with the license option can polling be disabled. An unchecked box gives True
            ' and a checked box gives False.
            If pLicense.allowDisablePolling Then gScheme.disablePoll = IIf(HelpersObnorelPublic.Controls.GetCheckBoxValue(cbox_disablePoll), False, True)
            gScheme.pollTimer = Request.Form(dd_pollTimer.UniqueID)
            gScheme.priorPoll = HelpersObnorelPublic.Controls.GetCheckBoxValue(cbox_priorPoll)
            gScheme.pollIndex = Request.Form(dd_pollIndex.UniqueID)
            '//
            If vars.agent.AgentType < HelpersObnorelPublic.Enums.AgentType.Agent Then
                gScheme.maxLicences = 0
                ' Integer.TryParse sets its target to 0 on failure, so "abc" gives 0 and "-5" is
                ' then raised to 1.
                Integer.TryParse(Request.Form(tbox_maxLicences.UniqueID), gScheme.maxLicences)
                If gScheme.maxLicences < 0 Then gScheme.maxLicences = 1
            End If
            '//
            gScheme.trialDays = 7
            ' A failed parse sets 0 and is raised to 7 below. For example, "3" becomes 7 and "30"
            ' stays 30.
            Integer.TryParse(Request.Form(tbox_trialDays.UniqueID), gScheme.trialDays)
            If gScheme.trialDays < 7 Then gScheme.trialDays = 7
            '//
            gScheme.validUntil = New Date(1899, 12, 31)
            Try
                gScheme.validUntil = rDate_validUntil.SelectedDate
            Catch
            End Try
            '//
            gScheme.fetchUrlSequence = 0
            If pMultiServerLandscape Then
                gScheme.fetchUrlSequence = Request.Form(dd_fetchUrlSequence.UniqueID)
            End If
            '//
            gScheme.ACSActive = False
            gScheme.ACSServer = ""
            If pEnableACSProvisioning Then
                gScheme.ACSActive = HelpersObnorelPublic.Controls.GetCheckBoxValue(cbox_ACSActive)
                gScheme.ACSServer = Request.Form(tbox_ACSServer.UniqueID)
            End If
            '//
            gScheme.forceDisplayName = HelpersObnorelPublic.Controls.GetCheckBoxValue(cbox_forceDisplayName)
            gScheme.forceUsername = HelpersObnorelPublic.Controls.GetCheckBoxValue(cbox_forceUsername)
            gScheme.forceAuthUsername = HelpersObnorelPublic.Controls.GetCheckBoxValue(cbox_forceAuthUsername)
            gScheme.forcePassword = HelpersObnorelPublic.Controls.GetCheckBoxValue(cbox_forcePassword)
            '//
        ElseIf pEditorType = EditorType.Compilation Then
            gScheme.isBrand = False
            ' Without the branding license, isBrand is always saved as False.
            If pLicense.enableBranding Then gScheme.isBrand = HelpersObnorelPublic.Controls.GetCheckBoxValue(cbox_isBrand)
            '//
            gScheme.brandId = Request.Form(dd_brandId.UniqueID)
            gScheme.setupTemplate = Request.Form(dd_setupTemplate.UniqueID)
            '//
        End If
        '//
        If gScheme.GUID = "" Then alerts.Add(pa_emptySchemeGUID)
        If gScheme.phoneId = "" Then alerts.Add(pa_emptyPhoneID)
        If gScheme.Description = "" Then alerts.Add(pa_emptyDescription)
        '//
        If Queries2.Common.ExistingValue(gScheme.GUID, AutoprovConsts.dbTables.SCHEME, "phoneId", gScheme.phoneId, GetType(String)) Then alerts.Add(pa_existingPhoneId)
        If Queries2.Common.ExistingValue(gScheme.GUID, AutoprovConsts.dbTables.SCHEME, "Description", gScheme.Description, GetType(String)) Then alerts.Add(pa_existingDescription)
        '//
        Dim reloadChanged As Boolean = False
        Dim reloadProfiles As Boolean = False
        If alerts.Count = 0 Then
            ' Reload results are kept only to word the success dialog. A failed save adds
            ' pt_savedNOK, which routes to the error dialog.
            If Queries2.Schemes.Save(gScheme) Then
                reloadChanged = HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(AutoprovSharedLibs.Enums.Services.ServiceType.GetVoIPPhonePollJson)
                reloadProfiles = HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(AutoprovSharedLibs.Enums.Services.ServiceType.PhoneSchemeList)
                '//
                Dim urlGetSchemeList As String = HelpersAutoprov.Services.BuildServiceURL(pLicense.autoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.PhoneSchemeList, "", "", "")
                Dim urlGetVoIPPhonePollJSon As String = HelpersAutoprov.Services.BuildServiceURL(pLicense.autoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.GetVoIPPhonePollJson, "", "", "")
                '//
                HTTP.ReadFromURL(Nothing, urlGetSchemeList, 3)
                HTTP.ReadFromURL(Nothing, urlGetVoIPPhonePollJSon, 3)
                '//
                If vars.agent.AgentType = HelpersObnorelPublic.Enums.AgentType.Agent AndAlso vars.agent.Schemes.Contains(gScheme.GUID) = False Then
                    vars.agent.Schemes.Add(gScheme.GUID)
                    '//
                    Queries2.Agents.UpdateSchemes(vars.agent.GUID, Common.ArrayToString(vars.agent.Schemes, ";"))
                End If
                '//
            Else
                alerts.Add(pt_savedNOK)
            End If
            '//
        End If
        '//
        If alerts.Count = 0 Then
            Dim dialGrid As New System.Collections.ArrayList
            dialGrid.Add(pt_savedOK)
            ' When a reload fails, the dialog shows the service URL so it can be called by hand.
            dialGrid.Add(IIf(reloadChanged, "Poll data realoaded successfully", "Poll data NOT realoaded, please try it manually:<br>" & HelpersAutoprov.Services.BuildServiceURL(pLicense.autoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.GetVoIPPhonePollJson, "", "", "")))
            dialGrid.Add(IIf(reloadProfiles, "Profiles realoaded successfully", "Profiles NOT realoaded, please try it manually:<br>" & HelpersAutoprov.Services.BuildServiceURL(pLicense.autoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.PhoneSchemeList, "", "", "")))
            ' Both reload flags together choose the last two dialog arguments.
            Notification.DialogBox.ShowDialogBox(Common.ArrayToString(dialGrid, "<br>"), reloadChanged And reloadProfiles, IIf(reloadChanged And reloadProfiles, 5, 0))
            '//
            Dim hid_update As HiddenField = Master.FindControl("hid_update")
            hid_update.Value = "1"
            '//
        Else
            ' All collected messages are shown together, separated by <br>.
            Notification.DialogBox.ShowDialogBox(Common.ArrayToString(alerts, "<br>"), False, 0)
        End If
        '//
    End Sub
#End Region


End Class
