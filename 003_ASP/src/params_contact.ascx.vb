''' <summary>
''' Lets a user edit one contact in a grid's edit form and save it. Page_Init loads the session
''' variables, redirects when no agent is signed in, checks the page rights and loads the localized
''' captions. Page_Load binds the two dropdowns and fills the fields from the stored contact, but
''' only on the first request, which the hidden marker tracks. The save click reads the posted form
''' values, works out which phone slot is the SDI, and passes everything to
''' Queries2.Contacts.SaveContact. Page_Unload writes the session variables back.
''' </summary>
Public Class editor_phone_params_contact
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Empty on the first render and set to "1" by Page_Load, so later postbacks skip reloading and
    ''' the user's edits are not overwritten by stored values.
    ''' </summary>
    Protected WithEvents hid_UC_PostBack As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Cleared at the start of each save and set to "cancel" when SaveContact returns False, so it
    ''' holds the outcome of the latest save only.
    ''' </summary>
    Protected WithEvents hid_PageValidator As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents lbl_groupGUID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents dd_GroupGUID As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lbl_Firstname As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Firstname As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_Lastname As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Lastname As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_Company As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Company As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_Position As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Position As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_Phone1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Phone1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rad_sdiPhone1 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents lbl_Phone2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Phone2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rad_sdiPhone2 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents lbl_Phone3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Phone3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rad_sdiPhone3 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents lbl_Phone4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Phone4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rad_sdiPhone4 As Global.System.Web.UI.WebControls.RadioButton
    Protected WithEvents lbl_isPresenceRelevant As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cBox_isPresenceRelevant As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents lbl_Entity As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_Entity As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_accountSlot As Global.System.Web.UI.WebControls.Label
    Protected WithEvents dd_accountSlot As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents btn_cancel As Global.System.Web.UI.WebControls.ImageButton
    Protected WithEvents btn_save As Global.System.Web.UI.WebControls.ImageButton

    ''' <summary>
    ''' Read from the session in Page_Init and stored back in Page_Unload, so changes made during
    ''' the request carry over to the next one.
    ''' </summary>
    Protected vars As SessionVars
    ''' <summary>
    ''' Both rights start as False and are set only in Page_Init.
    ''' </summary>
    Private _rightShow As Boolean = False
    Private _rightEdit As Boolean = False

    ''' <summary>
    ''' Giving all four SDI radios this shared GroupName makes them mutually exclusive in the
    ''' browser, so at most one can post as checked.
    ''' </summary>
    Private Const _radGroupNameSID As String = "rad_SDI"

#Region "Page Events"
    ''' <summary>
    ''' Runs before Page_Load, so vars and the captions are ready before any data is loaded or
    ''' saved.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        'Init Vars
        vars = CType(Session("SessionVariables"), SessionVars)

        ' A missing session object or an empty agent GUID sends the user to the error page.
        ' Response.Redirect with one argument also ends the response, so the rights checks below
        ' are not reached.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then
            Response.Redirect("../../editor/builder/error.aspx")
        End If

        'Get Page Rights
        With vars.agent

            ' Right codes 25 and 26 are checked for the current agent, and the results are passed
            ' on together below.
            _rightShow = HelpersObnorelPublic.PageRights.HasRight(vars.agent, 25)
            _rightEdit = HelpersObnorelPublic.PageRights.HasRight(vars.agent, 26)

            HelpersObnorelPublic.PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
        End With

        'Load Labels
        LoadLabels()
    End Sub

    ''' <summary>
    ''' Hidden-field values survive postbacks, so this block runs once per edit form. LoadObjects
    ''' must run before LoadValues because SetSelectedItem needs the dropdown items to be bound
    ''' already.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If hid_UC_PostBack.Value = "" Then
            hid_UC_PostBack.Value = "1"
            LoadObjects()
            LoadValues()
        End If
    End Sub

    ''' <summary>
    ''' Skipped when vars is Nothing, for example on the redirect path, so an empty session entry is
    ''' not written.
    ''' </summary>
    Protected Sub Page_Unload(sender As Object, e As System.EventArgs) Handles Me.Unload
        'Save session variables
        If Not vars Is Nothing Then Session("SessionVariables") = vars
    End Sub
#End Region

