' Builds the control tree of a popup master page in code: an HTML shell with a head, a body and
' one server form. The form holds a script manager, two hidden fields, Telerik AJAX and window
' managers, two loading panels, and a single content placeholder inside a padded div.
' FrameworkInitialize calls BuildControlTree, which calls the per-control builder functions in
' document order and adds each result, between literal markup, through IParserAccessor. Each
' builder stores its new control in the matching field before returning it, so those fields are
' set once initialization has run. Content pages fill the placeholder through ContentTemplates
' under the key "cph_01".
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    Public Class editor_builder_mp_popup_master
        Inherits Global.editor_builder_mp_popup

        ''' <summary>
        ''' Template rendered into cph_01; set either through Template_cph_01 or from
        ''' ContentTemplates when the placeholder is built.
        ''' </summary>
        Private _templateCph01 As ITemplate

        ''' <summary>
        ''' The registered ID "cph_01" must match both the placeholder's ID and the key read from
        ''' ContentTemplates in BuildControlCph01, or content pages cannot target the region.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/builder/mp_popup.master"
            ContentPlaceHolders.Add("cph_01")
        End Sub

        ''' <summary>
        ''' TemplateInstance.Single means the template is instantiated once, so controls declared
        ''' inside it can be reached as ordinary members; MasterPage is the naming container.
        ''' </summary>
        <TemplateInstanceAttribute(TemplateInstance.Single)>
        <TemplateContainer(GetType(MasterPage))>
        Public Overridable Property Template_cph_01() As ITemplate
            Get
                Return _templateCph01
            End Get
            Set(ByVal value As ITemplate)
                _templateCph01 = value
            End Set
        End Property

        ''' <summary>
        ''' The head holds only an empty title; "head" passed to HtmlHead is the tag name.
        ''' </summary>
        Private Function BuildControlHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Return head
        End Function

        ''' <summary>
        ''' Added ahead of the Telerik AJAX controls in the form, which need a ScriptManager on the
        ''' page.
        ''' </summary>
        Private Function BuildControlSm() As ScriptManager
            Dim ctrl As New ScriptManager()
            sm = ctrl
            ctrl.ID = "sm"
            Return ctrl
        End Function

        Private Function BuildControlHidUpdate() As HiddenField
            Dim ctrl As New HiddenField()
            hid_update = ctrl
            ctrl.ID = "hid_update"
            Return ctrl
        End Function

        Private Function BuildControlHidAjaxRequestArgs() As HiddenField
            Dim ctrl As New HiddenField()
            hid_AjaxRequestArgs = ctrl
            ctrl.ID = "hid_AjaxRequestArgs"
            Return ctrl
        End Function

        ''' <summary>
        ''' The skin is applied before the ID is assigned; the two loading panel builders and the
        ''' window manager builder follow the same order.
        ''' </summary>
        Private Function BuildControlRAjaxManager() As RadAjaxManager
            Dim ctrl As New RadAjaxManager()
            rAjaxManager = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "rAjaxManager"
            Return ctrl
        End Function

        Private Function BuildControlRAjaxLoadPanel() As RadAjaxLoadingPanel
            Dim ctrl As New RadAjaxLoadingPanel()
            rAjaxLoadPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "rAjaxLoadPanel"
            Return ctrl
        End Function

        Private Function BuildControlRAjaxLoadPanelSmall() As RadAjaxLoadingPanel
            Dim ctrl As New RadAjaxLoadingPanel()
            rAjaxLoadPanelSmall = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "rAjaxLoadPanelSmall"
            Return ctrl
        End Function

        Private Function BuildControlRWinManager() As RadWindowManager
            Dim ctrl As New RadWindowManager()
            rWinManager = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "rWinManager"
            Return ctrl
        End Function

        Private Function BuildControlCph01() As ContentPlaceHolder
            Dim ctrl As New ContentPlaceHolder()
            cph_01 = ctrl
            ctrl.ID = "cph_01"
            ' If a content page is attached but supplies no "cph_01" entry, the lookup yields
            ' Nothing and overwrites any template set through the property, leaving the
            ' placeholder empty.
            If ContentTemplates IsNot Nothing Then
                _templateCph01 = CType(ContentTemplates("cph_01"), ITemplate)
            End If
            ' Template controls are created inside the placeholder only when a template exists;
            ' otherwise the placeholder renders nothing.
            If _templateCph01 IsNot Nothing Then
                InstantiateInContentPlaceHolder(ctrl, _templateCph01)
            End If
            Return ctrl
        End Function

        ''' <summary>
        ''' Children render in the order they are added, so ScriptManager comes first and the
        ''' placeholder stays between the literals that open and close the div_master wrapper with
        ''' its 10px padding.
        ''' </summary>
        Private Function BuildControlForm1() As HtmlForm
            Dim frm As New HtmlForm()
            form1 = frm
            frm.ID = "form1"
            Dim parser As IParserAccessor = frm
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControlSm())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControlHidUpdate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControlHidAjaxRequestArgs())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControlRAjaxManager())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControlRAjaxLoadPanel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControlRAjaxLoadPanelSmall())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControlRWinManager())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""div_master"" style=""padding:10px;"">" & vbCrLf & "            "))
            parser.AddParsedSubObject(BuildControlCph01())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "    "))
            Return frm
        End Function

        ''' <summary>
        ''' Called only with Me from FrameworkInitialize; the whole page, from doctype to closing
        ''' html tag, is built from literals plus the head and form.
        ''' </summary>
        Private Sub BuildControlTree(ByVal ctrl As editor_builder_mp_popup_master)
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            parser.AddParsedSubObject(BuildControlHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildControlForm1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' False turns off name-based wiring of Page_* handlers for this master, so such handlers
        ''' run only if attached with Handles.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The base runs first, then the tree is built, so every child control and field exists
        ''' before any Init event fires.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub
    End Class
End Namespace
