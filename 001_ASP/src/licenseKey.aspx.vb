Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class editor_licensing_licenseKey
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Agent session state, read once in InitPage and written back to the session in Page_Unload so
    ''' changes made during the request persist.
    ''' </summary>
    Protected vars As SessionVars

    ''' <summary>
    ''' Guards InitPage so its setup runs at most once per page instance, even if it is called
    ''' again.
    ''' </summary>
    Private pageInitialized As Boolean = False
    ''' <summary>
    ''' Application-wide license object: its customerGUID feeds the super-admin check and its
    ''' TrialDays seeds key generation.
    ''' </summary>
    Private _license As HelpersAutoprov.XLicense.Lic
    ''' <summary>
    ''' Localized success text (resource index 11), shown after SetLicenseNewValues succeeds.
    ''' </summary>
    Private _t_saved As String
    ''' <summary>
    ''' Localized warning text (resource index 21), shown when the posted license date is rejected.
    ''' </summary>
    Private _a_licenseDate As String
    ''' <summary>
    ''' Only when True does Page_Load fill the form on first load; otherwise the page controls are
    ''' cleared.
    ''' </summary>
    Private _IsWwwMyProvisioningSuperAdmin As Boolean = False

    ''' <summary>
    ''' Called from Page_Init, so labels and the client script are in place before Load; it reads
    ''' the session, then resolves the license and admin flag, then loads texts and script.
    ''' </summary>
    Private Sub InitPage()
        If Not pageInitialized Then
            pageInitialized = True
            Try
                ' A failed cast is swallowed and leaves vars Nothing, which the next check turns
                ' into a redirect.
                vars = CType(Session("SessionVariables"), SessionVars)
            Catch
            End Try
            ' A missing session object or an agent with an empty GUID sends the request to the
            ' error page.
            If vars Is Nothing OrElse vars.agent.GUID = "" Then
                Response.Redirect("../../editor/builder/error.aspx")
            End If

            _license = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
            ' Uses both _license and vars.agent, so it must come after the session check above.
            _IsWwwMyProvisioningSuperAdmin = HelpersAutoprov.Common.IsMelvaRexSuperAdmin(_license.customerGUID, vars.agent.AgentType)

            Dim tableJug As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.JugglerLicensingRecords)
            Dim tableLog As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.JugglerLicensingLogs)

            ' LoadLabels reads vars.Language, so it depends on vars being set above.
            LoadLabels()
            LoadJS()
        End If

    End Sub
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitPage()
    End Sub
    ''' <summary>
    ''' Ajax settings are registered on every request, postbacks included, while the form is filled
    ''' only on the first request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadAjax()
        If Not IsPostBack Then
            hid_GUID.Value = Request.QueryString("guid")

            ' Or evaluates both sides; an empty guid or a non-super-admin agent clears the page
            ' controls instead of loading the record.
            If hid_GUID.Value = "" Or Not _IsWwwMyProvisioningSuperAdmin Then
                HelpersObnorelPublic.PageRights.ClearPageControls("")
            Else
                ' LoadObjects configures the controls before LoadValues fills them.
                LoadObjects()
                LoadValues()
            End If
        End If
    End Sub
    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
        If Not vars Is Nothing Then Session("SessionVariables") = vars
    End Sub

#Region "LoadData"

    ''' <summary>
    ''' Registers a header script: a helper that finds the hosting RadWindow either on the window or
    ''' on its frame element, and a ready handler that sizes the customer and invoice fields and
    ''' sets arguments on that host window.
    ''' </summary>
    Private Sub LoadJS()
        Dim sb As New System.Text.StringBuilder
        Dim stabs As String = Environment.NewLine

        sb.Append(stabs & "    function GetRadWindow() { ")
        sb.Append(stabs & "        var oWindow = null;")
        sb.Append(stabs & "        if (window.radWindow)")
        sb.Append(stabs & "            oWindow = window.radWindow;")
        sb.Append(stabs & "        else if (window.frameElement.radWindow)")
        sb.Append(stabs & "            oWindow = window.frameElement.radWindow;")
        sb.Append(stabs & "        return oWindow;")
        sb.Append(stabs & "    }")

        sb.Append(stabs & "$(document).ready(function(){")
        ' Both fields get the wider width plus 4 pixels; for example, widths 120 and 150 give both
        ' fields 154.
        sb.AppendFormat(stabs & "  var inMaxWidth = Math.max($('#{0}').width(), $('#{1}').width());", val_customerNumber.ClientID, val_invoiceNumber.ClientID)
        sb.AppendFormat(stabs & "  $('#{0}').width(inMaxWidth+4);", val_customerNumber.ClientID)
        sb.AppendFormat(stabs & "  $('#{0}').width(inMaxWidth+4);", val_invoiceNumber.ClientID)
        sb.Append(stabs & "    var oWin = GetRadWindow();")
        sb.Append(stabs & "    oWin.arguments = 'a=1&b=2';")
        sb.Append(stabs & "});")
        HelpersObnorelPublic.Scripts.RegisterBlockHeader(sb.ToString, "editor_builder_licensing_licenseKey")
    End Sub

    ''' <summary>
    ''' Strings are looked up by page name, an empty section name, and either a numeric index or the
    ''' control itself.
    ''' </summary>
    Private Sub LoadLabels()
        Dim resourceManager As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
        Dim pageName As String = "editor_builder_licensing_licenseKey"
        Dim sectionName As String = ""
        Dim strTitle As String = HelpersObnorelPublic.Resources.GetString(resourceManager, pageName, sectionName, 1, False)
        HelpersObnorelPublic.Resources.GetControlString(resourceManager, pageName, sectionName, False, btn_save)

        HelpersObnorelPublic.Resources.GetControlString(resourceManager, pageName, sectionName, True, lbl_customerNumber)
        HelpersObnorelPublic.Resources.GetControlString(resourceManager, pageName, sectionName, True, lbl_invoiceNumber)
        HelpersObnorelPublic.Resources.GetControlString(resourceManager, pageName, sectionName, True, lbl_licenseKey)
        HelpersObnorelPublic.Resources.GetControlString(resourceManager, pageName, sectionName, True, lbl_licenseDate)
        HelpersObnorelPublic.Resources.GetControlString(resourceManager, pageName, sectionName, True, lbl_licenseCounter)
        HelpersObnorelPublic.Resources.GetControlString(resourceManager, pageName, sectionName, True, lbl_params)

        _t_saved = HelpersObnorelPublic.Resources.GetString(resourceManager, pageName, sectionName, 11, True)
        _a_licenseDate = HelpersObnorelPublic.Resources.GetString(resourceManager, pageName, sectionName, 21, True)
    End Sub
    ''' <summary>
    ''' Takes the Ajax manager and loading panels from the master page, so a click on
    ''' btn_generateCode redraws only the button (with the small panel) and val_licenseKey (with no
    ''' panel).
    ''' </summary>
    Private Sub LoadAjax()
        Dim rAjaxMgr As Telerik.Web.UI.RadAjaxManager = CType(Master.FindControl("rAjaxManager"), Telerik.Web.UI.RadAjaxManager)
        Dim rAjaxLoadPanel As Telerik.Web.UI.RadAjaxLoadingPanel = CType(Master.FindControl("rAjaxLoadPanel"), Telerik.Web.UI.RadAjaxLoadingPanel)
        Dim rAjaxLoadPanelSmall As Telerik.Web.UI.RadAjaxLoadingPanel = CType(Master.FindControl("rAjaxLoadPanelSmall"), Telerik.Web.UI.RadAjaxLoadingPanel)

        rAjaxMgr.AjaxSettings.AddAjaxSetting(btn_generateCode, btn_generateCode, rAjaxLoadPanelSmall)
        rAjaxMgr.AjaxSettings.AddAjaxSetting(btn_generateCode, val_licenseKey, Nothing)
    End Sub
    Private Sub LoadObjects()
        val_customerNumber.CssClass = "valInputSimul"
        val_invoiceNumber.CssClass = "valInputSimul"
        val_licenseKey.CssClass = "valInputSimul"

        ' The date box takes ten characters and gets a calendar input filter registered below.
        tbox_licenseDate.Columns = 10
        tbox_licenseDate.MaxLength = 10
        tbox_licenseCounter.Columns = 2
        tbox_licenseCounter.MaxLength = 3

        btn_generateCode.ImageUrl = Consts.URLs.Images.Icons.x16.unregister
        btn_save.ImageUrl = Consts.URLs.Images.Icons.x48.save
        ' The client check cancels the save postback while the counter box is empty, so
        ' btn_save_Click normally receives a value for CInt.
        btn_save.OnClientClick = String.Format("return ($('#{0}').val().length > 0)", tbox_licenseCounter.ClientID)

        Helpers.Scripts.RegisterInputFilterAJAX(tbox_licenseDate.ClientID, Helpers.Scripts.InputFilterType.Calendar)
        Helpers.Scripts.RegisterInputFilterAJAX(tbox_licenseCounter.ClientID, Helpers.Scripts.InputFilterType.Numbers)

        tbox_params.TextMode = TextBoxMode.MultiLine
        tbox_params.Rows = 12
        tbox_params.Columns = 50
    End Sub
    ''' <summary>
    ''' Hidden fields keep the brand and license date across postbacks, because
    ''' btn_generateCode_Click reads them instead of querying again.
    ''' </summary>
    Private Sub LoadValues()
        Dim drLicense As DataRow = Queries2.Licensing.GetLicenseKey(hid_GUID.Value)
        If Not drLicense Is Nothing Then
            hid_BrandID.Value = CStr(drLicense.Item("BrandID"))
            ' Stored in MySqlDate form so that btn_generateCode_Click can parse it back with
            ' StringToDate.
            hid_LicenseDate.Value = HelpersObnorelPublic.Common.MySqlDate(CDate(drLicense.Item("LicenseDate")), True)

            val_customerNumber.Text = CStr(drLicense.Item("CustomerNumber"))
            val_invoiceNumber.Text = CStr(drLicense.Item("InvoiceNumber"))
            ' The key is displayed formatted; btn_save_Click removes the formatting with
            ' GetClearCode before storing it.
            val_licenseKey.Text = AutoprovLibs.v1.JugglerLicenser.Formating.FormatCode(CStr(drLicense.Item("LicenseKey")))
            tbox_licenseDate.Text = HelpersObnorelPublic.Formatting.FormatDate(CDate(drLicense.Item("LicenseDate")), HelpersObnorelPublic.LanguageCodes.Deutsch, False, False, False, False)
            tbox_licenseCounter.Text = CStr(drLicense.Item("LicenseCounter"))
        End If

        ' Params are loaded even when no license row was found.
        Dim licenseParams As String = Queries2.Licensing.GetLicenseKeyParams(hid_GUID.Value)
        tbox_params.Text = licenseParams
    End Sub


#End Region

    ''' <summary>
    ''' Generates a new key and only displays it in val_licenseKey; nothing is stored until btn_save
    ''' is clicked.
    ''' </summary>
    Protected Sub btn_generateCode_Click(sender As Object, e As ImageClickEventArgs) Handles btn_generateCode.Click

        Dim lic As New AutoprovLibs.v1.KeysLicense(_license.Licensing.TrialDays, "0000000000000000", HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.JugglerLicensingRecords), HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.JugglerLicensingLogs), HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.MyProvisioningMerchants))


        'code generator
        Dim isDemo As Boolean = False
        ' hid_LicenseDate was filled on the first load; if it is empty or unparsable, the year
        ' check below takes over.
        Dim datLicense As Date = HelpersObnorelPublic.Common.StringToDate(hid_LicenseDate.Value)

        ' A brand of 100 or higher marks a demo key: "150" gives True, "42" gives False, and an
        ' empty or non-numeric value leaves False.
        If IsNumeric(hid_BrandID.Value) Then
            If hid_BrandID.Value >= 100 Then isDemo = True
        End If

        ' A parsed year of 1899 is treated as no date, and today's date is used instead.
        If datLicense.Year = 1899 Then
            datLicense = Today
        End If

        Dim code As String = lic.GenerateLicenseKey(isDemo, datLicense, False)
        code = AutoprovLibs.v1.JugglerLicenser.Formating.FormatCode(code)

        val_licenseKey.Text = code
    End Sub

    ''' <summary>
    ''' Saves the clear key, the counter, the factor derived from it and the date to the record,
    ''' then saves or removes the params.
    ''' </summary>
    Protected Sub btn_save_Click(sender As Object, e As ImageClickEventArgs) Handles btn_save.Click
        Dim code As String = AutoprovLibs.v1.JugglerLicenser.GetClearCode(val_licenseKey.Text)

        ' Values are read straight from Request.Form by UniqueID, meaning the raw posted text of
        ' each box.
        Dim counter As Integer = CInt(Request.Form(tbox_licenseCounter.UniqueID))
        ' The factor is not entered by the user; it is derived from the counter and stored
        ' alongside it.
        Dim factor As Double = AutoprovSharedLibs.Helpers.GetFactor(False, counter)
        Dim grade As Date = HelpersObnorelPublic.Common.StringToDate(Request.Form(tbox_licenseDate.UniqueID))
        Dim strParams As String = Request.Form(tbox_params.UniqueID)

        ' When the date is rejected, only the warning is shown; neither the record nor the params
        ' are written.
        If grade.Year = 1899 Then
            HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(_a_licenseDate, False, HelpersObnorelPublic.Notification.DialogBox.MessageStatus.Warning)
        Else
            'update License record on table jug_LicensingRecords
            If Queries2.Licensing.SetLicenseNewValues(hid_GUID.Value, code, counter, factor, grade) Then
                ' Reached only when SetLicenseNewValues returns True.
                HelpersObnorelPublic.Notification.DialogBox.ShowDialogBox(_t_saved, True, HelpersObnorelPublic.Notification.DialogBox.MessageStatus.Success)
                'update hid_update on master page
                CType(Master.FindControl("hid_update"), HiddenField).Value = "1"
            End If

            ' Params are handled whether or not the record update succeeded; an empty box deletes
            ' the stored params.
            If strParams = "" Then
                Queries2.Licensing.RemoveLicenseParams(hid_GUID.Value)
            Else
                Queries2.Licensing.SaveLicenseParams(hid_GUID.Value, strParams)
            End If
        End If
    End Sub
End Class