#Region "Load Data"
    ''' <summary>
    ''' Each control's caption comes from the "editor_builder_phone_params_contact" resource set in
    ''' the agent's language. The buttons pass False for the flag and the labels pass True.
    ''' </summary>
    Private Sub LoadLabels()
        Dim tempResourceManager As System.Resources.ResourceManager
        Dim tempResourceSet As String
        tempResourceManager = HelpersObnorelPublic.Resources.GetResourceManager(vars.Language)
        'Labels
        tempResourceSet = "editor_builder_phone_params_contact"

        'Buttons
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", False, btn_save)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", False, btn_cancel)

        'Get Labels
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_groupGUID)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_Firstname)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_Lastname)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_Company)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_Position)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_Phone1)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_Phone2)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_Phone3)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_Phone4)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_isPresenceRelevant)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_Entity)
        HelpersObnorelPublic.Resources.GetControlString(tempResourceManager, tempResourceSet, "", True, lbl_accountSlot)
    End Sub

    ''' <summary>
    ''' Sets the button images and command names, links the SDI radios, and binds both dropdowns
    ''' from queries keyed on the "sid" query-string value.
    ''' </summary>
    Private Sub LoadObjects()
        'Ok Button
        btn_save.ImageUrl = Consts.URLs.Images.Icons.x48.save
        btn_save.CommandName = "Update"

        'Cancel Button
        btn_cancel.ImageUrl = Consts.URLs.Images.Icons.x48.cancel
        btn_cancel.CommandName = "Cancel"

        'SDI-Radio Buttons
        rad_sdiPhone1.GroupName = _radGroupNameSID
        rad_sdiPhone2.GroupName = _radGroupNameSID
        rad_sdiPhone3.GroupName = _radGroupNameSID
        rad_sdiPhone4.GroupName = _radGroupNameSID

        'Load Contact-Groups
        With dd_GroupGUID
            .DataTextField = "Designation"
            .DataValueField = "GUID"
            .DataSource = Queries2.Contacts.GetGroups(Request.QueryString("sid"))
            .DataBind()
        End With

        'Load Proxies
        With dd_accountSlot
            .DataTextField = "text"
            .DataValueField = "value"
            .DataSource = Queries2.Contacts.GetProxies(Request.QueryString("sid"))
            .DataBind()
        End With
    End Sub

    ''' <summary>
    ''' The key comes from the grid item that contains this control. An empty key means a new
    ''' record, so the controls keep their defaults.
    ''' </summary>
    Private Sub LoadValues()
        'Get Data-Key
        Dim tempGUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(NamingContainer, "GUID")

        ' VB string comparison treats Nothing as "", so this is True only for a non-empty key.
        If tempGUID > "" Then
            'Load Contact-DataRow
            Dim tempDR As DataRow
            tempDR = Queries2.Contacts.GetContact(tempGUID)

            ' When no row is found for the key, every control is left unchanged.
            If Not tempDR Is Nothing Then
                'Load Selectors
                HelpersObnorelPublic.Controls.SetSelectedItem(dd_GroupGUID, tempDR("GroupGUID"))

                'Load Values
                'Base-Info
                tBox_Firstname.Text = tempDR("Firstname")
                tBox_Lastname.Text = tempDR("Lastname")
                tBox_Company.Text = tempDR("Company")
                tBox_Position.Text = tempDR("Position")

                'Phone-Numbers
                tBox_Phone1.Text = tempDR("Phone1")
                tBox_Phone2.Text = tempDR("Phone2")
                tBox_Phone3.Text = tempDR("Phone3")
                tBox_Phone4.Text = tempDR("Phone4")

                'Other-Info
                tBox_Entity.Text = tempDR("Entity")
                cBox_isPresenceRelevant.Checked = CBool(tempDR("IsPresenceRelevant"))
                HelpersObnorelPublic.Controls.SetSelectedItem(dd_accountSlot, tempDR("AccountSlot"))

                'Sets default SDI.
                Select Case CInt(tempDR("SDI"))
                    Case 0
                        rad_sdiPhone1.Checked = True
                    Case 1
                        rad_sdiPhone2.Checked = True
                    Case 2
                        rad_sdiPhone3.Checked = True
                    Case 3
                        rad_sdiPhone4.Checked = True
                End Select
            End If
        End If
    End Sub

