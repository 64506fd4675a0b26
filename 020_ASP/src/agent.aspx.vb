Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports HelpersObnorelPublic
Imports HelpersObnorelTelerik
Imports AutoprovLibs.v2.Queries2

''' <summary>
''' Edits one agent record. Page_Init restores the session variables, loads the agent row named by
''' the "guid" query string and builds the rights checkbox table on every request. Page_Load fills
''' the controls on the first request only and registers client script on every request.
''' btn_Save_Click posts everything to Agents.Save.
''' </summary>
Public Class editor_system_agent
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Holds the GUID of the agent being edited. It is empty for a new agent until the first
    ''' successful save stores the generated GUID, so later saves update the same record.
    ''' </summary>
    Protected WithEvents hid_GUID As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Holds "1" while the password is shown in clear and any other value while it is masked.
    ''' btn_showPasswords_Click toggles it, and SetShowPasswordButton and LoadValues read it.
    ''' </summary>
    Protected WithEvents hid_showPasswords As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Holds the assigned scheme GUIDs joined by ";", for example "a;b". The client functions
    ''' setScheme and removeScheme keep it in step with list_assignedSchemes, and Save reads it back
    ''' from Request.Form.
    ''' </summary>
    Protected WithEvents hid_Schemes As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents lbl_Active As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cBox_Active As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lbl_agentType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmb_agentType As Global.Telerik.Web.UI.RadComboBox
    Protected WithEvents lbl_LoginName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_LoginName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_loginPsw As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_LoginPsw As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btn_showPasswords As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents lbl_Firstname As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Firstname As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_Lastname As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Lastname As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_Email As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Email As Global.System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Filled with dynamic checkbox rows by LoadRights during Page_Init on every request, not only
    ''' the first one.
    ''' </summary>
    Protected WithEvents tbl_Rights As Global.System.Web.UI.WebControls.Table
    Protected WithEvents lbl_availableSchemes As Global.System.Web.UI.WebControls.Label
    Protected WithEvents list_availableSchemes As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents lbl_assignedSchemes As Global.System.Web.UI.WebControls.Label
    Protected WithEvents list_assignedSchemes As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents tbl_Schemes As Global.System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents btn_Save As Global.System.Web.UI.WebControls.ImageButton
    ''' <summary>
    ''' These two overlays are positioned over tbl_Rights and tbl_Schemes by the client function
    ''' enableRights, which shows them to dim both areas when a super-admin type is selected.
    ''' </summary>
    Protected WithEvents div_overlayRights As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_overlaySchemes As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Read from Session in Page_Init and written back in Page_Unload, so changes made during the
    ''' request persist.
    ''' </summary>
    Protected vars As SessionVars
    Private _rAjaxManager As Telerik.Web.UI.RadAjaxManager
    Private _rAjaxLoadPanel As Telerik.Web.UI.RadAjaxLoadingPanel


    ''' <summary>
    ''' Set in Page_Init from the AgentsEdit right. It decides whether the Save button is enabled
    ''' and whether Save does anything.
    ''' </summary>
    Private _rightEdit As Boolean
    ''' <summary>
    ''' Each right checkbox gets this prefix plus the right's numeric value as its ID. Save rebuilds
    ''' the posted field names from the same prefix, so the two must stay identical.
    ''' </summary>
    Private Const _prefix_tBox_Right As String = "tBoxRight_"

    ''' <summary>
    ''' Stays Nothing when no guid is in the query string, and the page then behaves as a new-agent
    ''' form.
    ''' </summary>
    Private _agentRow As DataRow = Nothing
    Private _t_rights As String
    Private _t_rightsShow As String
    Private _t_rightsEdit As String
    Private _t_showPasswords As String
    Private _t_hidePasswords As String
    Private pt_saving As String
    Private pt_savedOK As String
    Private pt_savedNOK As String

    ''' <summary>
    ''' Localized message shown by Save when the login name is already in use.
    ''' </summary>
    Private _a_usedLoginName As String

    Private _dtRights As DataTable = Nothing
    ''' <summary>
    ''' Collects the UniqueID of every right checkbox that addRightRow creates.
    ''' </summary>
    Private _arr_right_checkboxes_ids As New ArrayList

    Protected ReadOnly Property Profile As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Runs in Init so the dynamic right checkboxes exist with the same IDs on every request,
    ''' before posted data is processed.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Try
            ' Any failure reading or casting the session value is swallowed, leaving vars as
            ' Nothing so the redirect below handles it.
            vars = CType(Session("SessionVariables"), SessionVars)
        Catch
        End Try
        If vars Is Nothing OrElse vars.agent.GUID = "" Then
            ' Sent when there is no session object or its agent has an empty GUID.
            Response.Redirect("../../editor/builder/error.aspx")
        End If

        PageRights.HasPageRights(vars.agent, Rights.AgentsShow, Rights.AgentsEdit, "You are not allowed to see this page!")
        ' Cached once per request; LoadObjects and Save both depend on it.
        _rightEdit = PageRights.HasRight(vars.agent, Rights.AgentsEdit)

        'GET AGENT 
        If Request.QueryString("guid") > "" Then
            ' The comparison with "" above holds only for a non-empty value. A missing parameter
            ' is Nothing, which VB compares as an empty string, so _agentRow then stays Nothing.
            _agentRow = Agents.GetAgent(Request.QueryString("guid"))
        End If

        ' Must run before LoadRights, because addRightRowHeader writes the column titles that
        ' LoadLabels fills in.
        LoadLabels()

        LoadRights()

    End Sub

    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
        If Not vars Is Nothing Then
            ' Stores the possibly changed session object again at the end of every request.
            Session("SessionVariables") = vars
        End If
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Ajax settings are not kept between requests, so they are added on every load, postbacks
        ' included.
        LoadAjax()
        If Not IsPostBack Then
            ' The GUID must be set before LoadObjects, which uses it to decide whether the
            ' show-passwords button is visible.
            hid_GUID.Value = Request.QueryString("guid")
            LoadObjects()
            ' LoadObjects must come first, because LoadValues looks up items in the combo box and
            ' the available-schemes list that LoadObjects fills.
            LoadValues()
        End If
        ' Registered on every request, including postbacks, so the client functions are always
        ' present.
        LoadJS()

    End Sub

    ''' <summary>
    ''' Builds the page's client script with the ClientIDs of the server controls substituted in.
    ''' The combo box's change handler drives the overlays, the list boxes' double-click handlers
    ''' move schemes and keep hid_Schemes updated, and the Save button shows a loading message when
    ''' clicked.
    ''' </summary>
    Private Sub LoadJS()
        Dim sb As New StringBuilder
        With sb
            Dim crlf As String = Environment.NewLine
            .Append(crlf & "function cmb_agentType_clientIndexChanged(sender, eventArgs){")
            ' An item value below AdminAgency counts as super admin, the same threshold the server
            ' code uses with CInt(AgentType) < AdminAgency.
            .AppendFormat(crlf & "  var isSuperAdmin = (eventArgs.get_item().get_value() < {0}) ? true : false;", CInt(HelpersObnorelPublic.Enums.AgentType.AdminAgency))
            .Append(crlf & "        enableRights(isSuperAdmin);")
            .Append(crlf & "}")

            ' Sizes each overlay to exactly cover its table, then shows both overlays for a super
            ' admin and hides them otherwise.
            .Append(crlf & "function enableRights(isSuperAdmin){")
            .AppendFormat(crlf & "  var $objRights = $('#{0}');", tbl_Rights.ClientID)
            .AppendFormat(crlf & "  var $objSchemes = $('#{0}');", tbl_Schemes.ClientID)
            .AppendFormat(crlf & "  var $overlayRights = $('#{0}');", div_overlayRights.ClientID)
            .AppendFormat(crlf & "  var $overlaySchemes = $('#{0}');", div_overlaySchemes.ClientID)
            .Append(crlf & "        var posRights = $objRights.position();")
            .Append(crlf & "        var posSchemes = $objSchemes.position();")

            .Append(crlf & "        $overlayRights.css({")
            .Append(crlf & "            position:'absolute',")
            .Append(crlf & "            top:posRights.top,")
            .Append(crlf & "            left:posRights.left,")
            .Append(crlf & "            width:$objRights.width(),")
            .Append(crlf & "            height:$objRights.height(),")
            .Append(crlf & "            background:'white',")
            .Append(crlf & "            opacity:0.6")
            .Append(crlf & "        });")

            .Append(crlf & "        $overlaySchemes.css({")
            .Append(crlf & "            position:'absolute',")
            .Append(crlf & "            top:posSchemes.top,")
            .Append(crlf & "            left:posSchemes.left,")
            .Append(crlf & "            width:$objSchemes.width(),")
            .Append(crlf & "            height:$objSchemes.height(),")
            .Append(crlf & "            background:'white',")
            .Append(crlf & "            opacity:0.6")
            .Append(crlf & "        });")

            .Append(crlf & "    if (isSuperAdmin) {")
            .Append(crlf & "        $overlayRights.show()")
            .Append(crlf & "        $overlaySchemes.show()")
            .Append(crlf & "    } else {")
            .Append(crlf & "        $overlayRights.hide()")
            .Append(crlf & "    $overlaySchemes.hide()")
            .Append(crlf & "    }")

            .Append(crlf & "}")


            ' Takes the selected entry of the available list and hands it to setScheme. It does
            ' nothing when nothing is selected.
            .Append(crlf & "function addScheme(){")
            .AppendFormat(crlf & "  var source = $('#{0}')[0];", list_availableSchemes.ClientID)
            .Append(crlf & "   if (!source || source.selectedIndex == -1) return;")
            .Append(crlf & "   selItem = source[source.selectedIndex];")
            .Append(crlf & "   if (!selItem || selItem==null) return;")
            .Append(crlf & "   setScheme(selItem);")

            .Append(crlf & "}")


            ' Deletes the selected assigned option, then removes its value from hid_Schemes. Every
            ' occurrence is removed, empty slots collapse, and outer separators are trimmed, so
            ' "a;b;c" minus "b" becomes "a;;c", then "a;c".
            .Append(crlf & "function removeScheme(){")

            .AppendFormat(crlf & "  var selObj = $('#{0}')[0];", list_assignedSchemes.ClientID)
            .Append(crlf & "        if (!selObj || selObj.selectedIndex == -1) return;")
            .Append(crlf & "        selValue = selObj[selObj.selectedIndex].value;")
            .Append(crlf & "        selObj.options[selObj.selectedIndex] = null;")

            .AppendFormat(crlf & "  var hid_Schemes = $('#{0}')[0];", hid_Schemes.ClientID)
            .Append(crlf & "        var schemes = hid_Schemes.value;")
            .Append(crlf & "        while (schemes.indexOf(selValue)>-1){")
            .Append(crlf & "            schemes = schemes.replace(selValue, '')")
            .Append(crlf & "        }")
            .Append(crlf & "        while (schemes.indexOf(';;')>-1){")
            .Append(crlf & "            schemes = schemes.replace(';;', ';')")
            .Append(crlf & "        }")
            .Append(crlf & "        hid_Schemes.value = removeStartEndChars(schemes);")
            .Append(crlf & "}")


            ' Adds the option to the assigned list unless its value is empty, is ";" or is already
            ' listed. The value is then appended to hid_Schemes, so an empty field becomes ";x"
            ' and is trimmed to "x".
            .Append(crlf & "function setScheme(selItem){")
            .AppendFormat(crlf & "  var target = $('#{0}')[0];", list_assignedSchemes.ClientID)

            .Append(crlf & "        var selValue = selItem.value;")
            .Append(crlf & "        if (selValue=='' || selValue==';' || hasScheme(target, selValue)) return;")
            .Append(crlf & "        target.options[target.length] = new Option(selItem.text, selValue);")

            .AppendFormat(crlf & "  var hid_Schemes = $('#{0}')[0];", hid_Schemes.ClientID)
            .Append(crlf & "        var schemes = hid_Schemes.value;")
            .Append(crlf & "        if (schemes.indexOf(selValue)<0){")
            .Append(crlf & "            schemes += ';';")
            .Append(crlf & "            schemes += selValue;")
            .Append(crlf & "            hid_Schemes.value = removeStartEndChars(schemes);")
            .Append(crlf & "        }")
            .Append(crlf & "}")


            ' Strips at most one ";" from the start and one from the end of the string.
            .Append(crlf & "function removeStartEndChars(str){")
            .Append(crlf & "   if (str.length>0 && str.substr(0, 1)==';') str = str.substr(1, str.length-1);")
            .Append(crlf & "   if (str.length>0 && str.substr(str.length-1, 1)==';') str = str.substr(0, str.length-1);")
            .Append(crlf & "   return str;")
            .Append(crlf & "}")


            ' Returns true on a match. When nothing matches it returns undefined, which the caller
            ' treats as false.
            .Append(crlf & "function hasScheme(selObj, selValue){")
            .Append(crlf & "   for (var i=0; i<selObj.length; i++){")
            .Append(crlf & "       if (selObj[i].value == selValue) return true;")
            .Append(crlf & "   }")
            .Append(crlf & "}")

            .Append(crlf & "$(function(){")
            .AppendFormat(crlf & "  $('#{0}').click(function(){{", btn_Save.ClientID)
            ' pt_saving is already filled at this point, because LoadLabels runs in Page_Init
            ' before Page_Load calls LoadJS.
            .AppendFormat(crlf & "      akLoadingShow('{0}');", pt_saving)
            .Append(crlf & "        });")
            .Append(crlf & "});")

            Scripts.RegisterBlockHeader(.ToString, "")
        End With

    End Sub

    ''' <summary>
    ''' Takes localized texts from the resource manager for the session language. The numbered
    ''' entries under the "editor_builder_system_agent" key become the rights table titles, the
    ''' password tooltips and the duplicate-login message.
    ''' </summary>
    Private Sub LoadLabels()
        Dim rm = Resources.GetResourceManager(vars.Language)
        Dim crp As String = "editor_builder_system_agent"
        Dim subKey As String = ""

        Resources.GetGeneralString(rm, Resources.GeneralStrings.Save, Resources.GetString(rm, crp, subKey, 1, False), False, btn_Save)
        pt_saving = Resources.GetGeneralString(rm, Resources.GeneralStrings.saving, "", False)
        pt_savedOK = Resources.GetGeneralString(rm, Resources.GeneralStrings.saved_record_ok, "", False)
        pt_savedNOK = Resources.GetGeneralString(rm, Resources.GeneralStrings.saved_record_nok, "", False)

        Resources.GetControlString(rm, crp, subKey, True, lbl_Active)
        Resources.GetControlString(rm, crp, subKey, True, lbl_agentType)
        Resources.GetControlString(rm, crp, subKey, True, lbl_LoginName)
        Resources.GetControlString(rm, crp, subKey, True, lbl_loginPsw)
        Resources.GetControlString(rm, crp, subKey, True, lbl_Firstname)
        Resources.GetControlString(rm, crp, subKey, True, lbl_Lastname)
        Resources.GetControlString(rm, crp, subKey, True, lbl_Email)
        Resources.GetControlString(rm, crp, subKey, True, lbl_availableSchemes)
        Resources.GetControlString(rm, crp, subKey, True, lbl_assignedSchemes)

        _t_rights = Resources.GetString(rm, crp, subKey, 13, False)
        _t_rightsShow = Resources.GetString(rm, crp, subKey, 14, False)
        _t_rightsEdit = Resources.GetString(rm, crp, subKey, 15, False)
        _t_showPasswords = Resources.GetString(rm, crp, subKey, 16, False)
        _t_hidePasswords = Resources.GetString(rm, crp, subKey, 17, False)

        _a_usedLoginName = Resources.GetString(rm, crp, subKey, 21, False)

    End Sub

    ''' <summary>
    ''' Gets the ajax manager and loading panel from the master page, which must contain both
    ''' controls. Clicking btn_showPasswords then refreshes only itself, the hidden flag and the
    ''' password box, instead of the whole page.
    ''' </summary>
    Private Sub LoadAjax()
        _rAjaxManager = DirectCast(Master.FindControl("rAjaxManager"), Telerik.Web.UI.RadAjaxManager)
        _rAjaxLoadPanel = DirectCast(Master.FindControl("rAjaxLoadPanel"), Telerik.Web.UI.RadAjaxLoadingPanel)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_showPasswords, btn_showPasswords, Nothing)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_showPasswords, hid_showPasswords, Nothing)
        _rAjaxManager.AjaxSettings.AddAjaxSetting(btn_showPasswords, tBox_LoginPsw, Nothing)

    End Sub


    Private Sub LoadObjects()
        'SAVE BUTTON
        If _rightEdit Then
            btn_Save.ImageUrl = Consts.URLs.Images.Icons.x48.save
        Else
            ' A user without the edit right sees the alternate save icon and a disabled button.
            btn_Save.ImageUrl = Consts.URLs.Images.Icons.x48.save_
            btn_Save.Enabled = False
        End If

        ' Shown only when the logged-in agent's type is below AdminAgency and an existing agent is
        ' being edited.
        btn_showPasswords.Visible = CInt(vars.agent.AgentType) < CInt(HelpersObnorelPublic.Enums.AgentType.AdminAgency) And hid_GUID.Value > ""
        btn_showPasswords.ImageAlign = ImageAlign.AbsMiddle
        ' Sets the icon and tooltip from the current hidden flag, which is empty on the first
        ' load, so the show variant appears.
        SetShowPasswordButton()

        'agent
        tBox_LoginName.Columns = 16
        tBox_LoginPsw.Columns = 16
        tBox_Firstname.Columns = 16
        tBox_Lastname.Columns = 16
        tBox_Email.Columns = 24

        'schemes
        Dim isCorrente As Boolean
        With cmb_agentType
            .Skin = "Default"
            ' The combo box is bound from the AgentType enum, with name as text and numeric value
            ' as value. Guest and Offline are then removed so they cannot be chosen.
            .DataSource = Converts.EnumToDataTable(GetType(HelpersObnorelPublic.Enums.AgentType), False)
            .DataTextField = "name"
            .DataValueField = "value"
            .DataBind()
            .OnClientSelectedIndexChanged = "cmb_agentType_clientIndexChanged"
            .Items.Remove(cmb_agentType.FindItemByValue(HelpersObnorelPublic.Enums.AgentType.Guest))
            .Items.Remove(cmb_agentType.FindItemByValue(HelpersObnorelPublic.Enums.AgentType.Offline))
        End With
        ' The password box is masked for a logged-in agent at or above AdminAgency.
        If CInt(vars.agent.AgentType) >= CInt(HelpersObnorelPublic.Enums.AgentType.AdminAgency) Then
            tBox_LoginPsw.TextMode = TextBoxMode.Password
        End If

        With list_availableSchemes
            .SelectionMode = ListSelectionMode.Single
            .Rows = 8
            .Width = Unit.Pixel(200)
            .Attributes.Add("ondblclick", "addScheme()")
            ' True for any logged-in agent type other than AdminAgency. It is passed with the
            ' logged-in agent's own schemes to select which schemes are listed.
            isCorrente = vars.agent.AgentType <> HelpersObnorelPublic.Enums.AgentType.AdminAgency
            For Each dw As DataRow In Schemes.getSchemesList(isCorrente, vars.agent.Schemes).Rows
                ' The scheme GUID is the item value, which is the token that hid_Schemes and the
                ' client functions store.
                .Items.Add(New ListItem(dw("Description"), dw("GUID")))
            Next
        End With
        With list_assignedSchemes
            .SelectionMode = ListSelectionMode.Single
            .Rows = 8
            .Width = Unit.Pixel(200)
            .Attributes.Add("ondblclick", "removeScheme()")
        End With

    End Sub


    ''' <summary>
    ''' The icon and tooltip describe the next action: while the password is shown ("1"), the button
    ''' offers to hide it.
    ''' </summary>
    Private Sub SetShowPasswordButton()
        btn_showPasswords.ImageUrl = CStr(IIf(hid_showPasswords.Value = "1", Consts.URLs.Images.Icons.x24.passwordFalse, Consts.URLs.Images.Icons.x24.passwordTrue))
        btn_showPasswords.ToolTip = CStr(IIf(hid_showPasswords.Value = "1", _t_hidePasswords, _t_showPasswords))
    End Sub


    Protected Sub btn_showPasswords_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btn_showPasswords.Click
        ' A logged-in agent at or above AdminAgency gets no change at all here.
        If CInt(vars.agent.AgentType) >= CInt(HelpersObnorelPublic.Enums.AgentType.AdminAgency) Then
            'cannot show password if agent is admin

        Else
            ' Flips the flag between "1" and "0". When revealing, the stored password is fetched
            ' by the GUID in hid_GUID and shown as plain text.
            hid_showPasswords.Value = CStr(IIf(hid_showPasswords.Value = "1", "0", "1"))
            If hid_showPasswords.Value = "1" Then
                tBox_LoginPsw.TextMode = TextBoxMode.SingleLine
                tBox_LoginPsw.Text = Agents.GetLoginPsw(hid_GUID.Value)
            Else
                tBox_LoginPsw.TextMode = TextBoxMode.Password
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fills the form. A new agent defaults to AdminAgency and has no SuperAdmin option. An
    ''' existing row sets the type from its IsSuperAdmin flag and copies its fields, schemes and
    ''' save restrictions. Finally the overlay state is registered for the page's client-side ready
    ''' event.
    ''' </summary>
    Private Sub LoadValues()
        Dim selAgentType As HelpersObnorelPublic.Enums.AgentType = HelpersObnorelPublic.Enums.AgentType.AdminAgency
        Dim loginPsw As String = ""
        Dim rItem As Telerik.Web.UI.RadComboBoxItem


        rItem = cmb_agentType.FindItemByValue(HelpersObnorelPublic.Enums.AgentType.SuperAdmin)
        If _agentRow Is Nothing Then
            'new agent
            If Not rItem Is Nothing Then
                cmb_agentType.Items.Remove(rItem)
            End If
            RadComboBox.SetSelectedItemList(cmb_agentType, CInt(selAgentType))
        Else
            'edit/copy 
            selAgentType = CType(IIf(CBool(_agentRow("IsSuperAdmin")) = False, HelpersObnorelPublic.Enums.AgentType.AdminAgency, HelpersObnorelPublic.Enums.AgentType.SuperAdmin), HelpersObnorelPublic.Enums.AgentType)
            loginPsw = CStr(_agentRow("LoginPsw"))

            ' A logged-in agent at or above AdminAgency never gets the SuperAdmin option.
            If vars.agent.AgentType >= CInt(HelpersObnorelPublic.Enums.AgentType.AdminAgency) AndAlso Not rItem Is Nothing Then
                'third level user cannot see SuperAdmin
                cmb_agentType.Items.Remove(rItem)
            End If

            cBox_Active.Enabled = Not (selAgentType = HelpersObnorelPublic.Enums.AgentType.Guest)
            cmb_agentType.Enabled = Not (selAgentType = HelpersObnorelPublic.Enums.AgentType.Guest)
            RadComboBox.SetSelectedItemList(cmb_agentType, selAgentType)
            cBox_Active.Checked = CBool(_agentRow("Active"))
            tBox_LoginName.Text = CStr(_agentRow("LoginName"))
            If CInt(vars.agent.AgentType) < CInt(HelpersObnorelPublic.Enums.AgentType.AdminAgency) Then
                tBox_LoginPsw.Text = loginPsw
                ' A TextBox in Password mode does not render its Text, so the value attribute is
                ' set too, to keep the stored password in the field for agents below AdminAgency.
                tBox_LoginPsw.Attributes("value") = loginPsw
            End If
            tBox_Firstname.Text = CStr(_agentRow("Firstname"))
            tBox_Lastname.Text = CStr(_agentRow("Lastname"))
            tBox_Email.Text = CStr(_agentRow("Email"))

            If selAgentType <> HelpersObnorelPublic.Enums.AgentType.Guest Then
                cBox_Active.Enabled = True
            End If

            ' The box stays masked unless the logged-in agent is below AdminAgency and the show
            ' flag is "1".
            If vars.agent.AgentType >= CInt(HelpersObnorelPublic.Enums.AgentType.AdminAgency) Or hid_showPasswords.Value <> "1" Then
                tBox_LoginPsw.TextMode = TextBoxMode.Password
            End If

            'schemes
            hid_Schemes.Value = CStr(_agentRow("Schemes"))
            ' The hidden field keeps the full stored string, but only GUIDs present in
            ' list_availableSchemes appear in the assigned list. Stored GUIDs missing from that
            ' list are still posted back unchanged on save.
            Dim arrSchemes As ArrayList = HelpersObnorelPublic.Common.StringToArrayList(CStr(_agentRow("Schemes")), ";", GetType(String))
            Dim schemeGUID As String
            Dim foundItem As ListItem
            For Each schemeGUID In arrSchemes
                foundItem = list_availableSchemes.Items.FindByValue(schemeGUID)
                If Not foundItem Is Nothing Then
                    list_assignedSchemes.Items.Add(New ListItem(foundItem.Text, foundItem.Value))
                End If
            Next


            ' Viewing a SuperAdmin as a non-SuperAdmin, or a Guest as a non-Guest, grays the save
            ' icon and makes the client click return false. Save repeats the SuperAdmin check on
            ' the server.
            If (selAgentType = HelpersObnorelPublic.Enums.AgentType.SuperAdmin And vars.agent.AgentType <> HelpersObnorelPublic.Enums.AgentType.SuperAdmin _
                Or selAgentType = HelpersObnorelPublic.Enums.AgentType.Guest And vars.agent.AgentType <> HelpersObnorelPublic.Enums.AgentType.Guest) Then
                btn_Save.ImageUrl = Consts.URLs.Images.Icons.x48.save_
                btn_Save.OnClientClick = "return false"
            End If

        End If
        ' Emits enableRights(true) or enableRights(false). The lowercased Boolean text is a valid
        ' JavaScript literal, so the overlays match the selected type once the page is ready.
        Dim js As String = String.Format("$(function(){{ enableRights({0}) }});", (selAgentType < HelpersObnorelPublic.Enums.AgentType.AdminAgency).ToString.ToLower)
        Scripts.RegisterBlockHeader(js, "")

    End Sub

    Protected Sub btn_Save_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btn_Save.Click
        Save()
    End Sub

    ''' <summary>
    ''' Returns False without any message when the user lacks the edit right or the super-admin
    ''' rules block the change. A message is shown only for a duplicate login name or a failed save.
    ''' </summary>
    Private Function Save() As Boolean
        If Not _rightEdit Then
            Return False
        End If
        Dim agentGUID As String = hid_GUID.Value
        If agentGUID = "" Then
            ' A new agent gets a fresh 32-length GUID here, which is stored in hid_GUID after a
            ' successful save.
            agentGUID = HelpersObnorelPublic.Common.NewGUID(32)
        End If


        Dim isCorrente As Integer
        ' Despite the variable's name, this is the value read from the Active checkbox, and it
        ' goes to Agents.Save as the second argument.
        isCorrente = HelpersObnorelPublic.Controls.GetCheckBoxValue(cBox_Active)
        ' Requires the combo box to have a selected item, whose numeric text value is converted to
        ' the enum.
        Dim selAgentType As HelpersObnorelPublic.Enums.AgentType = CType(cmb_agentType.SelectedItem.Value, HelpersObnorelPublic.Enums.AgentType)
        Dim targetRow As DataRow = Agents.GetAgent(agentGUID)
        ' Blocks a non-SuperAdmin from saving an existing super-admin agent. It also blocks a
        ' logged-in agent at or above AdminAgency from choosing SuperAdmin.
        If (targetRow IsNot Nothing AndAlso CBool(targetRow("IsSuperAdmin")) AndAlso vars.agent.AgentType <> HelpersObnorelPublic.Enums.AgentType.SuperAdmin) _
            OrElse (selAgentType = HelpersObnorelPublic.Enums.AgentType.SuperAdmin AndAlso CInt(vars.agent.AgentType) >= CInt(HelpersObnorelPublic.Enums.AgentType.AdminAgency)) Then
            Return False
        End If
        Dim agentTypeInt As Integer
        Dim email As String
        Dim firstName As String
        Dim lastName As String
        ' Field values come straight from the posted form by UniqueID rather than from control
        ' properties.
        Dim loginName As String = Request.Form(tBox_LoginName.UniqueID)
        Dim loginPsw As String = Request.Form(tBox_LoginPsw.UniqueID)
        firstName = Request.Form(tBox_Firstname.UniqueID)
        lastName = Request.Form(tBox_Lastname.UniqueID)
        email = Request.Form(tBox_Email.UniqueID)
        Dim nameControl As String
        Dim rightsValue As String = ""
        Dim setLoginPsw As Boolean
        Dim setAllRights As Boolean
        Dim setAllSchemes As Boolean
        Dim schemesValue As String = Request.Form(hid_Schemes.UniqueID)

        ' The duplicate check receives this agent's GUID together with the login name, and a hit
        ' stops the save after the message.
        If Agents.IsUsedLoginName(agentGUID, loginName) Then
            'login name already exists
            Notification.DialogBox.ShowDialogBox(_a_usedLoginName, False, 0)
            Save = False
            Exit Function
        End If

        setAllSchemes = True
        setAllRights = True
        ' setLoginPsw is False whenever either the login name or the password was posted empty.
        setLoginPsw = (loginName > "" And loginPsw > "")

        'RIGHTS
        Dim listRights As New ArrayList
        ' Checkbox field names are the content placeholder's UniqueID, "$", the prefix and the
        ' numeric right, for example "<cph_01 UniqueID>$tBoxRight_5". Checked boxes post "on";
        ' unchecked boxes are not posted at all.
        nameControl = Master.FindControl("cph_01").UniqueID
        For Each rightType As Rights In [Enum].GetValues(GetType(Rights))
            If Request.Form(String.Format("{0}${1}{2}", nameControl, _prefix_tBox_Right, CStr(rightType))) = "on" Then
                listRights.Add(CInt(rightType))
            End If
        Next
        ' Checked rights 1 and 4, for example, give "1;4", and no checked rights give an empty
        ' list.
        rightsValue = HelpersObnorelPublic.Common.ArrayToString(listRights, ";")
        ' AdminAgency maps to 0 and any other selection maps to 1.
        agentTypeInt = CInt(IIf(selAgentType = HelpersObnorelPublic.Enums.AgentType.AdminAgency, 0, 1))

        If Agents.Save(agentGUID, isCorrente, agentTypeInt, rightsValue, setAllRights, schemesValue, setAllSchemes _
                     , loginName, loginPsw, setLoginPsw, firstName, lastName, email, 0, True) Then
            Notification.DialogBox.ShowDialogBox(pt_savedOK, True, 3)
            ' Sets the master page's hid_update flag to "1" after a successful save.
            DirectCast(Master.FindControl("hid_update"), HiddenField).Value = "1"
            If hid_GUID.Value = "" Then
                ' Keeps the generated GUID so a second save of the same new agent updates it
                ' instead of creating another record.
                hid_GUID.Value = agentGUID
            End If
        Else
            Notification.DialogBox.ShowDialogBox(pt_savedNOK, False, 0)
            Return False
        End If
        Save = True
    End Function


    ''' <summary>
    ''' Builds one table row per entry from the rights data, pairing each show right with its edit
    ''' right. Boxes are checked from the agent row's Rights list.
    ''' </summary>
    Private Sub LoadRights()
        addRightRowHeader()
        ' Split of an empty string yields one empty element, so for a new agent no right is found
        ' and every box starts unchecked.
        Dim arrRights As String() = Split("", ";")
        If Not _agentRow Is Nothing Then
            arrRights = Split(CStr(_agentRow("Rights")), ";")
        End If

        Dim s As New HelpersObnorelPublic.Structures.Agent
        s.AgentType = HelpersObnorelPublic.Enums.AgentType.SuperAdmin
        ' The rights data is requested with an agent structure set to SuperAdmin.
        Helpers.RightsTable.Agent = s

        _dtRights = Helpers.RightsTable.GetPbData(vars.Language, False)

        ' This cast relies on the Rights enum having Integer as its underlying type.
        Dim arrAgentRights As Integer() = DirectCast([Enum].GetValues(GetType(Rights)), Integer())
        Dim rightValue As Integer
        Dim hasRightShow As Boolean
        Dim hasRightEdit As Boolean
        Dim rightShow As Rights
        Dim rightEdit As Rights
        For Each rw As DataRow In _dtRights.Rows
            rightShow = 0
            rightEdit = 0
            rightValue = CInt(rw("right"))
            If Array.IndexOf(arrAgentRights, rightValue) > -1 Then
                ' Odd values are show rights, and value plus one is the matching edit right. For
                ' example, 5 gives show 5 and edit 6, and 6 gives the same pair, provided each
                ' value exists in the enum. Values not in the enum leave both at 0.
                If rightValue Mod 2 <> 0 Then
                    'show
                    rightShow = CType(rightValue, Rights)
                    If Array.IndexOf(arrAgentRights, rightValue + 1) > -1 Then
                        rightEdit = CType(rightValue + 1, Rights)
                    End If
                Else
                    'Edit 
                    If Array.IndexOf(arrAgentRights, rightValue - 1) > -1 Then
                        rightShow = CType(rightValue - 1, Rights)
                    End If
                    rightEdit = CType(rightValue, Rights)
                End If
            End If
            hasRightShow = Array.IndexOf(arrRights, CInt(rightShow).ToString) > -1
            ' The lookup compares the numeric text of each right against the stored string tokens.
            hasRightEdit = Array.IndexOf(arrRights, CInt(rightEdit).ToString) > -1

            ' A pair reached twice, once from its show row and once from its edit row, is rendered
            ' only once, because addRightRow skips IDs already in the table.
            addRightRow(CType(rw("label"), String), rightShow, rightEdit, hasRightShow, hasRightEdit)
        Next
    End Sub


    ''' <summary>
    ''' Adds the header row with three columns: the rights title, then Show and Edit, each centered
    ''' with a bottom border.
    ''' </summary>
    Private Sub addRightRowHeader()
        With tbl_Rights
            .CellPadding = 1
            .CellSpacing = 0
            .Style.Add("font-size", "80%")
        End With
        Dim tRow As New TableRow
        Dim tCell As New TableCell
        With tCell
            .Text = _t_rights
            .Style.Add("font-size", "125%")
            .Style.Add("border-bottom", "solid 1px silver")
        End With
        tRow.Cells.Add(tCell)
        tCell = New TableCell
        With tCell
            .Text = _t_rightsShow
            .Style.Add("padding", "2px")
            .Style.Add("border-bottom", "solid 1px silver")
            .HorizontalAlign = HorizontalAlign.Center
        End With
        tRow.Cells.Add(tCell)
        tCell = New TableCell
        With tCell
            .Text = _t_rightsEdit
            .Style.Add("padding", "2px")
            .Style.Add("border-bottom", "solid 1px silver")
            .HorizontalAlign = HorizontalAlign.Center
        End With
        tRow.Cells.Add(tCell)

        tbl_Rights.Rows.Add(tRow)
    End Sub

    ''' <summary>
    ''' Adds a bold heading row whose single cell spans all three columns.
    ''' </summary>
    Private Sub addRightRowGroup(ByVal Label As String)
        Dim tRow As New TableRow
        Dim tCell As New TableCell
        With tCell
            .ColumnSpan = 3
            .Text = Label
            .Style.Add("border-bottom", "solid 1px #ccc")
            .Style.Add("font-weight", "bold")
            .Style.Add("padding-top", "3px;")
        End With
        tRow.Cells.Add(tCell)

        tbl_Rights.Rows.Add(tRow)
    End Sub


    ''' <summary>
    ''' Adds a row with a label, a show checkbox and an edit checkbox, leaving a blank cell where a
    ''' right is NotSet. It exits early if a checkbox for either right already exists in the table.
    ''' </summary>
    Private Sub addRightRow(ByVal labelText As String, ByVal rightShow As Rights, ByVal rightEdit As Rights, ByVal hasRightShow As Boolean, ByVal hasRightEdit As Boolean)
        Dim tRow As TableRow
        Dim tCell As TableCell
        If rightShow > 0 AndAlso HasThisControl(tbl_Rights, _prefix_tBox_Right & CStr(rightShow)) Then Exit Sub
        If rightEdit > 0 AndAlso HasThisControl(tbl_Rights, _prefix_tBox_Right & CStr(rightEdit)) Then Exit Sub

        tRow = New TableRow

        tCell = New TableCell
        With tCell
            .Text = labelText
        End With
        tRow.Cells.Add(tCell)

        tCell = New TableCell
        If rightShow = Rights.NotSet Then
            tCell.Text = "&nbsp;"
        Else
            Dim chBox As New CheckBox
            tCell.Controls.Add(chBox)
            tCell.HorizontalAlign = HorizontalAlign.Center
            With chBox
                ' The checkbox ID ends in the numeric right value, matching the field names Save
                ' reconstructs.
                .ID = _prefix_tBox_Right & CStr(rightShow)
                .Checked = hasRightShow
                _arr_right_checkboxes_ids.Add(.UniqueID)
            End With
        End If
        tRow.Cells.Add(tCell)

        tCell = New TableCell
        If rightEdit = Rights.NotSet Then
            tCell.Text = "&nbsp;"
        Else
            Dim chBox As New CheckBox
            tCell.Controls.Add(chBox)
            tCell.HorizontalAlign = HorizontalAlign.Center
            With chBox
                .ID = _prefix_tBox_Right & CStr(rightEdit)
                .Checked = hasRightEdit
                _arr_right_checkboxes_ids.Add(.UniqueID)
            End With
        End If

        tRow.Cells.Add(tCell)

        tbl_Rights.Rows.Add(tRow)
    End Sub

    ''' <summary>
    ''' Searches depth-first for a control with the given ID, checking the control itself and then
    ''' all descendants. Or does not short-circuit, so the whole tree is visited even after a match.
    ''' </summary>
    Private Function HasThisControl(ByVal ctrl As Control, ByVal controlID As String) As Boolean
        Dim hasIt As Boolean = False

        If ctrl.ID = controlID Then
            Return True
        End If

        Dim strAppo As String
        For Each c As Control In ctrl.Controls
            If TypeOf c Is CheckBox Then
                strAppo = ""
            End If
            hasIt = hasIt Or HasThisControl(c, controlID)
        Next

        Return hasIt
    End Function
End Class
