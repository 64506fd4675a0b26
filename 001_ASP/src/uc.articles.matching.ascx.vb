' An editor user control that loads one API IP restriction record, keyed by the GUID of the grid
' item that hosts it, and lets the user edit its description, IP addresses and schemes. Setup runs
' once through _initPage, which is reached from whichever Init event fires first, and fills
' labels, control settings, stored values and client script in that order. The IP and scheme lists
' live in two hidden fields as semicolon-joined strings. The generated jQuery keeps those fields
' in step with the visible rows as entries are added or removed. On save, the posted hidden-field
' values go to the save query together with the stored GUID, and session variables read at init
' are written back on unload.
Partial Class editor_licensing_API_IP_Restriction
    Inherits System.Web.UI.UserControl

#Region "Init"
    ''' <summary>
    ''' Session state object, read from Session at init and written back in Page_Unload so any
    ''' changes carry over to later requests.
    ''' </summary>
    Protected Vars As SessionVars 'This is the general var that will be used in the pages
    ''' <summary>
    ''' Guards _initPage so it runs only once per request, because both Page_Init and
    ''' cmb_schemes_Init call it and a child control's Init fires before this control's own Init.
    ''' </summary>
    Private _pageInitialized As Boolean = False
    ''' <summary>
    ''' Key of the record being edited, taken from the enclosing grid item and used by LoadValues
    ''' and btn_save_Click.
    ''' </summary>
    Private pGUID As String

    Private Sub _initPage()
        If Not _pageInitialized Then
            _pageInitialized = True

            'session variables
            Try
                ' Any error while reading Session is swallowed, so a failed read is treated like a
                ' missing object and reaches the redirect below.
                Vars = Session("SessionVariables")
            Catch
            End Try
            ' Without a session object carrying a non-empty agent GUID the user is sent to the
            ' error page, which keeps the loaders below from running with a null Vars.
            If Vars Is Nothing OrElse Vars.agent.GUID = "" Then
                Response.Redirect("../../editor/builder/error.aspx")
            End If

            ' Reads the "GUID" key of the grid row whose edit form contains this control, located
            ' through the NamingContainer.
            pGUID = HelpersObnorelTelerik.RadGrid.GetKeyValue(NamingContainer, "GUID")
            ' LoadValues later replaces this text with the stored description.
            tbox_Description.Text = pGUID

            ' The order matters: LoadLabels needs Vars.Language, LoadValues needs pGUID, and
            ' LoadJS embeds the ClientIDs of the controls.
            LoadLabels()
            LoadObjetcs()
            LoadValues()
            LoadJS()
        End If
    End Sub

    ''' <summary>
    ''' The guard flag turns this call into a no-op when the combo's Init has already run the setup.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        _initPage()
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Nothing is stored when init never set Vars.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        'session variables
        If Vars IsNot Nothing Then
            Session("SessionVariables") = Vars
        End If
    End Sub
#End Region