#End Region

#Region "Save Data"
    ''' <summary>
    ''' Collects the posted values and calls SaveContact, which inserts or updates the contact. A
    ''' new key is created only when the grid item has none.
    ''' </summary>
    Protected Sub btn_Save_Click(sender As Object, e As System.Web.UI.ImageClickEventArgs) Handles btn_save.Click
        'Declare vars
        Dim _GUID As String
        Dim _sid As String
        Dim _group As String
        Dim _ExternGUID As String
        Dim _Firstname As String
        Dim _Lastname As String
        Dim _Company As String
        Dim _Position As String
        Dim _Phone0 As String
        Dim _Phone1 As String
        Dim _Phone2 As String
        Dim _Phone3 As String
        Dim _Entity As String
        Dim _Account As String
        Dim _Type As Integer
        Dim _State As Integer
        Dim _isPresenceRelevant As Integer
        Dim _updateDate As String
        Dim _sdiBox As Integer

        'Reset Page-Validator
        hid_PageValidator.Value = ""

        'Get Data-Key
        _GUID = HelpersObnorelTelerik.RadGrid.GetKeyValue(NamingContainer, "GUID")

        'Check if new or existing record
        If _GUID = "" Then
            'Create new key
            _GUID = HelpersObnorelPublic.Common.NewGUID(32)
        End If

        'Fill-In Static Vars
        _sid = Request.QueryString("sid")
        _ExternGUID = HelpersObnorelTelerik.RadGrid.GetKeyValue(NamingContainer, "ExternGUID")
        ' Values are read straight from the posted form under each control's UniqueID, not from
        ' the control properties.
        _group = Request.Form(dd_GroupGUID.UniqueID)
        _Type = 0
        _State = 1

        'Get DataServer-Info
        _Firstname = Request.Form(tBox_Firstname.UniqueID)
        _Lastname = Request.Form(tBox_Lastname.UniqueID)
        _Company = Request.Form(tBox_Company.UniqueID)
        _Position = Request.Form(tBox_Position.UniqueID)

        ' The text boxes are numbered from 1 but the variables from 0, so _PhoneN lines up with
        ' the SDI index N used below.
        _Phone0 = Request.Form(tBox_Phone1.UniqueID)
        _Phone1 = Request.Form(tBox_Phone2.UniqueID)
        _Phone2 = Request.Form(tBox_Phone3.UniqueID)
        _Phone3 = Request.Form(tBox_Phone4.UniqueID)
        _Entity = Request.Form(tBox_Entity.UniqueID)
        _Account = Request.Form(dd_accountSlot.UniqueID)
        ' A checked HTML checkbox posts "on" and an unchecked one posts nothing, which gives 1 or
        ' 0 here.
        _isPresenceRelevant = IIf(Request.Form(cBox_isPresenceRelevant.UniqueID) = "on", 1, 0)


        _updateDate = ""
        ' -1 means no SDI. A slot is taken only if its radio is checked and its phone number is
        ' non-empty. For example, if rad_sdiPhone3 is checked but Phone3 is blank, _sdiBox stays
        ' -1. Because the radios share one group, at most one of these checks can match.
        _sdiBox = -1

        If rad_sdiPhone1.Checked And _Phone0 > "" Then
            _sdiBox = 0
        End If

        If rad_sdiPhone2.Checked And _Phone1 > "" Then
            _sdiBox = 1
        End If

        If rad_sdiPhone3.Checked And _Phone2 > "" Then
            _sdiBox = 2
        End If

        If rad_sdiPhone4.Checked And _Phone3 > "" Then
            _sdiBox = 3
        End If


        ' The four empty strings and the empty _updateDate are passed as they are. When
        ' SaveContact returns False, the page validator is set to "cancel".
        If Queries2.Contacts.SaveContact(_GUID, _ExternGUID, _sid, _group, _Type, _State, _Firstname, _Lastname, _Company, _Position, _sdiBox, "", "", "", "", _Phone0, _Phone1, _Phone2, _Phone3, _Entity, _Account, _isPresenceRelevant, _updateDate) = False Then
            hid_PageValidator.Value = "cancel"
        End If
    End Sub
#End Region
End Class
