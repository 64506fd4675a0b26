Imports System.Int32
Imports System.IO
Imports System.String
Imports System.Text
Imports System.Web.UI.WebControls
Imports AutoprovConsts.Common
Imports AutoprovConsts.dbTables
Imports AutoprovLibs.v2.Structures.DB
Imports HelpersAutoprov.Contacts
Imports HelpersObnorelPublic
Imports HelpersObnorelPublic.Notification
Imports HelpersObnorelTelerik
Imports HelpersObnorelTelerik.Style
Imports Queries2
Imports System.Xml.Serialization
Imports HelpersObnorelPublic.Common
Imports HelpersObnorelPublic.HTTP
Imports Telerik.Web.UI
Imports Microsoft.VisualBasic.FileIO
Imports System.Web.UI

''' <summary>
''' Serves a page that lists and edits the contact groups and contacts of one scheme, whose GUID
''' arrives as the sid query value, in two Telerik grids, and imports and exports them as files.
''' During Init, _initPage loads the session object, rights and localized texts, both grids build
''' their columns, and LoadObjects restores the contact filter kept in the session SessionVariables
''' object, which Page_Unload writes back after every request. gGrid lists the groups and hides
''' cGrid while none exist. cGrid lists the filtered contacts grouped by group and edits them in a
''' popup user control. Uploaded files go to ImportCSV or ImportXML by extension, and both importers
''' end by rebinding both grids.
''' </summary>
Public Class editor_phone_params_contacts
   Inherits System.Web.UI.Page

#Region "CONTROLS"
   Protected WithEvents hid_SchemeGUID As Global.System.Web.UI.WebControls.HiddenField
   Protected WithEvents hid_AlphaIndex As Global.System.Web.UI.WebControls.HiddenField
   Protected WithEvents hid_AccountGUID As Global.System.Web.UI.WebControls.HiddenField
   Protected WithEvents rTabStrip As Global.Telerik.Web.UI.RadTabStrip
   Protected WithEvents lbl_exportFormat As Global.System.Web.UI.WebControls.Label
   Protected WithEvents dd_exportFormat As Global.System.Web.UI.WebControls.DropDownList
   Protected WithEvents btn_export As Global.System.Web.UI.WebControls.ImageButton
   Protected WithEvents tbl_export As Global.System.Web.UI.HtmlControls.HtmlTable
   Protected WithEvents lbl_file As Global.System.Web.UI.WebControls.Label
   Protected WithEvents file_import As Global.System.Web.UI.WebControls.FileUpload
   Protected WithEvents cBox_overwrite As Global.System.Web.UI.WebControls.CheckBox
   Protected WithEvents lbl_importFormat As Global.System.Web.UI.WebControls.Label
   Protected WithEvents dd_importFormat As Global.System.Web.UI.WebControls.DropDownList
   Protected WithEvents btn_import As Global.System.Web.UI.WebControls.ImageButton
   Protected WithEvents tbl_import As Global.System.Web.UI.HtmlControls.HtmlTable
   Protected WithEvents img_export As Global.System.Web.UI.WebControls.Image
   Protected WithEvents img_import As Global.System.Web.UI.WebControls.Image
   Protected WithEvents gGrid As Global.Telerik.Web.UI.RadGrid
   Protected WithEvents rPageViewID_Groups As Global.Telerik.Web.UI.RadPageView
   Protected WithEvents lbl_filter As Global.System.Web.UI.WebControls.Label
   Protected WithEvents dd_filter As Global.System.Web.UI.WebControls.DropDownList
   Protected WithEvents tBox_filter As Global.System.Web.UI.WebControls.TextBox
   Protected WithEvents lbl_filterGroup As Global.System.Web.UI.WebControls.Label
   Protected WithEvents dd_filterGroup As Global.System.Web.UI.WebControls.DropDownList
   Protected WithEvents btn_setFilter As Global.System.Web.UI.WebControls.ImageButton
   Protected WithEvents btn_clearFilter As Global.System.Web.UI.WebControls.ImageButton
   Protected WithEvents cGrid As Global.Telerik.Web.UI.RadGrid
   Protected WithEvents rPageViewID_Contacts As Global.Telerik.Web.UI.RadPageView
   Protected WithEvents rMultiPage As Global.Telerik.Web.UI.RadMultiPage
#End Region

#Region "VARS And COMMON"
   ''' <summary>
   ''' Per-user session state loaded in _initPage and written back in Page_Unload; it holds the
   ''' agent whose rights are checked and the contact filter that survives between requests.
   ''' </summary>
   Protected vars As SessionVars

   ''' <summary>
   ''' Guards _initPage so rights and labels load once per request, since both gGrid_Init and
   ''' Page_Init call it.
   ''' </summary>
   Private _pageInitialized As Boolean = False
   ''' <summary>
   ''' Rights of the current agent, set in _initPage; _rightEdit decides whether the edit columns
   ''' and the add-new command row appear in both grids.
   ''' </summary>
   Private _rightShow As Boolean = False
   Private _rightEdit As Boolean = False

   ''' <summary>
   ''' Column definitions built in gGrid_Init and cGrid_Init and read again by the ColumnCreated
   ''' handlers, so each list must be filled before its grid creates columns.
   ''' </summary>
   Private _gridColsG As New ArrayList
   Private _gridColsC As New ArrayList

   ''' <summary>
   ''' Table names inside the DataSet that GetContacts returns; cGrid binds to Contacts and looks up
   ''' group names in Groups and account slot texts in Proxies.
   ''' </summary>
   Private Const _dmContacts As String = "Contacts"
   Private Const _dmGroups As String = "Groups"
   Private Const _dmProxies As String = "Proxies"

   ''' <summary>
   ''' Command names of the edit and delete button columns; the ItemCommand handlers match on them,
   ''' and they also index those cells in a row.
   ''' </summary>
   Private Const _c_editG As String = "COMM_EditG"
   Private Const _c_editC As String = "COMM_EditC"
   Private Const _c_deleteG As String = "COMM_DeleteG"
   Private Const _c_deleteC As String = "COMM_DeleteC"

   ''' <summary>
   ''' Column and data-key names shared by the grids, the importers and the save calls; they must
   ''' match the columns the queries return.
   ''' </summary>
   Private Const _i_GUID As String = "GUID"
   Private Const _i_ExternGUID As String = "ExternGUID"
   Private Const _i_designation As String = "Designation"
   Private Const _i_groupGUID As String = "GroupGUID"
   Private Const _i_firstname As String = "Firstname"
   Private Const _i_lastname As String = "Lastname"
   Private Const _i_company As String = "Company"
   Private Const _i_position As String = "Position"
   Private Const _i_phone1 As String = "Phone1"
   Private Const _i_phone2 As String = "Phone2"
   Private Const _i_phone3 As String = "Phone3"
   Private Const _i_phone4 As String = "Phone4"
   Private Const _i_SDI As String = "SDI"
   Private Const _i_entity As String = "Entity"
   Private Const _i_accountSlot As String = "AccountSlot"
   Private Const _i_bool_isPresenceRelevant As String = "bool_IsPresenceRelevant"

   ''' <summary>
   ''' ExternGUIDs of the six built-in groups: gGrid_ItemCreated strips their edit and delete
   ''' buttons, and ImportXML gives the same IDs fixed designations.
   ''' </summary>
   Private _predefGroups As String() = New String() {"{00000000-0000-0000-0001-000000000001}", "{00000000-0000-0000-0001-000000000002}", "{00000000-0000-0000-0001-000000000003}", "{00000000-0000-0000-0001-000000000004}", "{00000000-0000-0000-0001-000000000005}", "{00000000-0000-0000-0001-000000000006}"}
#End Region

#Region "LOCALES"
   ''' <summary>
   ''' Localized grid headers, filled by LoadLabels from the resource manager of the session
   ''' language.
   ''' </summary>
   Private _h_groups As String
   Private _h_contacts As String
   Private _h_designation As String
   Private _h_group As String
   Private _h_firstname As String
   Private _h_lastname As String
   Private _h_company As String
   Private _h_position As String
   Private _h_phone1 As String
   Private _h_phone2 As String
   Private _h_phone3 As String
   Private _h_phone4 As String
   Private _h_entity As String
   Private _h_accountSlot As String
   Private _h_isPresenceRelevant As String

   ''' <summary>
   ''' Localized grid texts: add-new and edit captions and delete tooltip and confirm text, filled
   ''' by SetGridStrings, plus the messages shown after a delete.
   ''' </summary>
   Private _t_addNewG As String
   Private _t_editG As String
   Private _t_deleteG As String
   Private _a_deleteG As String
   Private _t_deletedG As String
   Private _t_addNewC As String
   Private _t_editC As String
   Private _t_deleteC As String
   Private _a_deleteC As String
   Private _t_deletedC As String

   ''' <summary>
   ''' Localized filter texts: the all-groups entry of dd_filterGroup and the names of the fields
   ''' that dd_filter offers.
   ''' </summary>
   Private _t_allGroups As String
   Private _t_name As String
   Private _t_phoneNumber As String
   Private _t_entity As String
   Private _t_accountSlot As String

   Private _radPageViewID_Groups As String = "rPageViewID_Groups"
   Private _radPageViewID_Contacts As String = "rPageViewID_Contacts"
