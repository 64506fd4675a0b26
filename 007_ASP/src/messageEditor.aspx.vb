Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class editor_phone_params_messageEditor
	Inherits System.Web.UI.Page
	Implements System.Web.SessionState.IRequiresSessionState

	''' <summary>
	''' Session state holder, loaded in Page_Init and written back to the session in Page_Unload, so
	''' changes made during the request persist.
	''' </summary>
	Protected vars As SessionVars
	''' <summary>
	''' Set by HasSendRight in LoadObjects on the first load and again in btn_Next_Click on
	''' postback; it is not kept between requests.
	''' </summary>
	Private _rightEdit As Boolean = False
	Private _t_noRightsToSave As String
	Private _t_yes As String
	Private _t_no As String
	Private _t_posCenter As String
	Private _t_posTopLeft As String
	Private _t_posTopRight As String
	Private _t_posBottomLeft As String
	Private _t_posBottomRight As String


	''' <summary>
	''' The target level and the scheme, group and account GUIDs come from the query string on every
	''' request, postbacks included, so the send handler and the prefill query both see them.
	''' </summary>
	Private _messageLevel As AutoprovConsts.Intern.MessageLevel
	Private _schemeGUID As String
	Private _groupGUID As String
	Private _accountGUID As String


	Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
		vars = DirectCast(Session("SessionVariables"), SessionVars)

		' Without session variables or an agent GUID the page redirects to the error page;
		' LoadLabels needs vars.Language, so this check must come first.
		If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")
		With vars.agent

		End With

		LoadLabels()
	End Sub
	Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		' Page_Load runs before control events, so these fields are already set when
		' btn_Next_Click and HasSendRight read them.
		_messageLevel = Request.QueryString("level")
		_schemeGUID = Request.QueryString("sid")
		_groupGUID = Request.QueryString("gid")
		_accountGUID = Request.QueryString("aid")


		' Controls are filled only on the first request; on postback the browser keeps their
		' values.
		If Not IsPostBack Then
			LoadObjects()
			LoadValues()
			LoadEditor()
		End If

		HelpersObnorelTelerik.RadWindow.SetRadWindowScripts()

		Dim sb As New Text.StringBuilder
		sb.Append("body {overflow:hidden} body, table{font-size:90%}")
		HelpersObnorelPublic.Styles.RegisterStyleBlock(sb.ToString, "")
	End Sub
	Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
		If Not vars Is Nothing Then Session("SessionVariables") = vars
	End Sub

#Region "Events"
	''' <summary>
	''' Sends the edited message with its display settings, then closes the RadWindow that hosts the
	''' page.
	''' </summary>
	Protected Sub btn_Next_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btn_Next.Click
		' The disabled attribute set in LoadObjects only affects the browser, so the send right is
		' checked again here before anything is written.
		_rightEdit = HasSendRight()
		If Not _rightEdit Then Exit Sub

		Dim lic As HelpersAutoprov.XLicense.Lic = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)

		Dim html As String = rEditor.Content
		Dim dateTo As Date
		Dim width As Integer
		Dim height As Integer
		Dim modal As Integer
		Dim fadeInMS As Integer
		Dim formBorder As Integer
		Dim position As Integer
		Dim topMost As Integer

		' Non-numeric input falls back to the same defaults LoadValues shows when no earlier
		' message exists: width 300, height 200 and fade-in 250.
		width = IIf(IsNumeric(Me.Request.Form(tBox_Width.UniqueID)), Me.Request.Form(tBox_Width.UniqueID), 300)
		height = IIf(IsNumeric(Me.Request.Form(tBox_Height.UniqueID)), Me.Request.Form(tBox_Height.UniqueID), 200)
		' A checked HTML checkbox posts "on" and an unchecked one posts nothing, so these values
		' become 1 or 0.
		modal = IIf(Me.Request.Form(cBox_Modal.UniqueID) = "on", 1, 0)
		fadeInMS = IIf(IsNumeric(Me.Request.Form(tBox_FadeInMS.UniqueID)), Me.Request.Form(tBox_FadeInMS.UniqueID), 250)
		formBorder = IIf(Me.Request.Form(cBox_FormBorder.UniqueID) = "on", 1, 0)
		position = Me.Request.Form(dd_Position.UniqueID)
		topMost = IIf(Me.Request.Form(cBox_TopMost.UniqueID) = "on", 1, 0)

		Dim hrsDLimit As String = Me.Request.Form(tBox_MessageDateLimitHour.UniqueID)
		Dim minDLimit As String = Me.Request.Form(tBox_MessageDateLimitMinutes.UniqueID)

		dateTo = Today
		' With no date picked, the message expires after three poll intervals, using the larger of
		' the licence and scheme poll timers. For example, a licence timer of 60 and a scheme
		' timer of 120 give Now plus 360 seconds.
		If rDatePick_DateLimit.SelectedDate Is Nothing Then
			Dim pollTimer As Integer = Math.Max(lic.pollTimer, Queries2.Schemes.GetPollTimer(_schemeGUID))

			dateTo = Now.AddSeconds(pollTimer * 3)
		Else
			dateTo = CType(rDatePick_DateLimit.SelectedDate, Date)
			' A past date is raised to today. The time is added as hours and minutes onto the
			' picked date.
			dateTo = IIf(dateTo >= Today, dateTo, Today)
			' An empty or non-numeric hour becomes 23 and minutes become 59, so the limit defaults
			' to the end of the day. Values are then capped, e.g. hour "30" becomes 23, so "14"
			' with empty minutes gives 14:59.
			Dim hour As Integer = IIf(hrsDLimit > "" And IsNumeric(hrsDLimit), hrsDLimit, 23)
			Dim mins As Integer = IIf(minDLimit > "" And IsNumeric(minDLimit), minDLimit, 59)

			hour = Math.Min(hour, 23)
			mins = Math.Min(mins, 59)

			dateTo = dateTo.AddHours(hour)
			dateTo = dateTo.AddMinutes(mins)
		End If

		' Only on a successful send is the application data reloaded and the closing script
		' registered. On failure the window stays open.
		If Queries2.PollMessages.SendMessage(_schemeGUID, _groupGUID, _accountGUID, _messageLevel, dateTo, html, width, height, modal, fadeInMS, formBorder, position, topMost) Then
			HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(AutoprovSharedLibs.Enums.Services.ServiceType.WebGUI)

			Dim sb As New Text.StringBuilder

			sb.Append("var oWindow = null;")
			sb.Append("if (window.radWindow) oWindow = window.radWindow;")
			' The hosting window is found either on this window or on the frame element that
			' contains the page.
			sb.Append("else if (window.frameElement.radWindow) oWindow = window.frameElement.radWindow;")
			sb.Append("oWindow.close();")
			HelpersObnorelPublic.Scripts.RegStartupScript(sb.ToString, "")

		End If
	End Sub