#Region "PageLoad"
    ''' <summary>
    ''' Builds one document-ready jQuery block that wires add, cancel and remove behaviour for both
    ''' the IP list and the scheme list.
    ''' </summary>
    Private Sub LoadJS()
        Dim str As New System.Text.StringBuilder
        Dim break = Environment.NewLine

        str.Append($"{break}$(function() {{")
        str.Append($"{break}    ")
        str.Append($"{break}  $('#{div_ipAddresses.ClientID}').on('click', 'div.ip img.remove', function() {{")
        str.Append($"{break}            var value = $(this).attr('data-guid');")
        ' hid_ipAddresses_val is assigned without var, so it becomes a global browser variable.
        str.Append($"{break}      hid_ipAddresses_val = $('#{hid_ipAddresses.ClientID}').val();")
        str.Append($"{break}            var splIPAddresses = hid_ipAddresses_val.split(';');")
        str.Append($"{break}            var newIPAddresses = [];")
        str.Append($"{break}            for (var i=0; i<splIPAddresses.length; i++) if (value != splIPAddresses[i]) newIPAddresses.push(splIPAddresses[i]);")
        str.Append($"{break}      $('#{hid_ipAddresses.ClientID}').val(newIPAddresses.join(';'));")
        str.Append($"{break}            $(this).closest('div.ip').remove();")
        str.Append($"{break}        }});")
        ' Clicking the add icon hides it and shows the entry panel; the confirm and cancel
        ' handlers restore the icon and hide the panel again.
        str.Append($"{break}  $('#{img_add_ipAddress.ClientID}').click(function(e){{")
        str.Append($"{break}            e.preventDefault();")
        str.Append($"{break}            $(this).hide();")
        str.Append($"{break}      $('#{div_add_ipAddress.ClientID}').css('display', 'inline-block');")
        str.Append($"{break}        }});")
        str.Append($"{break}  $('#{btn_add_ipAddress.ClientID}').click(function(e){{")
        str.Append($"{break}            e.preventDefault();")
        str.Append($"{break}      var ipAddress = $('#{tbox_ipAddress.ClientID}').val();")
        ' An empty input leaves the panel open and changes nothing.
        str.Append($"{break}            if (ipAddress && ipAddress.length>0) {{")
        str.Append($"{break}                appendIPAddress(ipAddress);")
        str.Append($"{break}          $('#{img_add_ipAddress.ClientID}').show();")
        str.Append($"{break}          $('#{div_add_ipAddress.ClientID}').hide();")
        str.Append($"{break}            }}")
        str.Append($"{break}        }});")
        str.Append($"{break}  $('#{btn_cancelAdd_ipAddress.ClientID}').click(function(e){{")
        str.Append($"{break}            e.preventDefault();")
        str.Append($"{break}      $('#{img_add_ipAddress.ClientID}').show();")
        str.Append($"{break}      $('#{div_add_ipAddress.ClientID}').hide();")
        str.Append($"{break}            return false;")
        str.Append($"{break}        }});")

        str.Append($"{break}        function appendIPAddress(ipAddress){{")
        str.Append($"{break}      $('#{hid_ipAddresses.ClientID}').val( $('#{hid_ipAddresses.ClientID}').val() + ';' + ipAddress );")
        str.Append($"{break}      var $div_ip = $('<div>').addClass('ip').appendTo($('#{div_ipAddresses.ClientID}'));")
        ' The remove icon's data-guid carries the address itself, which is what the delegated
        ' remove handler matches against.
        str.Append($"{break}      $div_ip.append( $('<img>').addClass('remove').attr({{'data-guid':ipAddress, 'data-type':'ip', 'src':'{Consts.URLs.Images.Icons.x16.false}'}}) );")
        str.Append($"{break}            $div_ip.append( $('<span>').text(ipAddress) );")
        str.Append($"{break}        }}")

        str.Append($"{break}  $('#{div_schemes.ClientID}').on('click', 'div.scheme img.remove', function() {{")
        str.Append($"{break}            var scheme_guid = $(this).attr('data-guid');")
        str.Append($"{break}      hid_schemes_val = $('#{hid_schemes.ClientID}').val();")
        str.Append($"{break}            var splGUIDs = hid_schemes_val.split(';');")
        str.Append($"{break}            var newGUIDs = [];")
        str.Append($"{break}            for (var i=0; i<splGUIDs.length; i++) if (scheme_guid != splGUIDs[i]) newGUIDs.push(splGUIDs[i]);")
        str.Append($"{break}      $('#{hid_schemes.ClientID}').val(newGUIDs.join(';'));")
        str.Append($"{break}            $(this).closest('div.scheme').remove();")
        str.Append($"{break}        }});")
        str.Append($"{break}  $('#{img_add_scheme.ClientID}').click(function(e){{")
        str.Append($"{break}            e.preventDefault();")
        str.Append($"{break}            $(this).hide();")
        str.Append($"{break}      $('#{div_add_schemes.ClientID}').css('display', 'inline-block');")
        str.Append($"{break}        }});")
        str.Append($"{break}  $('#{btn_add_scheme.ClientID}').click(function(e){{")
        str.Append($"{break}            e.preventDefault();")
        ' $find returns the Telerik client object for the combo; the item value is the scheme GUID
        ' bound through DataValueField, and the text is its description.
        str.Append($"{break}      var cmb = $find('{cmb_schemes.ClientID}');")
        str.Append($"{break}            var scheme_guid;")
        str.Append($"{break}            if (cmb.get_selectedItem()) scheme_guid = cmb.get_selectedItem().get_value();")
        ' Nothing is added when no item is selected or when the selected item has an empty value,
        ' such as the blank item added in cmb_schemes_Init.
        str.Append($"{break}            if (scheme_guid && scheme_guid.length>0) {{")
        str.Append($"{break}                var desc = cmb.get_selectedItem().get_text();")
        str.Append($"{break}                appendScheme(scheme_guid, desc);")
        str.Append($"{break}          $('#{img_add_scheme.ClientID}').show();")
        str.Append($"{break}          $('#{div_add_schemes.ClientID}').hide();")
        str.Append($"{break}            }}")
        str.Append($"{break}        }});")
        str.Append($"{break}  $('#{btn_cancelAdd_scheme.ClientID}').click(function(e){{")
        str.Append($"{break}            e.preventDefault();")
        str.Append($"{break}      $('#{img_add_scheme.ClientID}').show();")
        str.Append($"{break}      $('#{div_add_schemes.ClientID}').hide();")
        str.Append($"{break}            return false;")
        str.Append($"{break}        }});")

        str.Append($"{break}        function appendScheme(scheme_guid, desc){{")
        ' Uses the same semicolon joining as appendIPAddress; the field stores only GUIDs, while
        ' the row shows the description.
        str.Append($"{break}      $('#{hid_schemes.ClientID}').val( $('#{hid_schemes.ClientID}').val() + ';' + scheme_guid );")
        str.Append($"{break}      var $div_scheme = $('<div>').addClass('scheme').appendTo($('#{div_schemes.ClientID}'));")
        str.Append($"{break}      $div_scheme.append( $('<img>').addClass('remove').attr({{'data-guid':scheme_guid, 'data-type':'scheme', 'src':'{Consts.URLs.Images.Icons.x16.false}'}}) );")
        str.Append($"{break}            $div_scheme.append( $('<span>').addClass('desc').text(desc) );")
        str.Append($"{break}        }}")

        str.Append($"{break}}});")
        ' The key makes the block register once per page type, and passing True lets the framework
        ' wrap the text in script tags.
        ScriptManager.RegisterClientScriptBlock(Page, Page.GetType(), "pages_softphoneLicenses_uc_articles_matching", str.ToString(), True)
    End Sub

    ''' <summary>
    ''' Fetches localized text for each listed control under this page name, using Vars.Language, so
    ''' it must run after the session check.
    ''' </summary>
    Private Sub LoadLabels()
        Const skinName As String = ""
        Const pageName As String = "editor_licensing_API_IP_Restriction"

        Dim langRm = HelpersObnorelPublic.Resources.GetResourceManager(Vars.Language)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, lit_Description)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, lit_ipAddresses)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, lit_schemes)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, btn_save)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, btn_cancel)

        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, img_add_ipAddress)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, img_add_scheme)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, btn_add_ipAddress)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, btn_add_scheme)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, btn_cancelAdd_ipAddress)
        HelpersObnorelPublic.Resources.GetControlString(langRm, pageName, skinName, False, btn_cancelAdd_scheme)
    End Sub

    Private Sub LoadObjetcs()
        ' The command names let these buttons bubble up to the naming container as Update and
        ' Cancel commands.
        btn_save.CommandName = "Update"
        btn_cancel.CommandName = "Cancel"
        tbox_Description.Columns = 40
        img_add_ipAddress.ImageUrl = Consts.URLs.Images.Icons.x16.add
        img_add_scheme.ImageUrl = Consts.URLs.Images.Icons.x16.add
        btn_add_ipAddress.ImageUrl = Consts.URLs.Images.Icons.x16.true
        btn_add_scheme.ImageUrl = Consts.URLs.Images.Icons.x16.true
        btn_cancelAdd_ipAddress.ImageUrl = Consts.URLs.Images.Icons.x16.false
        btn_cancelAdd_scheme.ImageUrl = Consts.URLs.Images.Icons.x16.false
    End Sub

    ''' <summary>
    ''' Renders one row per stored IP and scheme in the same markup the client script creates, so
    ''' the delegated remove handlers work on server-rendered and client-added rows alike.
    ''' </summary>
    Private Sub LoadValues()
        Dim data = AutoprovLibs.v2.Queries.Licensing.Get_API_IP_Restriction(pGUID)
        Dim divInternal As Web.UI.HtmlControls.HtmlGenericControl
        tbox_Description.Text = data.Description
        ' The hidden fields get the joined strings straight from the record; the client script
        ' edits them and btn_save_Click reads them back.
        hid_ipAddresses.Value = data.IPAddresses
        hid_schemes.Value = data.SchemeGUIDs

        For Each ip In data.IPs
            divInternal = New Web.UI.HtmlControls.HtmlGenericControl("div")
            divInternal.Attributes.Add("class", "ip")
            div_ipAddresses.Controls.Add(divInternal)

            Using img As New HtmlControls.HtmlGenericControl("image")
                img.Attributes.Add("class", "remove")
                ' data-guid holds the address, so the client remove handler can drop it from
                ' hid_ipAddresses.
                img.Attributes.Add("data-guid", ip)
                img.Attributes.Add("data-type", "ip")
                img.Attributes.Add("src", Consts.URLs.Images.Icons.x16.false)
                divInternal.Controls.Add(img)
            End Using

            Using spn As New HtmlControls.HtmlGenericControl("span")
                spn.Attributes.Add("class", "desc")
                spn.InnerText = ip
                divInternal.Controls.Add(spn)
            End Using
        Next

        For Each cScheme In data.Schemes
            divInternal = New Web.UI.HtmlControls.HtmlGenericControl("div")
            divInternal.Attributes.Add("class", "scheme")
            div_schemes.Controls.Add(divInternal)

            Using img As New HtmlControls.HtmlGenericControl("image")
                img.Attributes.Add("class", "remove")
                ' Scheme rows key removal on the GUID, while the span shows the description.
                img.Attributes.Add("data-guid", cScheme.GUID)
                img.Attributes.Add("data-type", "scheme")
                img.Attributes.Add("src", Consts.URLs.Images.Icons.x16.false)
                divInternal.Controls.Add(img)
            End Using

            Using spn As New HtmlControls.HtmlGenericControl("span")
                spn.Attributes.Add("class", "desc")
                spn.InnerText = cScheme.Description
                divInternal.Controls.Add(spn)
            End Using
        Next
    End Sub

    Protected Sub cmb_schemes_Init(sender As Object, e As System.EventArgs) Handles cmb_schemes.Init
        ' Calling _initPage here makes sure the one-time setup has run regardless of which Init
        ' event fires first.
        _initPage()
        With cmb_schemes
            .Skin = "Default"
            .Width = Unit.Pixel(260)
            .Height = Unit.Pixel(130)
            .DataTextField = "Description"
            .DataValueField = "GUID"
            ' Binds the schemes list with Description shown as text and GUID as the value the
            ' client script reads.
            .DataSource = Queries2.Schemes.getSchemesList(True, Nothing)
            .DataBind()
            .Filter = Telerik.Web.UI.RadComboBoxFilter.StartsWith
            ' Because it is added after DataBind, the blank item with an empty value goes after
            ' the bound items; choosing it adds nothing on the client.
            .Items.Add(New Telerik.Web.UI.RadComboBoxItem("", ""))
            .AllowCustomText = True
            .AutoPostBack = False
        End With
    End Sub
#End Region

#Region "Btn"
    Private Sub btn_save_Click(sender As Object, e As System.EventArgs) Handles btn_save.Click
        ' Reads the raw posted values by UniqueID, so the result reflects the client-side edits to
        ' the hidden fields.
        Dim description = Request.Form(tbox_Description.UniqueID)
        Dim ipAddresses = Request.Form(hid_ipAddresses.UniqueID)
        Dim schemes = Request.Form(hid_schemes.UniqueID)

        ' Passes the semicolon-joined strings exactly as posted, leading empty entries included,
        ' together with the GUID captured at init.
        AutoprovLibs.v2.Queries.Licensing.SaveAPI_IP_Restriction(pGUID, description, ipAddresses, schemes)
    End Sub
#End Region

End Class