#End Region

#Region "PAGE  METHODS"
   ''' <summary>
   ''' Everything later in the request reads the vars, _rightEdit and localized strings that this
   ''' method sets, so it must run before any grid or dropdown setup.
   ''' </summary>
   Private Sub _initPage()
      If _pageInitialized Then Return

      _pageInitialized = True

      ' A missing session object, or one without an agent GUID, sends the user to the error page;
      ' the redirect ends this request before the rights check.
      vars = Session("SessionVariables")
      If vars Is Nothing OrElse vars.agent.GUID = "" Then
         Response.Redirect("../../editor/builder/error.aspx")
      End If

      With vars.agent
         _rightShow = PageRights.HasRight(vars.agent, Rights.ContactsShow)
         _rightEdit = PageRights.HasRight(vars.agent, Rights.ContactsEdit)

         ' PageRights decides from both rights whether the page may be shown and gets the message
         ' to use when it may not.
         PageRights.HasPageRights(vars.agent, _rightShow, _rightEdit, "You are not allowed to see this page!")
      End With

      ' Labels load here rather than in Page_Load because the grid Init handlers build their
      ' headers from these strings.
      Me.LoadLabels()
   End Sub

   Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
      ' Order matters: _initPage must set vars and the labels before LoadObjects restores the
      ' filter from vars and fills dd_filter with localized names.
      Me._initPage()
      Me.LoadObjects()
      LoadJS()
   End Sub

   Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
      ' On the first request the scheme GUID and alphaIndex are copied from the query string into
      ' hidden fields, so later postbacks carry them in the form.
      If Not IsPostBack Then
         Me.hid_SchemeGUID.Value = Request.QueryString.Get("sid")
         Me.hid_AlphaIndex.Value = Request.QueryString.Get("alphaIndex")

         ' Without a scheme there is nothing to show: the page controls are cleared and the AJAX
         ' settings are not registered.
         If Me.hid_SchemeGUID.Value = "" Then
            PageRights.ClearPageControls("")
            Exit Sub
         End If
      End If

      ' Runs on every postback as well as on the first request that has a scheme.
      LoadAjax()
   End Sub

   Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
      ' Writes the session object back, including a filter that a filter button changed during
      ' this request.
      If vars IsNot Nothing Then
         Session("SessionVariables") = vars
      End If
   End Sub

   ''' <summary>
   ''' Looks up every localized string by page key, empty section and numeric index through the
   ''' Resources helpers.
   ''' </summary>
   Private Sub LoadLabels()
      Dim _moduleName_editor As String
      Dim _moduleName_builder As String
      Dim _page As String

      Dim _rm As System.Resources.ResourceManager = Resources.GetResourceManager(vars.Language)

      _page = "editor_builder_phone_params_contacts"
      Dim _section As String = ""
      _moduleName_editor = Resources.GetString(_rm, _page, _section, 1, False)
      _moduleName_builder = Resources.GetString(_rm, _page, _section, 2, False)

      ' SetGridStrings fills the group texts from the first module name and the contact texts from
      ' the second.
      Resources.SetGridStrings(_rm, _moduleName_editor, Me._t_addNewG, Me._t_editG, "", "", Me._t_deleteG, Me._a_deleteG)
      Resources.SetGridStrings(_rm, _moduleName_builder, Me._t_addNewC, Me._t_editC, "", "", Me._t_deleteC, Me._a_deleteC)

      ' GetControlString sets each control's own text from the same page resources.
      Resources.GetControlString(_rm, _page, _section, True, Me.lbl_filter)
      Resources.GetControlString(_rm, _page, _section, True, Me.lbl_filterGroup)
      Resources.GetControlString(_rm, _page, _section, True, Me.btn_setFilter)
      Resources.GetControlString(_rm, _page, _section, True, Me.btn_clearFilter)

      Resources.GetControlString(_rm, _page, _section, True, Me.lbl_exportFormat)
      Resources.GetControlString(_rm, _page, _section, True, Me.lbl_importFormat)
      Resources.GetControlString(_rm, _page, _section, True, Me.cBox_overwrite)
      Resources.GetControlString(_rm, _page, _section, True, Me.lbl_file)

      ' Column headers come from indexes 10 to 24, and the filter texts from indexes 30 to 34.
      Me._h_groups = Resources.GetString(_rm, _page, _section, 10, True)
      Me._h_contacts = Resources.GetString(_rm, _page, _section, 11, True)
      Me._h_designation = Resources.GetString(_rm, _page, _section, 12, True)
      Me._h_group = Resources.GetString(_rm, _page, _section, 13, True)
      Me._h_firstname = Resources.GetString(_rm, _page, _section, 14, True)
      Me._h_lastname = Resources.GetString(_rm, _page, _section, 15, True)
      Me._h_company = Resources.GetString(_rm, _page, _section, 16, True)
      Me._h_position = Resources.GetString(_rm, _page, _section, 17, True)
      Me._h_phone1 = Resources.GetString(_rm, _page, _section, 18, True)
      Me._h_phone2 = Resources.GetString(_rm, _page, _section, 19, True)
      Me._h_phone3 = Resources.GetString(_rm, _page, _section, 20, True)
      Me._h_phone4 = Resources.GetString(_rm, _page, _section, 21, True)
      Me._h_entity = Resources.GetString(_rm, _page, _section, 22, True)
      Me._h_accountSlot = Resources.GetString(_rm, _page, _section, 23, True)
      Me._h_isPresenceRelevant = Resources.GetString(_rm, _page, _section, 24, True)

      Me._t_name = Resources.GetString(_rm, _page, _section, 30, False)
      Me._t_phoneNumber = Resources.GetString(_rm, _page, _section, 31, False)
      Me._t_entity = Resources.GetString(_rm, _page, _section, 32, False)
      Me._t_accountSlot = Resources.GetString(_rm, _page, _section, 33, False)

      Me._t_allGroups = Resources.GetString(_rm, _page, _section, 34, False)

   End Sub

   ''' <summary>
   ''' Builds a jQuery startup script: both file panels start hidden, and clicking the import or
   ''' export icon shows its panel and hides the other, so at most one panel is visible. Doubled
   ''' braces in AppendFormat produce literal braces in the JavaScript.
   ''' </summary>
   Private Sub LoadJS()
      Dim _jS As New StringBuilder

      _jS.Append("$(document).ready(function() {")
      _jS.AppendFormat("   $('#{0}').hide();", Me.tbl_export.ClientID)
      _jS.AppendFormat("   $('#{0}').hide();", Me.tbl_import.ClientID)

      _jS.AppendFormat("   $('#{0}').click(function() {{", Me.img_import.ClientID)
      _jS.AppendFormat("       $('#{0}').hide();", Me.tbl_export.ClientID)
      _jS.AppendFormat("       $('#{0}').show();", Me.tbl_import.ClientID)
      _jS.Append("         });")

      _jS.AppendFormat("   $('#{0}').click(function() {{", Me.img_export.ClientID)
      _jS.AppendFormat("       $('#{0}').show();", Me.tbl_export.ClientID)
      _jS.AppendFormat("       $('#{0}').hide();", Me.tbl_import.ClientID)
      _jS.Append("         });")

      _jS.Append(" ")

      _jS.Append("});")

      Scripts.RegStartupScript(_jS.ToString, "")
   End Sub

   ''' <summary>
   ''' Wires AJAX updates through the master page's RadAjaxManager and loading panel. The set button
   ''' refreshes cGrid and the clear button, whose client click it enables. The clear button
   ''' refreshes cGrid and resets the three filter inputs. A gGrid postback refreshes both grids and
   ''' the group filter list, because changing groups changes what cGrid and dd_filterGroup show.
   ''' </summary>
   Private Sub LoadAjax()
      ' Both controls are found by ID on the master page, which must provide them.
      Dim _rAjaxManager As RadAjaxManager = Master.FindControl("rAjaxManager")
      Dim _rAjaxLoadingPanel As RadAjaxLoadingPanel = Master.FindControl("rAjaxLoadPanel")

      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.btn_setFilter, Me.btn_clearFilter, Nothing)
      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.btn_setFilter, cGrid, _rAjaxLoadingPanel)

      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.btn_clearFilter, cGrid, _rAjaxLoadingPanel)
      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.btn_clearFilter, tBox_filter, Nothing)
      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.btn_clearFilter, dd_filter, Nothing)
      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.btn_clearFilter, dd_filterGroup, Nothing)

      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.gGrid, gGrid, _rAjaxLoadingPanel)
      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.gGrid, cGrid, Nothing)
      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.gGrid, dd_filterGroup, Nothing)

      _rAjaxManager.AjaxSettings.AddAjaxSetting(Me.cGrid, cGrid, _rAjaxLoadingPanel)

      _rAjaxManager.EnableEmbeddedScripts = True
   End Sub

   ''' <summary>
   ''' Fills the dropdowns and icons on every request and restores the stored session filter into
   ''' the filter controls.
   ''' </summary>
   Private Sub LoadObjects()
      ' The group items must exist before SetSelectedItem below can select the stored group.
      Me.BindDD_FilterGroups()

      btn_setFilter.ImageUrl = Consts.URLs.Images.Icons.x16.filter
      btn_clearFilter.ImageUrl = Consts.URLs.Images.Icons.x16.filter_
      img_export.ImageUrl = Consts.URLs.Images.Icons.x32.export
      btn_export.ImageUrl = Consts.URLs.Images.Icons.x32.export
      img_import.ImageUrl = Consts.URLs.Images.Icons.x32.import
      btn_import.ImageUrl = Consts.URLs.Images.Icons.x32.import

      ' The client check posts only when a field other than the blank first entry is chosen and
      ' the text is not empty. For example, a chosen field with empty text returns false and stops
      ' the postback.
      btn_setFilter.OnClientClick = $"return (document.getElementById('{dd_filter.ClientID}').selectedIndex>0 && document.getElementById('{tBox_filter.ClientID}').value>'')"

      ' With no field, value or group stored, clearing would change nothing, so the clear button's
      ' client click returns false. btn_setFilter_Click and btn_clearFilter_Click switch this back
      ' and forth.
      If vars.filterContacts.field = Consts.Filter.Contacts.fieldType.NotSet And vars.filterContacts.value = "" And vars.filterContacts.group = "" Then btn_clearFilter.OnClientClick = "return false"

      With dd_filter.Items
         .Clear()
         ' The blank first entry carries NotSet, so selectedIndex 0 in the client check means that
         ' no field is chosen.
         .Add(New ListItem("", CInt(Consts.Filter.Contacts.fieldType.NotSet)))
         .Add(New ListItem(_t_name, CInt(Consts.Filter.Contacts.fieldType.name)))
         .Add(New ListItem(_t_phoneNumber, CInt(Consts.Filter.Contacts.fieldType.phoneNumber)))
         .Add(New ListItem(_t_entity, CInt(Consts.Filter.Contacts.fieldType.entity)))
         .Add(New ListItem(_t_accountSlot, CInt(Consts.Filter.Contacts.fieldType.accountSlot)))
      End With
      HelpersObnorelPublic.Controls.SetSelectedItem(dd_filter, vars.filterContacts.field)
      tBox_filter.Text = vars.filterContacts.value
      HelpersObnorelPublic.Controls.SetSelectedItem(dd_filterGroup, vars.filterContacts.group)

      ' Each format list gets a single entry; btn_import_Click picks the parser by file extension,
      ' not by this selection.
      With dd_exportFormat
         .Items.Add(New ListItem("XML", ContactsExportTypes.XML))
      End With
      With dd_importFormat
         .Items.Add(New ListItem("NinjaAutoprovisioning", ContactsImportTypes.NinjaAutoprovisioning))
      End With
   End Sub

   ''' <summary>
   ''' Binds the group filter list to the scheme's groups with an all-groups row first. It reads sid
   ''' from the query string because it runs during Init, before Page_Load fills the hidden field;
   ''' gGrid_ItemCommand calls it again after a group is deleted.
   ''' </summary>
   Private Sub BindDD_FilterGroups()
      Dim _groups As DataTable = Queries2.Contacts.GetGroups(Request.QueryString.Get("sid"))
      Dim _newRow As DataRow = _groups.NewRow

      ' The inserted row has an empty GUID, so choosing it yields an empty group value, the same
      ' as having no group filter.
      _newRow(_i_GUID) = ""
      _newRow(_i_designation) = _t_allGroups
      _groups.Rows.InsertAt(_newRow, 0)

      With dd_filterGroup
         .DataTextField = _i_designation
         .DataValueField = _i_GUID
         .DataSource = _groups
         .DataBind()
      End With
   End Sub

   ''' <summary>
   ''' Exports every group and contact of the scheme: GetContacts gets Nothing as its filter, then
   ''' Export.XML turns the Groups and Contacts tables into bytes sent as the download contacts.xml.
   ''' A Nothing DataSet sends nothing.
   ''' </summary>
   Protected Sub btn_export_Click(sender As Object, e As ImageClickEventArgs) Handles btn_export.Click
      Dim ds As DataSet = Queries2.Contacts.GetContacts(Me.hid_SchemeGUID.Value, _dmContacts, _dmGroups, _dmProxies, Nothing)
      If ds Is Nothing Then Return

      Dim data As Byte() = Export.XML(ds, _dmGroups, _dmContacts)
      ResponseBYTE(data, "contacts.xml", HelpersObnorelPublic.HTTP.ResponseType.TypeExcel2007, Nothing, True)
   End Sub

   ''' <summary>
   ''' Reads a semicolon-separated file into Contact objects, resolves each one's group, gives each
   ''' a new ExternGUID and imports them all with one ImportContacts call. Each record needs at
   ''' least 22 fields: field 0 holds the group's ExternGUID, fields 1 to 16 the text values, and
   ''' fields 17 to 21 the account slot, presence, SDI, persistent and read-only values.
   ''' </summary>
   Private Sub ImportCSV(stream As Stream)
      Dim _contacts As New List(Of AutoprovLibs.v2.Structures.DB.Contact)
      Dim _schemeGUID As String = Me.hid_SchemeGUID.Value

      Dim _csvFields() As String

      Dim _accountSlot As Integer
      Dim _sdi As Integer

      Dim _bool_presence As Boolean
      Dim _bool_presence_encoded As Integer

      Dim _bool_persistent As Boolean
      Dim _bool_persistent_encoded As Integer

      Dim _bool_readonly As Boolean
      Dim _bool_readonly_encoded As Integer

      Using Parser As Microsoft.VisualBasic.FileIO.TextFieldParser = New Microsoft.VisualBasic.FileIO.TextFieldParser(stream)
         Parser.SetDelimiters(";")
         ' Lines starting with # are skipped, and quoted fields may contain the semicolon.
         Parser.CommentTokens = New String() {"#"}
         Parser.HasFieldsEnclosedInQuotes = True

         Do Until Parser.EndOfData
            _csvFields = Parser.ReadFields()

            ' Reset for each record, so a field that fails to parse falls back to 0 or False
            ' instead of keeping the previous record's value.
            _accountSlot = 0
            _bool_presence = False
            _sdi = 0
            _bool_persistent = False
            _bool_readonly = False

            _bool_presence_encoded = 0
            _bool_persistent_encoded = 0
            _bool_readonly_encoded = 0

            ' TryParse leaves 0 in place when the text is not an integer, for example when the
            ' field is empty.
            Int32.TryParse(_csvFields(17), _accountSlot)

            ' Flags accept 1/0 or True/False text. "1" gives True, "0" or "2" give False, "true"
            ' fails the integer parse and gives True through Boolean.TryParse, and "yes" fails
            ' both and gives False.
            If Int32.TryParse(_csvFields(18), _bool_presence_encoded) Then
               _bool_presence = (_bool_presence_encoded = 1)
            Else
               Boolean.TryParse(_csvFields(18), _bool_presence)
            End If

            Int32.TryParse(_csvFields(19), _sdi)

            If Int32.TryParse(_csvFields(20), _bool_persistent_encoded) Then
               _bool_persistent = (_bool_persistent_encoded = 1)
            Else
               Boolean.TryParse(_csvFields(20), _bool_persistent)
            End If

            If Int32.TryParse(_csvFields(21), _bool_readonly_encoded) Then
               _bool_readonly = (_bool_readonly_encoded = 1)
            Else
               Boolean.TryParse(_csvFields(21), _bool_readonly)
            End If

            ' Field 0 is stored in ExternGUID at this point only so the group can be found below;
            ' the other fields map by position.
            _contacts.Add(New AutoprovLibs.v2.Structures.DB.Contact With {
                          .SchemeGUID = _schemeGUID,
                          .ExternGUID = _csvFields(0),
                          .Firstname = _csvFields(1),
                          .Lastname = _csvFields(2),
                          .Company = _csvFields(3),
                          .Phone1 = _csvFields(4),
                          .Phone2 = _csvFields(5),
                          .Phone3 = _csvFields(6),
                          .Phone4 = _csvFields(7),
                          .Position = _csvFields(8),
                          .Street = _csvFields(9),
                          .Zip = _csvFields(10),
                          .City = _csvFields(11),
                          .Country = _csvFields(12),
                          .WebSite = _csvFields(13),
                          .Email = _csvFields(14),
                          .Remark = _csvFields(15),
                          .Entity = _csvFields(16),
                          .AccountSlot = _accountSlot,
                          .IsPresenceRelevant = _bool_presence,
                          .SDI = _sdi,
                          .Persistent = _bool_persistent,
                          .ReadOnly = _bool_readonly
                          })
         Loop
      End Using

      If _contacts.Count > 0 Then
         Dim _pairList As New List(Of Group_GUID_ExternGUID_pair)
         Dim _pair As Group_GUID_ExternGUID_pair

         ' Contacts are handled in file order; the pair list caches group lookups, so each
         ' distinct group ExternGUID reaches the database once.
         For Each _contact In _contacts
            ' Missing braces are added so the value takes the braced form of the predefined group
            ' IDs. For example, abc becomes {abc}, {abc also becomes {abc}, and an empty value
            ' stays empty.
            If _contact.ExternGUID > "" Then
               If Not _contact.ExternGUID.StartsWith("{") Then _contact.ExternGUID = $"{{{_contact.ExternGUID}"
               If Not _contact.ExternGUID.EndsWith("}") Then _contact.ExternGUID &= "}"
            End If

            ' Find compares the normalized value, so lines holding abc and {abc} share one lookup.
            _pair = _pairList.Find(Function(x) x.ExternGUID = _contact.ExternGUID)
            If _pair Is Nothing Then
               ' Whatever GetGroupGUID returns is cached and reused for every later contact with
               ' the same value.
               _contact.GroupGUID = Queries2.Contacts.GetGroupGUID(_schemeGUID, _contact.ExternGUID)
               _pairList.Add(New Group_GUID_ExternGUID_pair With {.GUID = _contact.GroupGUID, .ExternGUID = _contact.ExternGUID})
            Else
               _contact.GroupGUID = _pair.GUID
            End If

            ' Once the group is resolved, the field-0 value is replaced by a new GUID, so each
            ' imported contact gets its own ExternGUID.
            _contact.ExternGUID = HelpersObnorelPublic.Common.NewGUID_Registry()
         Next

         Queries2.Contacts.ImportContacts(_contacts)
      End If

      ' Both grids rebind so they show the imported data; this also happens when the file held no
      ' records.
      Me.gGrid.Rebind()
      Me.cGrid.Rebind()
   End Sub

   ''' <summary>
   ''' Merges an XML contact file into the scheme. Each Group row is matched by its ID against the
   ''' existing group ExternGUIDs, and each of its ContactItem rows against the contact ExternGUIDs.
   ''' New groups and contacts are saved; existing ones are saved again under their current GUIDs
   ''' only when the overwrite box is checked.
   ''' </summary>
   Private Sub ImportXML(stream As Stream)
      ' Reads the checkbox from the raw form post, where a checked box sends on and an unchecked
      ' one sends nothing.
      Dim _overwriteData As Boolean = Request.Form.Get(cBox_overwrite.UniqueID) = "on"
      Dim _xds As DataSet

      _xds = Data.XmlToDataset(stream)

      Dim _schemeGUID As String = Me.hid_SchemeGUID.Value
      Dim _ds As DataSet

      ' A file without a Group table imports nothing, but the grids still rebind.
      If _xds.Tables.Contains("Group") Then
         ' The scheme's current, unfiltered data, used only to tell new IDs from existing ones.
         _ds = Queries2.Contacts.GetContacts(_schemeGUID, _dmContacts, _dmGroups, _dmProxies, Nothing)

         With _xds.Tables("Group")
            Dim _dr_groups_currentDB() As DataRow
            Dim _dr_contacts_currentDB() As DataRow

            Dim _dr_groups_currentXML As DataRow
            Dim _dr_contacts_currentXML As DataRow

            Dim _groupID As String
            Dim _groupExternGUID As String
            Dim _groupGuid As String

            Dim _designation As String

            Dim _contactID As String
            Dim _contactExternGUID As String
            Dim _contactGuid As String

            Dim _bool_persistent_encoded As Integer
            Dim _bool_readonly_encoded As Integer
            Dim _bool_expanded_encoded As Integer

            Dim _dr_contacts_childRows() As DataRow

            For Each _dr_groups_currentXML In .Rows

               ' Group_id links this group row to its ContactItem rows; ID is the group's
               ' ExternGUID.
               _groupID = _dr_groups_currentXML.Item("Group_id")
               _groupExternGUID = _dr_groups_currentXML.Item("ID")
               _dr_groups_currentDB = _ds.Tables(_dmGroups).Select($"ExternGUID='{_groupExternGUID}'")

               ' A new GUID is drawn for each group and replaced by the stored GUID when the
               ' ExternGUID already exists, so the contacts below always get a group GUID.
               _groupGuid = HelpersObnorelPublic.Common.NewGUID(32)
               If _dr_groups_currentDB.Length > 0 Then _groupGuid = _dr_groups_currentDB(0)(_i_GUID)

               ' Optional attributes fall back to Persistent 0, ReadOnly 1 and Expanded 0 when the
               ' file lacks that column.
               If _overwriteData Or _dr_groups_currentDB.Length = 0 Then
                  _bool_persistent_encoded = 0
                  If .Columns.Contains("Persistent") Then
                     ' CBool converts the attribute value, and the flag is stored as 1 or 0.
                     _bool_persistent_encoded = IIf(CBool(_dr_groups_currentXML.Item("Persistent")), 1, 0)
                  End If

                  _bool_readonly_encoded = 1
                  If .Columns.Contains("ReadOnly") Then
                     _bool_readonly_encoded = IIf(CBool(_dr_groups_currentXML.Item("ReadOnly")), 1, 0)
                  End If

                  _bool_expanded_encoded = 0
                  If .Columns.Contains("Expanded") Then
                     _bool_expanded_encoded = IIf(CBool(_dr_groups_currentXML.Item("Expanded")), 1, 0)
                  End If

                  _designation = ""
                  If .Columns.Contains(_i_designation) Then
                     _designation = _dr_groups_currentXML.Item(_i_designation)
                  End If

                  ' The six predefined ExternGUIDs replace any designation in the file with a
                  ' fixed name; for example, the ID ending in 3 becomes Family.
                  Select Case _groupExternGUID
                     Case "{00000000-0000-0000-0001-000000000001}"
                        _designation = "User"

                     Case "{00000000-0000-0000-0001-000000000002}"
                        _designation = "Friends"

                     Case "{00000000-0000-0000-0001-000000000003}"
                        _designation = "Family"

                     Case "{00000000-0000-0000-0001-000000000004}"
                        _designation = "Business"

                     Case "{00000000-0000-0000-0001-000000000005}"
                        _designation = "Private"

                     Case "{00000000-0000-0000-0001-000000000006}"
                        _designation = "Leisure time"

                  End Select

                  Queries2.Contacts.SaveGroup(_groupGuid, _groupExternGUID, _schemeGUID, _bool_persistent_encoded, _bool_readonly_encoded, _bool_expanded_encoded, _designation)
               End If

               ' Contacts are still walked for an existing group that was not saved again, and
               ' they are filed under that group's stored GUID.
               _dr_contacts_childRows = _xds.Tables("ContactItem").Select($"Group_id={_groupID}")
               For Each _dr_contacts_currentXML In _dr_contacts_childRows
                  ' ContactItem_id links a contact to its BuddyInfo rows.
                  _contactID = If(_xds.Tables("ContactItem").Columns.Contains("ContactItem_id"), _dr_contacts_currentXML.Item("ContactItem_id"), "")
                  _contactExternGUID = _dr_contacts_currentXML.Item("ID")
                  _dr_contacts_currentDB = _ds.Tables(_dmContacts).Select($"ExternGUID='{_contactExternGUID}'")

                  ' The same rule as for groups applies: a contact is written when it is new or
                  ' overwrite is on, and an existing one keeps its stored GUID.
                  If _overwriteData Or _dr_contacts_currentDB.Length = 0 Then

                     _contactGuid = HelpersObnorelPublic.Common.NewGUID(32)
                     If _dr_contacts_currentDB.Length > 0 Then _contactGuid = _dr_contacts_currentDB(0)(_i_GUID)

                     Dim _contact_persistent_encoded As Integer = 0
                     ' Contact flags are converted with CInt directly, unlike the group flags,
                     ' which go through CBool.
                     If _xds.Tables("ContactItem").Columns.Contains("Persistent") Then _contact_persistent_encoded = CInt(_dr_contacts_currentXML.Item("Persistent"))

                     Dim _contact_readonly_encoded As Integer = 1
                     If _xds.Tables("ContactItem").Columns.Contains("ReadOnly") Then _contact_readonly_encoded = CInt(_dr_contacts_currentXML.Item("ReadOnly"))

                     Dim _firstName As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains(_i_firstname) Then _firstName = _dr_contacts_currentXML.Item(_i_firstname)

                     Dim _lastName As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains(_i_lastname) Then _lastName = _dr_contacts_currentXML.Item(_i_lastname)

                     Dim _company As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains("company") Then _company = _dr_contacts_currentXML.Item("company")

                     Dim _position As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains(_i_position) Then _position = _dr_contacts_currentXML.Item(_i_position)

                     Dim _eMail As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains("Email") Then _eMail = _dr_contacts_currentXML.Item("Email")

                     Dim _webSite As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains("WebSite") Then _webSite = _dr_contacts_currentXML.Item("WebSite")

                     Dim _street As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains("Street") Then _street = _dr_contacts_currentXML.Item("Street")

                     Dim _zip As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains("Zip") Then _zip = _dr_contacts_currentXML.Item("Zip")

                     Dim _city As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains("City") Then _city = _dr_contacts_currentXML.Item("City")

                     Dim _country As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains("Country") Then _country = _dr_contacts_currentXML.Item("Country")

                     ' Missing values default to SDI -1, account slot -99 and presence 0, so a
                     ' contact without BuddyInfo still saves.
                     Dim _sdi As Integer = -1
                     If _xds.Tables("ContactItem").Columns.Contains(_i_SDI) Then _sdi = _dr_contacts_currentXML.Item(_i_SDI)

                     Dim _phone1 As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains(_i_phone1) Then _phone1 = _dr_contacts_currentXML.Item(_i_phone1)

                     Dim _phone2 As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains(_i_phone2) Then _phone2 = _dr_contacts_currentXML.Item(_i_phone2)

                     Dim _phone3 As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains(_i_phone3) Then _phone3 = _dr_contacts_currentXML.Item(_i_phone3)

                     Dim _phone4 As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains(_i_phone4) Then _phone4 = _dr_contacts_currentXML.Item(_i_phone4)

                     Dim _remark As String = ""
                     If _xds.Tables("ContactItem").Columns.Contains("xxx") Then _remark = _dr_contacts_currentXML.Item("Remark")

                     Dim _contact_entity As String = ""
                     Dim _contact_accountSlot As Integer = -99
                     Dim _contact_isPresenceRelevant As Integer = 0

                     ' Only the first BuddyInfo row of a contact is read.
                     Dim _dr_buddys() As DataRow = If(_xds.Tables.Contains("BuddyInfo"), _xds.Tables("BuddyInfo").Select($"ContactItem_id={_contactID}"), New DataRow() {})
                     If _dr_buddys.Length > 0 Then
                        If _xds.Tables("BuddyInfo").Columns.Contains(_i_entity) Then _contact_entity = _dr_buddys(0).Item(_i_entity)
                        If _xds.Tables("BuddyInfo").Columns.Contains(_i_accountSlot) Then _contact_accountSlot = _dr_buddys(0).Item(_i_accountSlot)
                        If _xds.Tables("BuddyInfo").Columns.Contains("IsPresenceRelevant") Then _contact_isPresenceRelevant = _dr_buddys(0).Item("IsPresenceRelevant")
                     End If


                     ' Arguments are passed by position, in the same order that SaveContact uses
                     ' further down.
                     Queries2.Contacts.SaveContact(_contactGuid,
                                                   _contactExternGUID, _schemeGUID, _groupGuid,
                                                   _contact_persistent_encoded, _contact_readonly_encoded,
                                                   _firstName, _lastName, _company, _position, _sdi, _street, _zip, _city, _country, _phone1, _phone2, _phone3, _phone4, _contact_entity, _contact_accountSlot, _contact_isPresenceRelevant, _remark)
                  End If
               Next
            Next
         End With
      End If

      Me.gGrid.Rebind()
      Me.cGrid.Rebind()
   End Sub

   ''' <summary>
   ''' Imports only the first uploaded file and picks the parser by extension without regard to
   ''' case, so .CSV and .csv both go to ImportCSV. Any other extension shows a dialog and imports
   ''' nothing.
   ''' </summary>
   Protected Sub btn_import_Click(sender As Object, e As ImageClickEventArgs) Handles btn_import.Click
      Dim _file As System.Web.HttpFileCollection = Request.Files
      Dim _fileName As String

      ' Nothing is done when the request carries no files.
      If _file.Count = 0 Then Return

      _fileName = _file(0).FileName

      If _fileName.ToLower.EndsWith(".csv") Then
         Me.ImportCSV(_file(0).InputStream)
      ElseIf _fileName.ToLower.EndsWith(".xml") Then
         Me.ImportXML(_file(0).InputStream)
      Else
         DialogBox.ShowDialogBox("Plase select a .XML or .CSV file for import", False, 0)
      End If
   End Sub

   ''' <summary>
   ''' Builds the filter from the raw posted dropdown and textbox values and stores it in vars. From
   ''' there Page_Unload persists it, cGrid_NeedDataSource uses it on the rebind, and LoadObjects
   ''' restores it on later requests. The clear button is then enabled on the client.
   ''' </summary>
   Protected Sub btn_setFilter_Click(sender As Object, e As ImageClickEventArgs) Handles btn_setFilter.Click
      vars.filterContacts = New Consts.Filter.Contacts(Request.Form.Get(dd_filter.UniqueID), Request.Form.Get(tBox_filter.UniqueID), Request.Form.Get(dd_filterGroup.UniqueID))
      cGrid.Rebind()
      btn_clearFilter.OnClientClick = "return true"
   End Sub

   ''' <summary>
   ''' Replaces the stored filter with an empty one, resets the three inputs to blank text and their
   ''' first entries, rebinds cGrid, and disables the clear button again until a filter is set.
   ''' </summary>
   Protected Sub btn_clearFilter_Click(sender As Object, e As ImageClickEventArgs) Handles btn_clearFilter.Click
      vars.filterContacts = New Consts.Filter.Contacts

      tBox_filter.Text = ""
      dd_filter.SelectedIndex = 0
      dd_filterGroup.SelectedIndex = 0

      cGrid.Rebind()
      btn_clearFilter.OnClientClick = "return false"
   End Sub
#End Region

#Region "GRID GROUPS"
   ''' <summary>
   ''' Calls _initPage itself because it needs _rightEdit and the localized headers and can run
   ''' before Page_Init. It builds hidden GUID and ExternGUID columns, the designation column, and
   ''' the edit and delete buttons.
   ''' </summary>
   Protected Sub gGrid_Init(sender As Object, e As EventArgs) Handles gGrid.Init
      Me._initPage()

      HelpersObnorelTelerik.RadGrid.SetGeneralSettings(gGrid, True, "Default", 0, 0)
      HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()

      HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
      HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
      HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
      HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"

      _gridColsG.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_GUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsG.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ExternGUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsG.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_designation, True, _h_designation, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))

      ' The edit column's visibility follows the edit right, while the delete column is always
      ' visible.
      _gridColsG.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_editG, _rightEdit, 1, Telerik.Web.UI.GridButtonColumnType.ImageButton, _t_editG))
      _gridColsG.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_deleteG, True, "", 1, Telerik.Web.UI.GridButtonColumnType.ImageButton, _t_deleteG, _a_deleteG, "ico16_delete.png"))

      HelpersObnorelTelerik.RadGrid.RenderTableView(gGrid.MasterTableView, _gridColsG)

      With gGrid.MasterTableView
         ' Both keys are needed: GUID for delete and save, and ExternGUID to spot predefined
         ' groups and to pass to SaveGroup.
         .DataKeyNames = New String() {_i_GUID, _i_ExternGUID}
         ' Only agents with edit rights get the add-new command row.
         .CommandItemDisplay = IIf(_rightEdit, GridCommandItemDisplay.Top, GridCommandItemDisplay.None)
         .EditMode = GridEditMode.EditForms
      End With
   End Sub

   ''' <summary>
   ''' Loads the scheme's groups; cGrid is hidden while there are none, since contacts are filed
   ''' under a group.
   ''' </summary>
   Protected Sub gGrid_NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs) Handles gGrid.NeedDataSource
      Dim _groups As DataTable = Queries2.Contacts.GetGroups(hid_SchemeGUID.Value)

      gGrid.DataSource = _groups
      Me.cGrid.Visible = _groups.Rows.Count > 0
   End Sub

   Protected Sub gGrid_ColumnCreated(sender As Object, e As GridColumnCreatedEventArgs) Handles gGrid.ColumnCreated
      HelpersObnorelTelerik.RadGrid.RenderColumnCreated(_gridColsG, e.OwnerTableView.Columns)
   End Sub

   ''' <summary>
   ''' Adds the add-new button to the command row and, for predefined groups, empties the edit and
   ''' delete cells so those groups cannot be changed from the grid.
   ''' </summary>
   Protected Sub gGrid_ItemCreated(sender As Object, e As GridItemEventArgs) Handles gGrid.ItemCreated
      If TypeOf e.Item Is GridCommandItem Then
         HelpersObnorelTelerik.RadGrid.RenderCommandRow(e.Item, _t_addNewG, "", "ico32_add.png")
      ElseIf TypeOf e.Item Is GridDataItem AndAlso Array.IndexOf(Me._predefGroups, HelpersObnorelTelerik.RadGrid.GetKeyValue(e.Item, _i_ExternGUID)) > -1 Then
         DirectCast(e.Item, GridDataItem)(Me._c_editG).Controls.Clear()
         DirectCast(e.Item, GridDataItem)(Me._c_deleteG).Controls.Clear()

      End If
   End Sub

   ''' <summary>
   ''' Only rows in edit mode are adjusted: the edit cell gets a fixed 35-pixel width and the
   ''' designation textbox is widened to 40 characters.
   ''' </summary>
   Protected Sub gGrid_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles gGrid.ItemDataBound
      If Not TypeOf e.Item Is GridDataItem Then Return

      Dim _item As GridDataItem = DirectCast(e.Item, GridDataItem)

      If Not _item.IsInEditMode Then Return

      _item(_c_editG).Width = Unit.Pixel(35)
      Dim _tBox As WebControls.TextBox = DirectCast(DirectCast(_item, GridEditableItem).EditManager.GetColumnEditor(_i_designation), GridTextBoxColumnEditor).TextBoxControl
      _tBox.Columns = 40
   End Sub

   Protected Sub gGrid_ItemCommand(source As Object, e As GridCommandEventArgs) Handles gGrid.ItemCommand
      Dim _delete As Boolean = False
      Dim _guid As String = ""

      ' The row GUID is read only for data rows; the command row has ItemIndex -1 and leaves it
      ' empty.
      If e.Item.ItemIndex > -1 Then _guid = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable)(Me._i_GUID)

      Select Case e.CommandName
         ' Starting an insert first closes any open edit form, so only one form shows; Return
         ' leaves the rest to the grid.
         Case "InitInsert"
            e.Item.OwnerTableView.OwnerGrid.EditIndexes.Clear()
            Return

         Case Me._c_editG
            ' Starting an edit closes an open insert form.
            e.Item.OwnerTableView.IsItemInserted = False

         Case "PerformInsert", "Update"
            ' After a successful save, cGrid is shown and rebound if it was hidden for lack of
            ' groups.
            If Me.SaveGroup(e.Item) Then
               If Not cGrid.Visible Then
                  Me.cGrid.Visible = True
                  Me.cGrid.Rebind()
               End If
            End If

         Case Me._c_deleteG
            ' Deletes the group row by GUID from the group table; the result decides whether
            ' anything refreshes.
            _delete = Queries2.Common.DELETE_FROM_TABLE("page_contacts.gGrid_ItemCommand()", AutoprovConsts.dbTables.Contact_groups, _guid, Me._i_GUID)

      End Select

      ' After a delete, the group list, the group filter dropdown and a confirmation dialog are
      ' refreshed.
      If _delete Then
         e.Item.OwnerTableView.Rebind()
         Me.BindDD_FilterGroups()

         DialogBox.ShowDialogBox(Me._t_deletedG, True, 3)
      End If
   End Sub