#End Region

	''' <summary>
	''' Loads localized label texts and the message strings under this page's resource key. It
	''' depends on vars, so it runs in Page_Init only after the session check.
	''' </summary>
	Private Sub LoadLabels()
		Dim Control As String = "editor_builder_phone_params_messageEditor"
		Dim Related As String = ""
		Dim rm As System.Resources.ResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(Me.vars.Language)


		HelpersObnorelPublic.Resources.GetControlString(rm, Control, Related, True, lbl_Width)
		HelpersObnorelPublic.Resources.GetControlString(rm, Control, Related, True, lbl_Height)
		HelpersObnorelPublic.Resources.GetControlString(rm, Control, Related, True, lbl_Modal)
		HelpersObnorelPublic.Resources.GetControlString(rm, Control, Related, True, lbl_FadeInMS)
		HelpersObnorelPublic.Resources.GetControlString(rm, Control, Related, True, lbl_FormBorder)
		HelpersObnorelPublic.Resources.GetControlString(rm, Control, Related, True, lbl_Position)
		HelpersObnorelPublic.Resources.GetControlString(rm, Control, Related, True, lbl_TopMost)
		HelpersObnorelPublic.Resources.GetControlString(rm, Control, Related, True, lbl_MessageDateLimit)
		HelpersObnorelPublic.Resources.GetControlString(rm, Control, Related, False, btn_Next)

		_t_noRightsToSave = HelpersObnorelPublic.Resources.GetString(rm, Control, Related, 2, False)
		_t_yes = HelpersObnorelPublic.Resources.GetString(rm, Control, Related, 3, True)
		_t_no = HelpersObnorelPublic.Resources.GetString(rm, Control, Related, 4, True)
		_t_posCenter = HelpersObnorelPublic.Resources.GetString(rm, Control, Related, 5, True)
		_t_posTopLeft = HelpersObnorelPublic.Resources.GetString(rm, Control, Related, 6, True)
		_t_posTopRight = HelpersObnorelPublic.Resources.GetString(rm, Control, Related, 7, True)
		_t_posBottomLeft = HelpersObnorelPublic.Resources.GetString(rm, Control, Related, 8, True)
		_t_posBottomRight = HelpersObnorelPublic.Resources.GetString(rm, Control, Related, 9, True)
	End Sub
	Private Sub LoadObjects()
		With dd_Position
			.DataTextField = "name"
			.DataValueField = "value"
			' The position list is built from the MessagePosition enum, and the "name" and "value"
			' columns give the item text and value.
			.DataSource = HelpersObnorelPublic.Converts.EnumToDataTable(GetType(AutoprovConsts.Intern.MessagePosition), True)
			.DataBind()
		End With

		_rightEdit = HasSendRight()

		btn_Next.ImageUrl = Consts.URLs.Images.Icons.x32.sendMessage
		' Without the right, the button shows the alternate icon, is disabled in the browser and
		' explains why in its alternate text.
		If Not _rightEdit Then
			btn_Next.ImageUrl = Consts.URLs.Images.Icons.x32.sendMessage_
			btn_Next.Attributes.Add("disabled", "disabled")
			btn_Next.AlternateText = _t_noRightsToSave
		End If


		' These client checks clear an hour above 23 or minutes above 59. The send handler also
		' caps both values.
		tBox_MessageDateLimitHour.Attributes.Add("onchange", "if (this.value>'' && this.value>23) this.value='';")
		tBox_MessageDateLimitMinutes.Attributes.Add("onchange", "if (this.value>'' && this.value>59) this.value='';")


		With rDatePick_DateLimit
			.RegisterWithScriptManager = True
			.Width = Unit.Pixel(100)
			' The date is entered and shown as day.month.year.
			.DateInput.DateFormat = "dd.MM.yyyy"
			.DateInput.DisplayDateFormat = "dd.MM.yyyy"
		End With

		Dim sb As New Text.StringBuilder

		sb.Append(".RadPicker .RadInput .riTextBox {")
		sb.Append("    color: black;")
		sb.Append("    border: solid 1px gray;")
		sb.Append("    background: #eee;")
		sb.Append("    font: 13px tahoma, arial;")
		sb.Append("    padding:4px 2px;")
		sb.Append("    -webkit-border-radius: 4px;")
		sb.Append("    -moz-border-radius: 4px;")
		sb.Append("    border-radius: 4px;")
		sb.Append("}")

		HelpersObnorelPublic.Styles.RegisterStyleBlock(sb, "cssRadDatePicker")
	End Sub
	''' <summary>
	''' Each of the three message levels maps to its own send right. Any other level, or an
	''' unrecognised one, gets no right.
	''' </summary>
	Private Function HasSendRight() As Boolean
		Select Case _messageLevel
			Case AutoprovConsts.Intern.MessageLevel.EMessageLevel_SelectedScheme : Return HelpersObnorelPublic.PageRights.HasRight(vars.agent, AutoprovConsts.EditorRights.Scheme.Send_Poll_Messages)
			Case AutoprovConsts.Intern.MessageLevel.EMessageLevel_SelectedGroup : Return HelpersObnorelPublic.PageRights.HasRight(vars.agent, AutoprovConsts.EditorRights.Group.Send_Poll_Messages)
			Case AutoprovConsts.Intern.MessageLevel.EMessageLevel_SelectedAccount : Return HelpersObnorelPublic.PageRights.HasRight(vars.agent, AutoprovConsts.EditorRights.Account.Send_Poll_Messages)
		End Select
		Return False
	End Function
	Private Sub LoadEditor()
		With rEditor
			.Skin = "Default"
			.Width = Unit.Pixel(600)
			.Height = Unit.Pixel(340)

			.EditModes = Telerik.Web.UI.EditModes.All
			' The default modules and tools are cleared so that only the two tool groups added
			' here appear.
			.Modules.Clear()
			.Tools.Clear()
			.Tools.Add(Helpers.RadEditor.ToolGroupMain)
			.Tools.Add(Helpers.RadEditor.ToolGroupFormating)

			.EnableResize = False

			' With no content filters, the HTML is passed on as the editor holds it.
			.ContentFilters = Telerik.Web.UI.EditorFilters.None


		End With
	End Sub
	Private Sub LoadValues()
		' The form is prefilled from the last message sent for the same level, scheme, group and
		' account. Without one it uses defaults, and the editor content stays empty.
		Dim row As DataRow = Queries2.PollMessages.GetLastMessage(_messageLevel, _schemeGUID, _groupGUID, _accountGUID)

		If row Is Nothing Then
			tBox_Width.Text = 300
			tBox_Height.Text = 200
			tBox_FadeInMS.Text = 250
			cBox_Modal.Checked = False
			cBox_FormBorder.Checked = True
			cBox_TopMost.Checked = False
			HelpersObnorelPublic.Controls.SetSelectedItem(dd_Position, AutoprovConsts.Intern.MessagePosition.Center)
		Else
			tBox_Width.Text = row.Item("Width")
			tBox_Height.Text = row.Item("Height")
			tBox_FadeInMS.Text = row.Item("FadeInMS")
			cBox_Modal.Checked = row.Item("Modal")
			cBox_FormBorder.Checked = row.Item("FormBorder")
			cBox_TopMost.Checked = row.Item("TopMost")
			HelpersObnorelPublic.Controls.SetSelectedItem(dd_Position, row.Item("Position"))

			rEditor.Content = row.Item("Message")
		End If
	End Sub

End Class
