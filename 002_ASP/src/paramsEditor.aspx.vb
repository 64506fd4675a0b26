Imports System.Resources
Imports AutoprovConsts
Imports AutoprovConsts.Paths
Imports AutoprovConsts.Application
Imports AutoprovLibs.v2
Imports HelpersAutoprov
Imports HelpersObnorelPublic
Imports HelpersObnorelPublic.Common
Imports HelpersObnorelPublic.Crypt
Imports HelpersObnorelPublic.FileManager
Imports HelpersObnorelPublic.Logger
Imports HelpersObnorelPublic.PageRights
Imports HelpersObnorelPublic.WebControls.Buttons

Partial Class editor_phone_params_paramsEditor
    Inherits Page

    ''' <summary>
    ''' Session state for the signed-in agent; _initPage loads it and Page_Unload writes it back to
    ''' the session.
    ''' </summary>
    Protected vars As SessionVars

    ''' <summary>
    ''' Guard flag: both rStrip_Init and rMultiPage_Init call _initPage, and this flag makes the
    ''' setup run once per request. It is reset to False when the template file cannot be read, so
    ''' rStrip_Init then stops before it builds any tabs.
    ''' </summary>
    Private _pageInitialized As Boolean = False

    Private _license As XLicense.Lic

    ''' <summary>
    ''' _rightShow and _rightEdit are taken from the agent's rights in _initPage. Page_Load can also
    ''' clear _rightEdit for branded schemes. _rightEdit decides the save icon, the client click
    ''' handler and whether btn_Save_Click does anything.
    ''' </summary>
    Private _rightShow As Boolean
    Private _rightEdit As Boolean

    ''' <summary>
    ''' This prefix goes in front of every group user control ID ("uc_" &amp; groupId).
    ''' btn_Save_Click rebuilds the same prefix to find the posted field names, so the two places
    ''' must stay in step.
    ''' </summary>
    Private Const _prefixUC As String = "uc_"

    Private _a_readFileException As String
    Private _a_dataSaved As String
    Private _a_maxProxiesFormat As String

    ''' <summary>
    ''' Both lists hold String() pairs {name, value} parsed by GetDbParams. _dbParams holds the
    ''' ordinary "name=value" lines. _skipList holds the pairs from the "\SkipList" line.
    ''' </summary>
    Private _dbParams As ArrayList
    Private _skipList As ArrayList

    ''' <summary>
    ''' Both tables come from XmlParams2: _templateGroups holds the group definitions and
    ''' _templateLists holds the list entries. Each group user control gets them, and the proxy
    ''' count is taken from _templateLists.
    ''' </summary>
    Private _templateGroups As DataTable
    Private _templateLists As DataTable

    Private a_html_noBaseParamsBrands As String

    ''' <summary>
    ''' Sets up the page once per request. It checks the session and rights, loads the texts and the
    ''' stored parameters, reads the template, and compares the stored proxy count with the
    ''' template's proxy count. It must finish before the tabs and page views are built in the Init
    ''' handlers.
    ''' </summary>
    Private Sub _initPage()
        If _pageInitialized Then Exit Sub
        _pageInitialized = True

        ' Check if session variables exist and if not redirect to error page
        vars = CType(Session("SessionVariables"), SessionVars)
        ' The page sends the user to the error page when there are no session variables or the
        ' agent GUID is empty.
        If vars Is Nothing OrElse vars.agent.GUID = "" Then Response.Redirect("../../editor/builder/error.aspx")
        ' Provided session variables have to be initialized
        Dim agent = vars.agent
        ' We can define rights required for every page instruction
        _rightShow = PageRights.HasRight(agent, Right.scheme_phone_params_16_show)
        ' HasPageRights is given both flags and the denial text, and it handles the case where the
        ' agent lacks the rights.
        _rightEdit = PageRights.HasRight(agent, Right.scheme_phone_params_16_edit)
        ' If required rights don't match page rights then clear (hide) visible page controls and exit
        HasPageRights(agent, _rightShow, _rightEdit, "You are not allowed to see this page!")

        ' The license decides whether branded template groups are read and shown.
        _license = DirectCast(Application("AppVarName_License"), XLicense.Lic)

        LoadLabels()
        ' GetDbParams must run before the loop below, because the loop reads the stored MaxProxies
        ' value from _dbParams.
        GetDbParams()

        ' The value defaults to 1 when no stored "\System\MaxProxies" line exists. Example: a
        ' stored line "\System\MaxProxies=3" sets it to "3".
        hid_MaxProxies.Value = CStr(1)

        For Each vals As String() In _dbParams
            If vals(0) = "\System\MaxProxies" Then
                hid_MaxProxies.Value = vals(1)
                Exit For
            End If
        Next vals

        ' read template data from xml-file
        Dim readError As String = ""
        ' readError comes back as an out value and is non-empty when the template file could not
        ' be read.
        _templateGroups = XmlParams2.getGroups(_license.enableBranding, True, readError)
        ' In this VB string comparison, readError > "" is true only for a non-empty string. On
        ' failure the page controls are cleared with the formatted message.
        If readError > "" Then
            Dim msg As String = String.Format(_a_readFileException, readError)
            PageRights.ClearPageControls(msg)
            _pageInitialized = False
            Exit Sub
        End If
        ' getLists is called without an error check. When it returns Nothing, the template proxy
        ' count below stays 1.
        _templateLists = XmlParams2.getLists()

        hid_MaxProxiesTemplate.Value = CStr(1)
        If _templateLists IsNot Nothing Then
            ' The template's proxy capacity is the number of list rows whose xwcg_list_Id is
            ' 'System_NumberOfProxies'. For example, three such rows give "3".
            hid_MaxProxiesTemplate.Value = CStr(_templateLists.Select("xwcg_list_Id='System_NumberOfProxies'").Length)
        End If

        Dim maxProxies As Integer = CInt(hid_MaxProxies.Value)
        Dim maxProxiesTemplate As Integer = CInt(hid_MaxProxiesTemplate.Value)

        ' When more proxies are stored than the template defines, a warning dialog shows the
        ' App_Data folder and the expected "base_params.xml" name. rStrip_Init still clamps the
        ' tab count to the smaller value.
        If maxProxies > maxProxiesTemplate Then
            Dim msg As String = String.Format(_a_maxProxiesFormat, Consts.ConfigManager.APP_DATA_FOLDER, "base_params.xml")
            ' Every backslash in the message is doubled before it reaches the dialog box. For
            ' example, a folder path C:\App_Data becomes C:\\App_Data.
            msg = Replace(msg, "\", "\\")
            Notification.DialogBox.ShowDialogBox(msg, False, 0)
        End If

        Scripts.RegisterFileHeader(Page, "~/js/tablednd.js", False)
        Styles.RegisterStyleFile(Page, Consts.URLs.CSS.ParamsEditor, False)
    End Sub

    ''' <summary>
    ''' On the first GET, this reads the scheme ID from the query, checks branding, shows the saved
    ''' notice and fills the hidden fields. On postbacks only the client script is registered again,
    ''' because the tabs and controls are rebuilt in the Init handlers.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then

            ' get scheme-id from query string or some other provided function
            hid_SchemeGUID.Value = Request.QueryString("sid")
            ' Without an "sid" query value the page controls are cleared and nothing else loads.
            If hid_SchemeGUID.Value = "" Then
                PageRights.ClearPageControls("")
                Exit Sub
            End If

            Dim scheme As Structures.DB.Scheme = Queries.Scheme.GetScheme(hid_SchemeGUID.Value, False, False)

            ' A branded scheme under a branding-enabled license needs at least one template group
            ' with IsBrand=1. If there is none, a caution dialog appears and editing is turned off
            ' for this request. LoadJS then blocks the save click.
            If scheme.isBrand AndAlso _license.enableBranding AndAlso _templateGroups.Select("IsBrand=1").Length = 0 Then
                Notification.DialogBox.ShowDialogBox(a_html_noBaseParamsBrands, False, 0)
                _rightEdit = False
            End If

            ' btn_Save_Click adds showInfobox=1 to its redirect after a successful save, so the
            ' "data saved" notice appears once after the reload.
            If Request.QueryString("showInfobox") = "1" Then Notification.DialogBox.ShowDialogBox(_a_dataSaved, True, 3)

            LoadObjects()
            LoadValues()
        End If

        LoadJS()

    End Sub

    Protected Sub Page_Unload(sender As Object, e As System.EventArgs) Handles Me.Unload
        ' The possibly changed session variables are written back at the end of every request.
        If vars IsNot Nothing Then Session("SessionVariables") = vars
    End Sub

    ''' <summary>
    ''' Builds and registers the client script. enableParam greys out the label cell and the input
    ''' cell next to the cell that holds the clicked choice. The save button handler either shows
    ''' the loading image or cancels the click with a dialog. A hover tooltip shows each "zclip"
    ''' element's zclip_copy text.
    ''' </summary>
    Private Sub LoadJS()
        Dim sb As New System.Text.StringBuilder
        Dim nl As String = Environment.NewLine

        sb.Append(nl & "function rStrip_TabSelected() {")
        sb.Append(nl & "    try { radWin_ResizeFrame() } catch(e) {};")
        sb.Append(nl & "}")

        sb.Append(nl & "function enableParam(element){")
        ' A parameter counts as disabled when the clicked element is the "phone value" radio, the
        ' "default value" radio, or an unchecked "always" checkbox. Each of these ids carries the
        ' parameter id after the shown prefix.
        sb.AppendFormat(nl & "  var disabled = (element.id.indexOf('{0}')>-1 || element.id.indexOf('{1}')>-1 || (element.id.indexOf('{2}')>-1 && element.checked==false)) ? 'disabled' : '';", "radPhoneValue_", "radDefaultValue_", "cBoxAlways_")
        sb.Append(nl & "    var $element = $(element);")
        sb.Append(nl & "    var $td = $element;")
        ' The script walks up from the clicked input to its table cell. Sibling 0 is then the
        ' label cell and sibling 1 the cell holding the value inputs.
        sb.Append(nl & "    while (!$td.is('td')) $td = $td.parent();")
        sb.Append(nl & "    if (disabled) {")
        sb.Append(nl & "        $td.siblings().eq(0).addClass('labelDisabled');")
        sb.Append(nl & "        $td.siblings().eq(1).children('input:text').attr('disabled', true).addClass('tBoxDisabled');")
        sb.Append(nl & "        $td.siblings().eq(1).children('input:password').attr('disabled', true).addClass('tBoxDisabled');")
        sb.Append(nl & "        $td.siblings().eq(1).children('textarea').attr('disabled', true).addClass('tBoxDisabled');")
        sb.Append(nl & "        $td.siblings().eq(1).children('input:checkbox').attr('disabled', true);")
        sb.Append(nl & "        $td.siblings().eq(1).children('select').attr('disabled', true).addClass('tBoxDisabled');")
        sb.Append(nl & "    } else {")
        sb.Append(nl & "        $td.siblings().eq(0).removeClass('labelDisabled');")
        sb.Append(nl & "        $td.siblings().eq(1).children('input:text').removeAttr('disabled').removeClass('tBoxDisabled');")
        sb.Append(nl & "        $td.siblings().eq(1).children('input:password').removeAttr('disabled').removeClass('tBoxDisabled');")
        sb.Append(nl & "        $td.siblings().eq(1).children('textarea').removeAttr('disabled').removeClass('tBoxDisabled');")
        sb.Append(nl & "        $td.siblings().eq(1).children('input:checkbox').removeAttr('disabled');")
        sb.Append(nl & "        $td.siblings().eq(1).children('select').removeAttr('disabled').removeClass('tBoxDisabled');")
        sb.Append(nl & "    }")
        sb.Append(nl & "}")

        sb.Append(nl & "$(function(){")
        ' The doubled braces in AppendFormat produce a literal "{" in the script.
        sb.AppendFormat(nl & "  $('#{0}').click(function(e){{", btn_Save.ClientID)
        ' With edit rights, the save button hides itself and the loading image appears while the
        ' postback runs. Without them, the click is cancelled on the client.
        If _rightEdit Then
            sb.Append(nl & "        $(this).hide();")
            sb.AppendFormat(nl & "  $('#{0}').show();", img_loading.ClientID)
        Else
            sb.Append(nl & "        e.preventDefault();")
            ' An agent who has the edit right but lost _rightEdit in Page_Load (a branded scheme
            ' with no brand template) sees the branding caution. Everyone else sees the plain
            ' denial text.
            sb.AppendFormat(nl & "  akDialogShow('{0}', false);", IIf(PageRights.HasRight(vars.agent, Right.scheme_phone_params_16_edit), a_html_noBaseParamsBrands, "You are not allowed to edit this page!"))
        End If
        sb.Append(nl & "        });")
        sb.Append(nl & "    $div_info = $('<div/>')")
        sb.Append(nl & "        .appendTo('body')")
        sb.Append(nl & "        .addClass('div_param_info')")
        sb.Append(nl & "        .hide()")
        sb.Append(nl & "        .css({")
        sb.Append(nl & "            'border':'solid 1px #666666',")
        sb.Append(nl & "            'position':'absolute',")
        sb.Append(nl & "            'background':'#cccccc',")
        sb.Append(nl & "            'padding':'3px'")
        sb.Append(nl & "        });")
        sb.AppendFormat(nl & "$('.{0}').hover(", "zclip")
        sb.Append(nl & "        function(){")
        sb.Append(nl & "            $div_info.hide();")
        sb.AppendFormat(nl & "      $div_info.html($(this).attr('{0}'));", "zclip_copy")
        ' The tooltip is placed at the element's top edge, right next to its right side.
        sb.Append(nl & "            $div_info.show().css({ 'top':$(this).offset().top, 'left':$(this).offset().left+$(this).width() });")
        sb.Append(nl & "        },")
        sb.Append(nl & "        function(){")
        sb.Append(nl & "            $div_info.hide();")
        sb.Append(nl & "        }")
        sb.Append(nl & "    )")
        sb.Append(nl & "});")

        Scripts.RegisterBlockHeader(sb.ToString(), "")
    End Sub

    ''' <summary>
    ''' Loads the localized button text and messages for the agent's language by resource index. The
    ''' branding caution text is built in code and is not localized.
    ''' </summary>
    Private Sub LoadLabels()
        Dim rmObnorelPublic As ResourceManager = Resources.GetResourceManager(vars.Language)
        Dim pageName As String = "editor_builder_phone_params_paramsEditor"
        Resources.GetControlString(rmObnorelPublic, pageName, "", False, btn_Save)
        _a_readFileException = Resources.GetString(rmObnorelPublic, pageName, "", 2, False)
        _a_dataSaved = Resources.GetString(rmObnorelPublic, pageName, "", 3, True)
        _a_maxProxiesFormat = Resources.GetString(rmObnorelPublic, pageName, "", 4, True)

        a_html_noBaseParamsBrands = String.Format("<div style=""color:firebrick; font-weight:bold; letter-spacing:10px;"">CAUTION!</div>You have no ""base_params.xml"" file for branded schemes!<br>Copy a valid xml file into <b><u>""{0}""</u></b>. (Xml-file must be named as <b><u>""{1}""</u></b>)", Consts.ConfigManager.APP_DATA_FOLDER, "base_params.xml")
    End Sub

    ''' <summary>
    ''' The save icon shows the normal or the alternate image depending on _rightEdit. The loading
    ''' image starts hidden and the client save handler shows it.
    ''' </summary>
    Private Sub LoadObjects()
        btn_Save.ImageUrl = IIf(_rightEdit, Consts.URLs.Images.Icons.x48.save, Consts.URLs.Images.Icons.x48.save_)

        img_loading.ImageUrl = Consts.URLs.Images.Others.loading48
        img_loading.Style.Add("display", "none")
    End Sub

    ''' <summary>
    ''' Keeps the GUID of the first stored parameter record for this scheme. btn_Save_Click reuses
    ''' it so that a save updates that record. If no record exists, it stays empty and a new GUID is
    ''' created on save.
    ''' </summary>
    Private Sub LoadValues()
        Dim paramsDT As DataTable = Queries2.Params.getParams_DT(hid_SchemeGUID.Value, ParamsTypes.XmlParametersEditor, False)

        If paramsDT.Rows.Count > 0 Then hid_ParamsGUID.Value = CStr(paramsDT.Rows(0)("GUID"))

    End Sub

    ''' <summary>
    ''' Rebuilds the tabs on every request during Init, because the tabs and page views are created
    ''' in code. They must exist before ASP.NET restores view state and the posted values.
    ''' </summary>
    Protected Sub rStrip_Init(sender As Object, e As EventArgs) Handles rStrip.Init
        _initPage()
        If Not _pageInitialized Then Exit Sub

        With rStrip
            .Skin = "Default"
            .MultiPageID = rMultiPage.UniqueID
            .Orientation = Telerik.Web.UI.TabStripOrientation.HorizontalTop
            .OnClientTabSelected = "rStrip_TabSelected"
        End With

        Dim cntGroups As Integer
        Dim filter As String = "enabled=1"
        ' Branded groups are left out unless the license enables branding and the session allows
        ' brands. Or evaluates both operands, and either condition alone adds "AND isBrand=0".
        If Not _license.enableBranding Or Not vars.Brands Then filter &= " AND isBrand=0"

        If _templateGroups Is Nothing Then Exit Sub

        If _templateGroups.Rows.Count = 0 Then
            PageRights.ClearPageControls("No param groups could be found!<br><br>Please contact your administrator to check the ""base_params.xml"" file.")
        Else

            ' The number of account copies is the smaller of the stored count and the template
            ' count, minus one, which gives the last copy index. Example: stored 3 and template 2
            ' give min 2, so the last index is 1 and copies _0 and _1 are built.
            Dim maxProxies As Integer = CInt(hid_MaxProxies.Value)
            Dim maxProxiesTemplate As Integer = CInt(hid_MaxProxiesTemplate.Value)
            maxProxies = Math.Min(maxProxies, maxProxiesTemplate)
            maxProxies -= 1

            ' Clone copies only the schema, so the rows can be split. Groups whose id starts with
            ' "account" (any case) are repeated per account, and all others appear once.
            Dim otherGroups As DataTable = _templateGroups.Clone
            Dim acountGroups As DataTable = _templateGroups.Clone

            For Each r As DataRow In _templateGroups.Select(filter)
                Dim groupId As String = CStr(r("groupId"))
                If groupId > "" AndAlso groupId.ToLower.StartsWith("account") Then
                    acountGroups.ImportRow(r)
                Else
                    otherGroups.ImportRow(r)
                End If
            Next

            cntGroups = 0
            For Each r As DataRow In otherGroups.Rows
                cntGroups += 1
                AddGroupTab(CStr(r("groupId")), CStr(r("groupLabel")))
                ' The last single group tab is marked as a break before the account tabs. This
                ' happens only when account groups exist and more than one account copy will
                ' follow (maxProxies > 0 after the decrement).
                If cntGroups = otherGroups.Rows.Count AndAlso acountGroups.Rows.Count > 0 And maxProxies > 0 Then
                    rStrip.Tabs(rStrip.Tabs.Count - 1).IsBreak = True
                End If
            Next

            ' Each account group is added once per index 0..maxProxies. Its id and label get the
            ' index appended, for example "accountX_1" labelled "label&nbsp;1".
            ' LoadMultiPageControl later reads this suffix back as the account index.
            For i As Integer = 0 To maxProxies
                For Each r As DataRow In acountGroups.Rows
                    Dim groupId As String = String.Format("{0}_{1}", r("groupId"), i)
                    Dim groupLabel As String = String.Format("{0}&nbsp;{1}", r("groupLabel"), i)
                    AddGroupTab(groupId, groupLabel)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds a tab and a page view with the same ID. LoadPageViews later fills every page view,
    ''' using its ID as the group id for the user control.
    ''' </summary>
    Private Sub AddGroupTab(tabId As String, tabText As String)

        Dim tab As New Telerik.Web.UI.RadTab(tabText, tabId)
        rStrip.Tabs.Add(tab)

        Dim pageView As New Telerik.Web.UI.RadPageView()
        pageView.ID = tabId
        rMultiPage.PageViews.Add(pageView)

    End Sub

    ''' <summary>
    ''' Selects the tab and page view given by the tabIndex query value (default 0). btn_Save_Click
    ''' sets tabIndex on its redirect so the user returns to the same tab. It then loads a group
    ''' control into every page view.
    ''' </summary>
    Protected Sub rMultiPage_Init(sender As Object, e As EventArgs) Handles rMultiPage.Init
        _initPage()
        Dim index As Integer = 0
        If Request.QueryString("tabIndex") > "" AndAlso IsNumeric(Request.QueryString("tabIndex")) Then index = CInt(Request.QueryString("tabIndex"))

        ' This relies on the page views created by AddGroupTab. When none exist, nothing is
        ' selected or loaded.
        If rMultiPage.PageViews.Count > 0 Then rMultiPage.PageViews(index).Selected = True

        If rStrip.Tabs.Count > 0 Then rStrip.Tabs(index).Selected = True

        LoadPageViews()
    End Sub

    ''' <summary>
    ''' Each page view is cleared first and then gets exactly one group user control.
    ''' </summary>
    Private Sub LoadPageViews()
        For Each pv As Telerik.Web.UI.RadPageView In rMultiPage.PageViews
            pv.Controls.Clear()
            LoadMultiPageControl(pv)
        Next
    End Sub

    ''' <summary>
    ''' Parses the stored parameter text for the scheme. It reads one line per "name=value", and one
    ''' line that starts with "\SkipList" and holds "name=value" pairs separated by "::". Each line
    ''' is split at its first "=", so a value may itself contain "=".
    ''' </summary>
    Private Sub GetDbParams()
        Dim sid As String = Request.QueryString("sid")

        ' New lists on every call, so the second call from btn_Save_Click replaces rather than
        ' adds to the entries from _initPage.
        _dbParams = New ArrayList
        _skipList = New ArrayList

        Dim params As DataTable = Queries2.Params.getParams_DT(sid, ParamsTypes.XmlParametersEditor, False)
        Dim paramString As String = ""

        If params.Rows.Count > 0 Then
            paramString = CStr(params.Rows(0)("Params"))
            Dim lines As String() = Split(paramString, System.Environment.NewLine)
            For Each l As String In lines
                ' Empty lines are skipped, including the blank line that btn_Save_Click writes
                ' after the skip list.
                If l > "" Then
                    Dim param As String = ""
                    Dim value As String = ""

                    If l.StartsWith("\SkipList") Then
                        ' Example: "\SkipList=\A\B=NEVER::\C=EXISTS" is stripped to
                        ' "\A\B=NEVER::\C=EXISTS". Splitting at "::" then gives the pairs
                        ' ("\A\B","NEVER") and ("\C","EXISTS").
                        l = l.Substring("\SkipList".Length)
                        If l > "" AndAlso l.StartsWith("=") Then l = l.Substring(1)
                        Dim paramsArray As String() = Split(l, "::")

                        For Each p As String In paramsArray
                            ' A skip entry must have a non-empty name (IndexOf("=") > 0). Pieces
                            ' without "=" are dropped.
                            If p > "" AndAlso p.IndexOf("=") > 0 Then
                                param = Microsoft.VisualBasic.Left(p, p.IndexOf("="))
                                value = Microsoft.VisualBasic.Right(p, p.Length - p.IndexOf("=") - 1)
                                _skipList.Add(New String() {param, value})
                            End If
                        Next

                    ElseIf l > "" AndAlso l.IndexOf("=") > -1 Then
                        param = Microsoft.VisualBasic.Left(l, l.IndexOf("="))
                        value = Microsoft.VisualBasic.Right(l, l.Length - l.IndexOf("=") - 1)
                        _dbParams.Add(New String() {param, value})
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates one group user control for a page view and hands it the template lists, the stored
    ''' values, the skip list, the proxy capacity and the account index. Its ID must match the names
    ''' that btn_Save_Click rebuilds from _prefixUC and groupId.
    ''' </summary>
    Private Sub LoadMultiPageControl(ByRef pageView As Telerik.Web.UI.RadPageView)

        Dim path As String = "../../editor/phone_params/paramsEditorGroup.ascx"

        Dim groupId As String = pageView.ID

        Dim index As Integer = -1
        ' Account tabs carry their copy index after the last "_", so "account..._1" gives 1. Other
        ' groups, or ids without a numeric suffix, get -1.
        If groupId.ToLower.StartsWith("account") AndAlso groupId.LastIndexOf("_") > -1 AndAlso IsNumeric(groupId.Substring(groupId.LastIndexOf("_") + 1)) Then index = CInt(groupId.Substring(groupId.LastIndexOf("_") + 1))

        Dim ctrl As editor_phone_params_paramsEditorGroup = DirectCast(Page.LoadControl(path), editor_phone_params_paramsEditorGroup)

        ' Agent types below 2 count as super admin for the group control.
        ctrl.agentIsSuperAdmin = CInt(vars.agent.AgentType) < 2
        ctrl.language = vars.Language
        ctrl.groupId = groupId
        ctrl.lists = _templateLists
        ctrl.accountIndex = index
        ctrl.dbParams = _dbParams
        ctrl.skipList = _skipList
        ' The control gets the template proxy capacity, not the stored count.
        ctrl.maxProxies = CInt(hid_MaxProxiesTemplate.Value)
        ctrl.ID = String.Format("{0}{1}", _prefixUC, groupId)

        pageView.Controls.Add(ctrl)

    End Sub

    ''' <summary>
    ''' Rebuilds the whole parameter text from the posted form and saves it. The text is the
    ''' optional skip-list line and a blank line, then one "name=value" line per template parameter.
    ''' On success the services reload and the page redirects to itself.
    ''' </summary>
    Protected Sub btn_Save_Click(sender As Object, e As ImageClickEventArgs) Handles btn_Save.Click
        If Not _rightEdit Then Exit Sub

        ' get parameters-ID which has to be saved
        Dim SaveData As Boolean = False
        Dim ParamsDataBuilder As New Text.StringBuilder
        Dim ParamsGUID As String
        Dim PhoneParams As String
        Dim SkipListBuilder As New Text.StringBuilder
        SkipListBuilder.Append("\SkipList=")

        Dim readError As String = ""
        ' The template groups are read again here rather than taken from _templateGroups. Without
        ' groups the handler returns and nothing is saved.
        Dim groups As DataTable = XmlParams2.getGroups(False, False, readError)

        If groups Is Nothing OrElse groups.Rows.Count = 0 Then
            Exit Sub
        End If

        ' The stored values are reloaded because AppendParam falls back to them for passwords the
        ' user did not change.
        GetDbParams()

        Dim maxProxies As Integer = Queries2.Params.getParamValue_MaxProxies(Request.QueryString("sid"))

        For Each r As DataRow In groups.Select("enabled=1")
            Dim groupId As String = CStr(r("groupId"))

            For Each g As DataRow In XmlParams2.getGroupParams(groupId).Rows

                Dim paramName As String = ""
                Dim paramValue As String = ""
                Dim valueOrig As String = ""
                Dim disableRadio As Boolean = False
                Dim radioToCheckbox As Boolean = False
                Dim paramType As XmlParamsTypes = 0
                Dim templateValue As String

                ' A non-numeric type stays 0. Only the types listed in the check below are
                ' written.
                If IsNumeric(g("type")) Then paramType = CInt(g("type"))
                templateValue = CStr(g("value"))

                ' disable_radio "1" turns the per-parameter radio choices into one "always"
                ' checkbox. "2" disables them, so the parameter is always written with skip value
                ' NEVER.
                If g.Table.Columns.Contains("disable_radio") AndAlso g("disable_radio") IsNot DBNull.Value Then
                    radioToCheckbox = g("disable_radio") = "1"
                    disableRadio = g("disable_radio") = "2"
                End If

                If templateValue <> "" Then
                    ' The template value is "name=default" or just "name". List parameters take
                    ' their default text from the xwcg_param_Text column instead.
                    If templateValue.IndexOf("=") > -1 Then
                        paramName = Microsoft.VisualBasic.Left(templateValue, templateValue.IndexOf("="))
                        If paramType = XmlParamsTypes.listmbox_u_s Then
                            valueOrig = CStr(g("xwcg_param_Text"))
                        Else
                            valueOrig = Microsoft.VisualBasic.Right(templateValue, templateValue.Length - templateValue.IndexOf("=") - 1)
                        End If
                    Else
                        paramName = templateValue
                    End If
                End If

                If paramType = XmlParamsTypes.textbox_s Or paramType = XmlParamsTypes.checkbox_b_s Or paramType = XmlParamsTypes.combobox_s Or paramType = XmlParamsTypes.password_encrypted_sip Or paramType = XmlParamsTypes.integer_u_b Or paramType = XmlParamsTypes.listmbox_u_s Or paramType = XmlParamsTypes.ignored Then
                    If paramName > "" Then
                        ' determine if param has to be skipped
                        Dim skipValue As String = ""
                        Dim doAppendParam As Boolean = True
                        Dim appendOrigValue As Boolean = False
                        ' Backslashes become underscores so the parameter name can be part of the
                        ' control IDs. For example, "\Accounts\CustomLogin\X" becomes
                        ' "_Accounts_CustomLogin_X".
                        Dim id As String = Replace(paramName, "\", "_")
                        ' postId is the naming-container path of the group control. Each field
                        ' name is built as postId plus a control prefix plus the id.
                        Dim postId As String = String.Format("ctl00$cph_01${0}{1}$", _prefixUC, groupId)
                        ' Only a group id of exactly "accountmanagment" (any case) is written once
                        ' per account. The loop runs over indices 0 through maxProxies inclusive,
                        ' so a value of 2 gives 0, 1 and 2. Other groups use the non-indexed
                        ' postId.
                        If groupId.ToLower = "accountmanagment" Then
                            Dim pName As String = paramName
                            For i As Integer = 0 To maxProxies
                                postId = String.Format("ctl00$cph_01${0}{1}_{2}$", _prefixUC, groupId, i)
                                ' determine if param has to be skipped
                                shouldIAppendParam(disableRadio, radioToCheckbox, postId, id, skipValue, doAppendParam, appendOrigValue)
                                ' "\Accounts\Account" in the name becomes "\Accounts\Account_"
                                ' plus the index. The original name is kept in pName, so each pass
                                ' starts from the same name.
                                paramName = Replace(pName, "\Accounts\Account", "\Accounts\Account_" & i)
                                ' append param data
                                If appendOrigValue Then
                                    paramValue = valueOrig
                                    ParamsDataBuilder.AppendFormat("{0}={1}", paramName, paramValue)
                                    ParamsDataBuilder.Append(System.Environment.NewLine)

                                ElseIf doAppendParam Then
                                    AppendParam(ParamsDataBuilder, paramValue, i, postId, groupId, id, paramName, paramType)
                                End If
                                ' append param to skiplist
                                If skipValue > "" Then SkipListBuilder.AppendFormat("{0}={1}{2}", paramName, skipValue, "::")
                            Next
                        Else
                            ' determine if param has to be skipped
                            shouldIAppendParam(disableRadio, radioToCheckbox, postId, id, skipValue, doAppendParam, appendOrigValue)
                            If appendOrigValue Then
                                paramValue = valueOrig
                                ParamsDataBuilder.AppendFormat("{0}={1}", paramName, paramValue)
                                ParamsDataBuilder.Append(System.Environment.NewLine)

                            ElseIf doAppendParam Then
                                AppendParam(ParamsDataBuilder, paramValue, -1, postId, groupId, id, paramName, paramType)
                            End If
                            ' append param to skiplist
                            If skipValue > "" Then SkipListBuilder.AppendFormat("{0}={1}{2}", paramName, skipValue, "::")
                        End If
                        ' paramValue is ByRef in AppendParam, so after the call it holds the value
                        ' just written.
                        If paramName.ToLower = "\System\MaxProxies".ToLower AndAlso paramValue <> hid_MaxProxies.Value Then
                            SaveData = True
                        End If
                    End If
                End If
            Next

        Next
        ' get skiplist
        Dim skipList As String = SkipListBuilder.ToString
        ' A skip list is added only when at least one entry was added, because every entry ends
        ' with "::".
        If skipList.IndexOf("::") > -1 Then
            ' replace remember-xy for this group according to current settings
            If Params.GetParamValue(ParamsDataBuilder.ToString, "\Accounts\CustomLogin\RememberDisplayname", Params.paramsListDelimiter.NewLine) = "0" Then
                Params.SetSkipValue(skipList, "\Accounts\CustomLogin\RememberDisplayname", "ALWAYS", False)
            End If
            If Params.GetParamValue(ParamsDataBuilder.ToString, "\Accounts\CustomLogin\RememberUsername", Params.paramsListDelimiter.NewLine) = "0" Then
                Params.SetSkipValue(skipList, "\Accounts\CustomLogin\RememberUsername", "ALWAYS", False)
            End If
            If Params.GetParamValue(ParamsDataBuilder.ToString, "\Accounts\CustomLogin\RememberAuthUsername", Params.paramsListDelimiter.NewLine) = "0" Then
                Params.SetSkipValue(skipList, "\Accounts\CustomLogin\RememberAuthUsername", "ALWAYS", False)
            End If
            If Params.GetParamValue(ParamsDataBuilder.ToString, "\Accounts\CustomLogin\RememberPassword", Params.paramsListDelimiter.NewLine) = "0" Then
                Params.SetSkipValue(skipList, "\Accounts\CustomLogin\RememberPassword", "ALWAYS", False)
            End If
            If Params.GetParamValue(ParamsDataBuilder.ToString, "\Accounts\CustomLogin\RememberIntUsername", Params.paramsListDelimiter.NewLine) = "0" Then
                Params.SetSkipValue(skipList, "\Accounts\CustomLogin\RememberIntUsername", "ALWAYS", False)
            End If
            If Params.GetParamValue(ParamsDataBuilder.ToString, "\Accounts\CustomLogin\RememberIntPassword", Params.paramsListDelimiter.NewLine) = "0" Then
                Params.SetSkipValue(skipList, "\Accounts\CustomLogin\RememberIntPassword", "ALWAYS", False)
            End If

            ' The trailing "::" is cut off and a blank line is added. Example:
            ' "\SkipList=\A=NEVER::\B=EXISTS::" becomes "\SkipList=\A=NEVER::\B=EXISTS", which
            ' GetDbParams parses back.
            skipList = skipList.Substring(0, skipList.LastIndexOf("::"))
            skipList &= Environment.NewLine & Environment.NewLine
            ParamsDataBuilder.Insert(0, skipList)
        End If
        ' append required params depending if UseAutoProvFetchURL for this scheme is active/disabled
        If Params.GetParamValue(ParamsDataBuilder.ToString, "\Accounts\CustomLogin\UseAutoProvFetchURL", Params.paramsListDelimiter.NewLine) = "1" Then
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\RequireDisplayname", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\RequireUsername", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\RequirePassword", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\RequireAuthUsername", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\chkRememberDisplaynameVisible", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\chkRememberUsernameVisible", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\chkRememberPasswordVisible", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\chkRememberAuthUsernameVisible", 0, False, Params.paramsListDelimiter.NewLine)
        Else
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\RequireIntUsername", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\RequireIntPassword", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\chkRememberIntUsernameVisible", 0, False, Params.paramsListDelimiter.NewLine)
            Params.SetParamValue(ParamsDataBuilder, "\Accounts\CustomLogin\chkRememberIntPasswordVisible", 0, False, Params.paramsListDelimiter.NewLine)
        End If

        ParamsGUID = hid_ParamsGUID.Value
        ' When LoadValues found no stored record, a new GUID is made with NewGUID(32).
        If ParamsGUID = "" Then ParamsGUID = NewGUID(32)
        PhoneParams = ParamsDataBuilder.ToString
        ' SaveData is overwritten here by the save result, and only a successful save reloads the
        ' two services and redirects.
        SaveData = Queries2.Params.Save(ParamsGUID, hid_SchemeGUID.Value, 1, ParamsTypes.XmlParametersEditor, "", PhoneParams, -1, 0, False)
        If SaveData Then
            HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(AutoprovSharedLibs.Enums.Services.ServiceType.AutoprovInstallerCron)
            HelpersAutoprov.Application.v2.ReloadAutoprovAppicationData(AutoprovSharedLibs.Enums.Services.ServiceType.AutoprovWebPortal)
            ' The redirect keeps the scheme, returns to the current tab and asks for the saved
            ' notice. Because it ends in a fresh GET, a browser refresh does not post the form
            ' again.
            Dim args = New String() {"../../editor/phone_params/paramsEditor.aspx", hid_SchemeGUID.Value, CStr(rStrip.SelectedIndex)}
            Dim url As String = String.Format("{0}?sid={1}&tabIndex={2}&showInfobox=1", args)
            Response.Redirect(url)
        End If
    End Sub

    ''' <summary>
    ''' Turns the user's per-parameter choice into a skip value and decides whether the value is
    ''' written, as the posted value or as the template default. The results come back through the
    ''' three ByRef arguments, which are reset first.
    ''' </summary>
    Private Sub shouldIAppendParam(paramDisableRadios As Boolean, paramRadiosToCheckbox As Boolean, ucGroupId As String, paramId As String, ByRef skipListString As String, ByRef doAppendParam As Boolean, ByRef doAppendOrigValue As Boolean)
        skipListString = ""
        doAppendParam = True
        doAppendOrigValue = False

        If paramDisableRadios Then
            skipListString = "NEVER"
        Else
            If paramRadiosToCheckbox Then
                ' checkbox
                Dim cBoxAlwaysId As String = String.Format("{0}{1}{2}", ucGroupId, "cBoxAlways_", paramId)
                ' Checkboxes post "on" only when checked. A checked "always" box writes the value
                ' with NEVER, and an unchecked one writes nothing and no skip entry.
                If Request.Form(cBoxAlwaysId) = "on" Then
                    skipListString = "NEVER"
                Else
                    doAppendParam = False
                End If
            Else
                ' radiobutton
                Dim radioGroupId As String = String.Format("{0}{1}{2}", ucGroupId, "group_", paramId)
                Dim radioSelected As String = Request.Form(radioGroupId)

                ' The radio group posts the chosen option's value, and its prefix picks the skip
                ' value. "phone value" records ALWAYS but writes no value. "default value" writes
                ' the template default. When nothing is posted, the value is written with no skip
                ' entry.
                If radioSelected IsNot Nothing AndAlso radioSelected > "" Then
                    If radioSelected.StartsWith("radAllways_") Then
                        skipListString = "NEVER"
                    ElseIf radioSelected.StartsWith("radExists_") Then
                        skipListString = "EXISTS"
                    ElseIf radioSelected.StartsWith("radNotExists_") Then
                        skipListString = "NOTEXISTS"
                    ElseIf radioSelected.StartsWith("radPhoneValue_") Then
                        skipListString = "ALWAYS"
                        doAppendParam = False
                    ElseIf radioSelected.StartsWith("radDefaultValue_") Then
                        skipListString = "DEFAULTVALUE"
                        doAppendOrigValue = True
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds the group's posted control for one parameter by type-specific ID prefix and writes
    ''' "name=value". paramValue is ByRef so the caller sees the value written. "ignored" parameters
    ''' always write an empty value, and unknown types write nothing.
    ''' </summary>
    Private Sub AppendParam(ByRef paramsBuilder As Text.StringBuilder, ByRef paramValue As String, accountIndex As Integer, ucGroupId As String, groupId As String, paramId As String, paramName As String, paramType As XmlParamsTypes)

        Dim idValue As New Text.StringBuilder
        idValue.Append(ucGroupId)

        Dim idPsw As Text.StringBuilder
        idPsw = New Text.StringBuilder
        idPsw.Append(ucGroupId)

        Select Case paramType
            '#1 - string value (text box)
            Case XmlParamsTypes.textbox_s
                idValue.Append("tBox_")
                '#2 - checkbox param
            Case XmlParamsTypes.checkbox_b_s
                idValue.Append("cBox_")

            Case XmlParamsTypes.combobox_s
                idValue.Append("dd_")

            Case XmlParamsTypes.integer_u_b
                idValue.Append("tBox_")
                '#9 - string value (listmbox_u_s)
            Case XmlParamsTypes.listmbox_u_s
                idValue.Append("tBox_")
            Case XmlParamsTypes.password_encrypted_sip
                idValue.Append("tBox_")
                ' Password parameters also have a hidden flag field ("hid_psw_" prefix) that marks
                ' whether the user typed a new password.
                idPsw.Append("hid_psw_")
            Case XmlParamsTypes.ignored
                paramValue = ""
                paramsBuilder.AppendFormat("{0}={1}", paramName, paramValue)
                paramsBuilder.Append(System.Environment.NewLine)
                Exit Sub
            Case Else
                Exit Sub
        End Select

        idValue.Append(paramId)
        idPsw.Append(paramId)
        ' The ID includes the "$"-separated container path, which Page.FindControl resolves
        ' through the naming containers. If no control is found, the parameter line is left out.
        Dim postCtrl As Control = Page.FindControl(idValue.ToString)

        If postCtrl IsNot Nothing Then
            If TypeOf postCtrl Is TextBox Then
                If DirectCast(postCtrl, TextBox).TextMode = TextBoxMode.Password Then
                    Dim pswHidden As Control = Page.FindControl(idPsw.ToString)
                    If pswHidden IsNot Nothing Then

                        ' A flag of "1" means the password was changed, so the posted text is used
                        ' and the flag is cleared. Otherwise the value stored in _dbParams is
                        ' kept, because the box only shows a mask.
                        If Request.Form(pswHidden.UniqueID) = "1" Then
                            paramValue = Request.Form(postCtrl.UniqueID)
                            DirectCast(pswHidden, HiddenField).Value = ""
                        Else
                            ' param has not been changed
                            ' get value from db
                            For Each vals As String() In _dbParams
                                If vals(0) = paramName Then
                                    paramValue = vals(1)
                                    Exit For
                                End If
                            Next vals

                        End If

                        ' A non-empty password is shown masked as '********'. The focus and blur
                        ' handlers clear and restore the mask while the hidden flag is empty.
                        If paramValue > "" Then
                            DirectCast(postCtrl, TextBox).Attributes.Add("onfocus", String.Format("if (document.getElementById('{0}').value=='') this.value = ''", pswHidden.ClientID))
                            DirectCast(postCtrl, TextBox).Attributes.Add("onblur", String.Format("if (document.getElementById('{0}').value=='') this.value = '********'", pswHidden.ClientID))
                            Scripts.RegStartupScript(String.Format("document.getElementById('{0}').value='********'", postCtrl.ClientID), "")
                        End If
                        paramsBuilder.AppendFormat("{0}={1}", paramName, paramValue)
                    End If
                Else
                    ' Line breaks in multi-line text become "::" because every stored parameter
                    ' must fit on one line.
                    paramValue = Replace(Request.Form(postCtrl.UniqueID), vbCrLf, "::")
                    paramsBuilder.AppendFormat("{0}={1}", paramName, paramValue)
                End If

            ElseIf TypeOf postCtrl Is HtmlControls.HtmlInputCheckBox Then
                ' Unchecked HTML checkboxes post nothing, so any value other than "on" is stored
                ' as 0.
                paramValue = CStr(IIf(Request.Form(postCtrl.UniqueID) = "on", 1, 0))
                paramsBuilder.AppendFormat("{0}={1}", paramName, paramValue)
                '#3 - combobox param (values in param description)
            ElseIf TypeOf postCtrl Is DropDownList Then
                paramValue = Request.Form(postCtrl.UniqueID)
                paramsBuilder.AppendFormat("{0}={1}", paramName, paramValue)
            ElseIf TypeOf postCtrl Is Telerik.Web.UI.RadComboBox Then
                ' RadComboBox values are read from the control's SelectedValue rather than from
                ' Request.Form.
                paramValue = DirectCast(postCtrl, Telerik.Web.UI.RadComboBox).SelectedValue
                paramsBuilder.AppendFormat("{0}={1}", paramName, paramValue)
            End If
            ' The line break is added for every control that was found, which ends the
            ' "name=value" line.
            paramsBuilder.Append(System.Environment.NewLine)
        End If
    End Sub

End Class