#End Region

#Region "GRID Contacts"
   ''' <summary>
   ''' Uses _rightEdit and the localized strings that _initPage sets. GroupGUID shows the Groups
   ''' designation and AccountSlot shows the Proxies text, both looked up in the same DataSet.
   ''' </summary>
   Protected Sub cGrid_Init(sender As Object, e As EventArgs) Handles cGrid.Init
      HelpersObnorelTelerik.RadGrid.SetGeneralSettings(cGrid, True, "Default", 0, 0)
      HelpersObnorelTelerik.Style.RadGrid.SetStyle_Autoprov()

      HelpersObnorelTelerik.RadGrid.ImgFolder = Consts.URLs.Images.FolderPath
      HelpersObnorelTelerik.RadGrid.ImgURLEdit = "ico16_edit.png"
      HelpersObnorelTelerik.RadGrid.ImgURLUpdate = "ico16_update.png"
      HelpersObnorelTelerik.RadGrid.ImgURLCancel = "ico16_cancel.png"

      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_GUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_ExternGUID, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_SDI, False, "", 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_editC, _rightEdit, 30, GridButtonColumnType.ImageButton, _t_editC))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_groupGUID, True, _h_group, 0, _dmGroups, _i_GUID, _i_designation, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_firstname, True, _h_firstname, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_lastname, True, _h_lastname, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_company, True, _h_company, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_position, True, _h_position, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phone1, True, _h_phone1, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phone2, True, _h_phone2, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phone3, True, _h_phone3, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_phone4, True, _h_phone4, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_bool_isPresenceRelevant, True, _h_isPresenceRelevant, 1))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_entity, True, _h_entity, 0, HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_i_accountSlot, True, _h_accountSlot, 0, _dmProxies, "value", "text", HorizontalAlign.NotSet, HorizontalAlign.NotSet))
      _gridColsC.Add(New HelpersObnorelTelerik.RadGrid.GridColumn(_c_deleteC, True, "", 1, Telerik.Web.UI.GridButtonColumnType.ImageButton, _t_deleteC, _a_deleteC, "ico16_delete.png"))
      HelpersObnorelTelerik.RadGrid.RenderTableView(cGrid.MasterTableView, _gridColsC)

      With cGrid.MasterTableView
         ' The data source is the whole DataSet; DataMember picks the Contacts table, and the
         ' lookup columns read the other two tables.
         .DataMember = _dmContacts
         ' SDI is a data key, so ItemDataBound can read it although its column is hidden.
         .DataKeyNames = New String() {_i_GUID, _i_ExternGUID, _i_SDI}
         .CommandItemDisplay = CType(IIf(_rightEdit, GridCommandItemDisplay.Top, GridCommandItemDisplay.None), Telerik.Web.UI.GridCommandItemDisplay)
         ' Inserts and edits open contact.ascx in a popup; cGrid_ItemCommand reads that control's
         ' hid_PageValidator field.
         .EditMode = GridEditMode.PopUp

         .EditFormSettings.EditFormType = Telerik.Web.UI.GridEditFormType.WebUserControl
         .EditFormSettings.UserControlName = "../../editor/phone_params/contact.ascx"

         .AllowPaging = True
         .PagerStyle.Mode = GridPagerMode.NextPrevAndNumeric
         .PagerStyle.Position = GridPagerPosition.Top

         .AllowSorting = True
         .AllowMultiColumnSorting = True
      End With

      With cGrid
         .ShowGroupPanel = True

         .MasterTableView.GroupLoadMode = GridGroupLoadMode.Client
         .MasterTableView.GroupsDefaultExpanded = True

         .GroupingSettings.ShowUnGroupButton = True
         .ClientSettings.AllowDragToGroup = True
      End With

      ' Groups rows by GroupGUID by default; the header would show the GUID, so
      ' cGrid_ItemDataBound replaces it with the designation.
      Dim _gridGroupByExpr As New Telerik.Web.UI.GridGroupByExpression
      Dim _gridGroupByField As New Telerik.Web.UI.GridGroupByField

      _gridGroupByField = New Telerik.Web.UI.GridGroupByField With {.FieldName = _i_groupGUID, .HeaderText = _h_group, .HeaderValueSeparator = "&nbsp;"}
      _gridGroupByExpr.SelectFields.Add(_gridGroupByField)

      _gridGroupByField = New Telerik.Web.UI.GridGroupByField With {.FieldName = _i_groupGUID}
      _gridGroupByField.SetSortOrder(2)
      _gridGroupByExpr.GroupByFields.Add(_gridGroupByField)

      cGrid.MasterTableView.GroupByExpressions.Add(_gridGroupByExpr)
   End Sub

   Protected Sub cGrid_NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs) Handles cGrid.NeedDataSource
      ' Passes the session filter, so setting or clearing the filter changes what this returns.
      cGrid.DataSource = Queries2.Contacts.GetContacts(Me.hid_SchemeGUID.Value, _dmContacts, _dmGroups, _dmProxies, vars.filterContacts)
   End Sub

   Protected Sub cGrid_ColumnCreated(sender As Object, e As GridColumnCreatedEventArgs) Handles cGrid.ColumnCreated
      HelpersObnorelTelerik.RadGrid.RenderColumnCreated(_gridColsC, e.OwnerTableView.Columns)
   End Sub

   Protected Sub cGrid_ItemCreated(sender As Object, e As GridItemEventArgs) Handles cGrid.ItemCreated
      If TypeOf e.Item Is GridCommandItem Then HelpersObnorelTelerik.RadGrid.RenderCommandRow(e.Item, _t_addNewC, "", "ico32_add.png")
   End Sub

   ''' <summary>
   ''' Group headers get their designation looked up by GUID in the Groups table, and data rows are
   ''' styled according to edit mode.
   ''' </summary>
   Protected Sub cGrid_ItemDataBound(sender As Object, e As GridItemEventArgs) Handles cGrid.ItemDataBound
      If TypeOf e.Item Is GridGroupHeaderItem Then
         Dim _groupHeaderItem As GridGroupHeaderItem = CType(e.Item, GridGroupHeaderItem)
         Dim _dRowView As DataRowView = CType(e.Item.DataItem, DataRowView)
         Dim _groups As DataTable = DirectCast(e.Item.OwnerTableView.DataSource, DataSet).Tables(_dmGroups)

         ' The first field of the header's data item is the grouped GroupGUID; an unknown GUID
         ' leaves the header text unchanged.
         Dim _dr() As DataRow = _groups.Select($"GUID='{CStr(_dRowView(0))}'")

         If _dr.Length > 0 Then
            _groupHeaderItem.DataCell.Text = CStr(_dr(0).Item(_i_designation))
         End If

         Exit Sub
      End If

      If Not TypeOf e.Item Is GridDataItem Then Return

      Dim _item As GridDataItem = DirectCast(e.Item, GridDataItem)

      ' In edit mode the editor textboxes get fixed widths: 16 characters for most fields and 32
      ' for company.
      If _item.IsInEditMode Then
         _item(_c_editC).Width = Unit.Pixel(35)
         Dim _gridEditableItem As GridEditableItem = _item
         Dim _gridEditManager As GridEditManager = _gridEditableItem.EditManager

         DirectCast(_gridEditManager.GetColumnEditor(_i_firstname), GridTextBoxColumnEditor).TextBoxControl.Columns = 16
         DirectCast(_gridEditManager.GetColumnEditor(_i_lastname), GridTextBoxColumnEditor).TextBoxControl.Columns = 16
         DirectCast(_gridEditManager.GetColumnEditor(_i_company), GridTextBoxColumnEditor).TextBoxControl.Columns = 32
         DirectCast(_gridEditManager.GetColumnEditor(_i_position), GridTextBoxColumnEditor).TextBoxControl.Columns = 16

         DirectCast(_gridEditManager.GetColumnEditor(_i_phone1), GridTextBoxColumnEditor).TextBoxControl.Columns = 16
         DirectCast(_gridEditManager.GetColumnEditor(_i_phone2), GridTextBoxColumnEditor).TextBoxControl.Columns = 16
         DirectCast(_gridEditManager.GetColumnEditor(_i_phone3), GridTextBoxColumnEditor).TextBoxControl.Columns = 16
         DirectCast(_gridEditManager.GetColumnEditor(_i_phone4), GridTextBoxColumnEditor).TextBoxControl.Columns = 16
         DirectCast(_gridEditManager.GetColumnEditor(_i_entity), GridTextBoxColumnEditor).TextBoxControl.Columns = 16
      Else
         ' Otherwise SDI picks the phone cell that gets the alertGreen style and icon padding: 0
         ' marks Phone1, 1 Phone2, 2 Phone3 and 3 Phone4. Any other value, such as the -1 an XML
         ' import may store, marks none.
         Dim _sdi As Integer = CType(HelpersObnorelTelerik.RadGrid.GetKeyValue(_item, _i_SDI), Integer)
         If _sdi = 0 Then
            _item(_i_phone1).Style.Add("padding-left", "22px !important")
            _item(_i_phone1).Style.Add("background-position-y", "25%")
            _item(_i_phone1).CssClass = "alertGreen"
         End If

         If _sdi = 1 Then
            _item(_i_phone2).Style.Add("padding-left", "22px !important")
            _item(_i_phone2).Style.Add("background-position-y", "25%")
            _item(_i_phone2).CssClass = "alertGreen"
         End If

         If _sdi = 2 Then
            _item(_i_phone3).Style.Add("padding-left", "22px !important")
            _item(_i_phone3).Style.Add("background-position-y", "25%")
            _item(_i_phone3).CssClass = "alertGreen"
         End If

         If _sdi = 3 Then
            _item(_i_phone4).Style.Add("padding-left", "22px !important")
            _item(_i_phone4).Style.Add("background-position-y", "25%")
            _item(_i_phone4).CssClass = "alertGreen"
         End If
      End If
   End Sub

   ''' <summary>
   ''' Follows the same flow as gGrid_ItemCommand, except that inserts and updates are handled by
   ''' the popup control.
   ''' </summary>
   Protected Sub cGrid_ItemCommand(source As Object, e As GridCommandEventArgs) Handles cGrid.ItemCommand
      Dim _delete As Boolean = False
      Dim _guid As String = ""

      If e.Item.ItemIndex > -1 Then _guid = CType(e.Item.OwnerTableView.DataKeyValues(e.Item.ItemIndex), Hashtable)(Me._i_GUID)

      Select Case e.CommandName
         Case "InitInsert"
            e.Item.OwnerTableView.OwnerGrid.EditIndexes.Clear()
            Return

         Case Me._c_editC
            e.Item.OwnerTableView.IsItemInserted = False

         Case "PerformInsert", "Update"
            ' When the popup control has set hid_PageValidator to cancel, cancelling the event
            ' stops the grid from finishing the insert or update.
            If CType(e.Item.FindControl("EditFormControl").FindControl("hid_PageValidator"), HiddenField).Value = "cancel" Then e.Canceled = True

         Case Me._c_deleteC
            ' Deletes the contact row by GUID; on success the grid rebinds and shows the deleted
            ' message.
            _delete = Queries2.Common.DELETE_FROM_TABLE("page_contacts.cGrid_ItemCommand()", AutoprovConsts.dbTables.Contacts, _guid, Me._i_GUID)

      End Select

      If _delete Then
         e.Item.OwnerTableView.Rebind()

         DialogBox.ShowDialogBox(Me._t_deletedC, True, 3)
      End If
   End Sub
