Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Builds the master page's whole control tree in code when the framework initializes it. Each
    ''' server control is stored in a field that this class does not declare, so those fields come
    ''' from the inherited type, where other code can reach the controls by name.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_builder_mp_editor_master
        Inherits Global.editor_builder_mp_editor

        ''' <summary>
        ''' Content template for the cph_01 placeholder. BuildContentPlaceHolder fills it from
        ''' ContentTemplates, and the Template_cph_01 property can also set it.
        ''' </summary>
        Private _templateCph01 As ITemplate

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/builder/mp_editor.master"
            ' Registering "cph_01" tells the master which placeholder ID content pages may fill.
            ' It must match the ID given in BuildContentPlaceHolder and the key read from
            ' ContentTemplates.
            ContentPlaceHolders.Add("cph_01")
        End Sub

        ''' <summary>
        ''' TemplateInstance.Single means the template's controls are created only once, so they can
        ''' be reached directly instead of through repeated instances.
        ''' </summary>
        <TemplateInstance(TemplateInstance.Single)>
        <TemplateContainer(GetType(MasterPage))>
        Public Overridable Property Template_cph_01 As ITemplate
            Get
                Return _templateCph01
            End Get
            Set(value As ITemplate)
                _templateCph01 = value
            End Set
        End Property

        Private Function BuildHead() As HtmlHead
            ' The string is the tag name. The HtmlTitle added below starts empty, so the title
            ' element exists in the head even before anything sets it.
            Dim head As New HtmlHead("head")
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(New HtmlTitle())
            Return head
        End Function

        Private Function BuildHidAjaxRequestArgs() As HiddenField
            Dim field As New HiddenField()
            ' Each Build method assigns the new control to its field before setting the ID and
            ' before returning it. The field therefore holds the same instance that ends up in the
            ' tree.
            hid_AjaxRequestArgs = field
            field.ID = "hid_AjaxRequestArgs"
            Return field
        End Function

        Private Function BuildHidAlphaIndex() As HiddenField
            Dim field As New HiddenField()
            hid_AlphaIndex = field
            field.ID = "hid_AlphaIndex"
            Return field
        End Function

        Private Function BuildScriptManager() As ScriptManager
            Dim manager As New ScriptManager()
            sm = manager
            manager.ID = "sm"
            Return manager
        End Function

        Private Function BuildAjaxManager() As Telerik.Web.UI.RadAjaxManager
            Dim manager As New Telerik.Web.UI.RadAjaxManager()
            rAjaxManager = manager
            ' The page's stylesheet skin is applied while the control is still new and outside the
            ' tree. Only after that are its ID and parent set.
            DirectCast(manager, Control).ApplyStyleSheetSkin(Me.Page)
            DirectCast(manager, Control).ID = "rAjaxManager"
            Return manager
        End Function

        Private Function BuildAjaxLoadPanel() As Telerik.Web.UI.RadAjaxLoadingPanel
            Dim panel As New Telerik.Web.UI.RadAjaxLoadingPanel()
            rAjaxLoadPanel = panel
            DirectCast(panel, Control).ApplyStyleSheetSkin(Me.Page)
            DirectCast(panel, Control).ID = "rAjaxLoadPanel"
            Return panel
        End Function

        Private Function BuildAjaxLoadPanelSmall() As Telerik.Web.UI.RadAjaxLoadingPanel
            Dim panel As New Telerik.Web.UI.RadAjaxLoadingPanel()
            rAjaxLoadPanelSmall = panel
            DirectCast(panel, Control).ApplyStyleSheetSkin(Me.Page)
            DirectCast(panel, Control).ID = "rAjaxLoadPanelSmall"
            Return panel
        End Function

        Private Function BuildWinManager() As Telerik.Web.UI.RadWindowManager
            Dim manager As New Telerik.Web.UI.RadWindowManager()
            rWinManager = manager
            DirectCast(manager, Control).ApplyStyleSheetSkin(Me.Page)
            DirectCast(manager, Control).ID = "rWinManager"
            Return manager
        End Function

        Private Function BuildTopBanner() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_topBanner = div
            div.ID = "div_topBanner"
            Return div
        End Function

        Private Function BuildPageTitle() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_pageTitle = div
            div.ID = "div_pageTitle"
            ' The attribute is written through IAttributeAccessor, so the class name goes directly
            ' onto the rendered tag.
            DirectCast(div, IAttributeAccessor).SetAttribute("class", "div_pageTitle")
            Dim parser As IParserAccessor = div
            ' The only child at build time is a non-breaking space.
            parser.AddParsedSubObject(New LiteralControl("&nbsp;"))
            Return div
        End Function

        Private Function BuildVersionHint() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_versionHint = div
            div.ID = "div_versionHint"
            DirectCast(div, IAttributeAccessor).SetAttribute("class", "div_versionHint")
            Return div
        End Function

        Private Function BuildContentPlaceHolder() As ContentPlaceHolder
            Dim placeHolder As New ContentPlaceHolder()
            cph_01 = placeHolder
            placeHolder.ID = "cph_01"
            ' ContentTemplates can be Nothing, so the lookup is guarded. When it exists but has no
            ' "cph_01" entry, the CType result is Nothing and overwrites any template set earlier
            ' through the property.
            If ContentTemplates IsNot Nothing Then
                _templateCph01 = CType(ContentTemplates("cph_01"), ITemplate)
            End If
            ' With no template, the placeholder is added empty. There is no default content to
            ' fall back to.
            If _templateCph01 IsNot Nothing Then
                InstantiateInContentPlaceHolder(placeHolder, _templateCph01)
            End If
            Return placeHolder
        End Function

        Private Function BuildServerInfo() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_serverInfo = div
            div.ID = "div_serverInfo"
            Return div
        End Function

        Private Function BuildAutoReloader() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_autoReloader = div
            div.ID = "div_autoReloader"
            Return div
        End Function

        Private Function BuildForm() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            ' The literals keep the markup's whitespace and static HTML between the server
            ' controls. Controls render in the order AddParsedSubObject adds them, so this
            ' sequence is the page layout.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildHidAjaxRequestArgs())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildHidAlphaIndex())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildScriptManager())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildAjaxManager())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildAjaxLoadPanel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildAjaxLoadPanelSmall())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildWinManager())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        " & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildTopBanner())
            ' div_pageHeader is plain markup inside a literal, not a server control, so no field
            ' exposes it. Its closing tag comes in a later literal, after the version hint.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""div_pageHeader"" class=""div_pageHeader"">" & vbCrLf & "            "))
            parser.AddParsedSubObject(BuildPageTitle())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(BuildVersionHint())
            ' This literal both closes div_pageHeader and opens div_master. The placeholder added
            ' next falls inside div_master only because the following literal supplies the closing
            ' tag.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        <div id=""div_master"" style=""padding:10px;"">" & vbCrLf & "            "))
            parser.AddParsedSubObject(BuildContentPlaceHolder())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildServerInfo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildAutoReloader())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return form
        End Function

        Private Sub BuildControlTree(ctrl As editor_builder_mp_editor_master)
            Dim parser As IParserAccessor = ctrl
            ' The doctype and the opening html tag are static text. BuildHead then inserts the
            ' server-side head between them and the body.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' Returning False turns off automatic wiring of handlers by method name, such as
        ''' Page_Load. Event handlers must be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The base initialization runs first, and only then is the tree built. All the fields and
        ''' the content placeholder exist before the control lifecycle continues, and
        ''' ContentTemplates is read at this point.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub

    End Class
End Namespace