#End Region

#Region "SAVE NEW/UPDATED RECORDS"
   ''' <summary>
   ''' Saves the group from the edit form. GUID and ExternGUID come from the data keys and the new
   ''' designation from the form values, with flags fixed at presence 0, read-only 1 and expanded 0.
   ''' The return value tells gGrid_ItemCommand whether to reveal cGrid.
   ''' </summary>
   Private Function SaveGroup(dItem As GridItem) As Boolean
      Dim _message As String
      Dim _groupGUID As String

      Dim _values As New Hashtable
      dItem.OwnerTableView.ExtractValuesFromItem(_values, CType(dItem, GridEditableItem))

      _groupGUID = HelpersObnorelTelerik.RadGrid.GetKeyValue(dItem, _i_GUID)

      ' Holds the row's ExternGUID key and fills the ExternGUID position of the SaveGroup call,
      ' the same position ImportXML uses.
      Dim _designation As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(dItem, _i_ExternGUID)
      Dim _presenceActive As Integer = 0
      Dim _readOnly As Integer = 1
      Dim _expanded As Integer = 0

      Dim _designation_new As String = _values.Item(_i_designation)

      Dim _success As Boolean = False
      Dim _refreshMessages As New ArrayList

      ' An empty designation counts as success without a database call.
      If _designation_new = "" Then _success = True

      If Not _success Then
         _success = Queries2.Contacts.SaveGroup(_groupGUID, _designation, Me.hid_SchemeGUID.Value, _presenceActive, _readOnly, _expanded, _designation_new)
      End If

      ' Any collected messages are joined with <br> into one dialog after a successful save.
      If _success And _refreshMessages.Count > 0 Then
         Dim _msg As String = ""

         For Each _message In _refreshMessages
            If _msg > "" Then _msg &= "<br>"
            _msg &= _message
         Next

         DialogBox.ShowDialogBox(_msg, False, 0)
      End If

      Return _success
   End Function

   ''' <summary>
   ''' Saves a contact from the grid's edit values. It keeps GUID and ExternGUID from the data keys
   ''' and passes persistent 0, read-only 1, SDI 0 and empty address fields, in the same argument
   ''' order ImportXML uses.
   ''' </summary>
   Private Function SaveContact(dItem As GridItem) As Boolean
      Dim _message As String
      Dim _firstname As String
      Dim _lastname As String
      Dim _company As String
      Dim _groupGUID As String
      Dim _position As String
      Dim _entity As String
      Dim _accountSlot As Integer
      Dim _isPresenceRelevant As Integer

      Dim _values As New Hashtable
      dItem.OwnerTableView.ExtractValuesFromItem(_values, CType(dItem, GridEditableItem))
      Dim _contactGUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(dItem, _i_GUID)
      Dim _externGUID As String = HelpersObnorelTelerik.RadGrid.GetKeyValue(dItem, _i_ExternGUID)

      _groupGUID = _values.Item(_i_groupGUID)
      _firstname = _values.Item(_i_firstname)
      _lastname = _values.Item(_i_lastname)
      _company = _values.Item(_i_company)
      _position = _values.Item(_i_position)

      Dim _number1 As String = _values.Item(_i_phone1)
      Dim _number2 As String = _values.Item(_i_phone2)
      Dim _number3 As String = _values.Item(_i_phone3)
      Dim _number4 As String = _values.Item(_i_phone4)

      _entity = _values.Item(_i_entity)
      ' CInt converts the account slot, and the presence value becomes 1 when CBool reads it as
      ' True, otherwise 0.
      _accountSlot = CInt(_values.Item(_i_accountSlot))
      _isPresenceRelevant = CInt(IIf(CBool(_values.Item(_i_bool_isPresenceRelevant)), 1, 0))

      Dim _remark As String = ""
      Dim _success As Boolean
      Dim _refreshMessages As New ArrayList

      _success = False

      ' The save runs once, and its result is returned.
      If Not _success Then _success = Queries2.Contacts.SaveContact(_contactGUID, _externGUID, Me.hid_SchemeGUID.Value,
                                                                    _groupGUID, 0, 1,
                                                                    _firstname, _lastname, _company, _position, 0,
                                                                    "", "", "", "",
                                                                    _number1, _number2, _number3, _number4,
                                                                    _entity, _accountSlot, _isPresenceRelevant, _remark)

      If _success And _refreshMessages.Count > 0 Then
         Dim _msg As String = ""

         For Each _message In _refreshMessages
            If _msg > "" Then _msg &= "<br>"
            _msg &= _message
         Next

         DialogBox.ShowDialogBox(_msg, False, 0)
      End If

      Return _success
   End Function
#End Region

#Region "RADTABSTRIP START"
   ''' <summary>
   ''' Binds the tab strip to rMultiPage and calls the client function radWin_ResizeFrame on each
   ''' tab change.
   ''' </summary>
   Protected Sub rTabStrip_Init(sender As Object, e As EventArgs) Handles rTabStrip.Init
      With rTabStrip
         .Skin = "Default"
         .MultiPageID = rMultiPage.UniqueID
         .Orientation = TabStripOrientation.HorizontalTop
         .OnClientTabSelected = "radWin_ResizeFrame"
      End With

      ' The first tab is selected only on the first request, so a later selection survives
      ' postbacks.
      If Not IsPostBack And rTabStrip.Tabs.Count > 0 Then rTabStrip.Tabs(0).Selected = True
   End Sub

   Protected Sub rMultiPage_Init(sender As Object, e As EventArgs) Handles rMultiPage.Init
      ' Matches the tab strip: the first page view is selected only on the first request.
      If Not Me.IsPostBack And rMultiPage.PageViews.Count > 0 Then rMultiPage.PageViews(0).Selected = True
   End Sub
#End Region

#Region "Structures"
   ''' <summary>
   ''' Serialization shape of contact XML: Group elements with ID, Designation and Expanded
   ''' attributes, each holding ContactItem elements whose fields are attributes, plus a BuddyInfo
   ''' child element.
   ''' </summary>
   Public Class Structures
      Public Class xContacts
         <XmlElement("Group")> Public Property Groups As List(Of xGroup)

         Public Class xGroup
            <XmlAttribute("ID")> Public Property ID As String
            <XmlAttribute("Designation")> Public Property Designation As String
            <XmlAttribute("Expanded")> Public Property Expanded As Boolean
            <XmlElement("ContactItem")> Public Property ContactItem As List(Of xContactItem)
         End Class

         Public Class xContactItem
            <XmlAttribute("ID")> Public Property ID As String
            <XmlAttribute("FirstName")> Public Property FirstName As String
            <XmlAttribute("LastName")> Public Property LastName As String
            <XmlAttribute("Company")> Public Property Company As String
            <XmlAttribute("Position")> Public Property Position As String

            <XmlAttribute("EMail")> Public Property EMail As String
            <XmlAttribute("WebSite")> Public Property WebSite As String

            <XmlAttribute("Street")> Public Property Street As String
            <XmlAttribute("Zip")> Public Property Zip As String
            <XmlAttribute("City")> Public Property City As String
            <XmlAttribute("Country")> Public Property Country As String

            <XmlAttribute("Phone1")> Public Property Phone1 As String
            <XmlAttribute("Phone2")> Public Property Phone2 As String
            <XmlAttribute("Phone3")> Public Property Phone3 As String
            <XmlAttribute("Phone4")> Public Property Phone4 As String
            <XmlAttribute("Remark")> Public Property Remark As String
            <XmlAttribute("SDI")> Public Property SDI As Integer
            <XmlElement("BuddyInfo")> Public Property BuddyInfo As xBuddyInfo
         End Class

         ''' <summary>
         ''' Buddy data of a contact: entity, alias, account slot and two activity flags, written as
         ''' attributes.
         ''' </summary>
         Public Class xBuddyInfo
            <XmlAttribute("Entity")> Public Property Entity As String
            <XmlAttribute("EntityAlias")> Public Property EntityAlias As String
            <XmlAttribute("AccountSlot")> Public Property AccountSlot As Integer
            <XmlAttribute("IsPresenceActive")> Public Property IsPresenceActive As Boolean
            <XmlAttribute("IsBLFActive")> Public Property IsBLFActive As Boolean
         End Class

      End Class
   End Class
#End Region

#Region "ENUMS"
   ''' <summary>
   ''' Cache entry for ImportCSV that maps a normalized group ExternGUID to the GroupGUID returned
   ''' for it.
   ''' </summary>
   Private Class Group_GUID_ExternGUID_pair
      Public Property GUID As String
      Public Property ExternGUID As String
   End Class

   ''' <summary>
   ''' Values of the entries in the export and import format dropdowns that LoadObjects fills.
   ''' </summary>
   Public Enum ContactsExportTypes
      XML
      Text
   End Enum

   Public Enum ContactsImportTypes
      NinjaAutoprovisioning
      Outlook
   End Enum
#End Region

End Class
