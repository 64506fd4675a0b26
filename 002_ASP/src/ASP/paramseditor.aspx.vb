' Builds the server control tree for the phone parameters editor page, which runs inside the popup
' master page. The constructor gathers the page's file dependency list once into shared fields,
' and FrameworkInitialize builds the tree and then attaches that list. The tree sets the master
' page and registers a template for the cph_01 placeholder. That template adds, in a fixed order,
' four hidden fields, a layout table holding a tab strip, a save button and a loading image, and
' then a multi-page control. That order is the order the controls render in.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_phone_params_paramseditor_aspx
        Inherits Global.editor_phone_params_paramsEditor
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance of the page. The first constructed instance sets it, and later
        ''' instances skip rebuilding the dependency list.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped dependency list built once in the constructor and reused by every
        ''' instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/phone_params/paramsEditor.aspx"
            If Not __initialized Then
                ' Dim dependencies(5) gives six slots, indices 0 through 5, and each slot is
                ' filled below. Adding a file means raising the upper bound as well, or the extra
                ' assignment goes out of range.
                Dim dependencies(5) As String
                dependencies(0) = "~/editor/phone_params/paramsEditor.aspx"
                dependencies(1) = "~/editor/builder/mp_popup.master"
                dependencies(2) = "~/editor/builder/mp_popup.master.vb"
                dependencies(3) = "~/editor/phone_params/paramsEditor.aspx.vb"
                dependencies(4) = "~/editor/phone_params/paramsEditorGroup.ascx"
                dependencies(5) = "~/editor/phone_params/paramsEditorGroup.ascx.vb"
                ' The flag is set only after the wrapped list has been stored, so an instance that
                ' sees it True finds __fileDependencies already filled.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so this lets a request for this page run for a very
            ' long time before the server aborts it.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based wiring of page events such as Page_Load. Handlers
        ''' must be attached explicitly to run.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' Each hidden-field builder stores the new control in the matching member before returning
        ''' it. That member then points at the same instance placed in the tree, and its ID is what
        ''' the field's posted value is keyed by.
        ''' </summary>
        Private Function __BuildControlhid_SchemeGUID() As HiddenField
            Dim field As New HiddenField()
            hid_SchemeGUID = field
            field.TemplateControl = Me
            field.ID = "hid_SchemeGUID"
            Return field
        End Function

        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function __BuildControlhid_MaxProxies() As HiddenField
            Dim field As New HiddenField()
            hid_MaxProxies = field
            field.TemplateControl = Me
            field.ID = "hid_MaxProxies"
            Return field
        End Function

        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function __BuildControlhid_MaxProxiesTemplate() As HiddenField
            Dim field As New HiddenField()
            hid_MaxProxiesTemplate = field
            field.TemplateControl = Me
            field.ID = "hid_MaxProxiesTemplate"
            Return field
        End Function

        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function __BuildControlhid_ParamsGUID() As HiddenField
            Dim field As New HiddenField()
            hid_ParamsGUID = field
            field.TemplateControl = Me
            field.ID = "hid_ParamsGUID"
            Return field
        End Function

        Private Function __BuildControl__control6() As LiteralControl
            ' The layout table's markup is split across this literal and __control7 and
            ' __control8. This one opens the table and a bottom-aligned cell for the tab strip, so
            ' the three must stay in sequence around the controls between them.
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "<table cellpadding=""0"" cellspacing=""0"" class=""holderContent"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td style=""vertical-align:bottom"">")
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' The theme skin is applied before the ID is set, matching the other skinnable controls in
        ''' this page.
        ''' </summary>
        Private Function __BuildControlrStrip() As RadTabStrip
            Dim strip As New RadTabStrip()
            rStrip = strip
            strip.TemplateControl = Me
            strip.ApplyStyleSheetSkin(Me)
            strip.ID = "rStrip"
            Return strip
        End Function

        Private Function __BuildControl__control7() As LiteralControl
            ' Closes the tab strip cell and opens the right-aligned cell that holds the save
            ' button and the loading image.
            Dim literal As New LiteralControl("</td>" & vbCrLf & "        <td style=""text-align:right;"">")
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function __BuildControlbtn_Save() As ImageButton
            Dim button As New ImageButton()
            btn_Save = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_Save"
            Return button
        End Function

        Private Function __BuildControlimg_loading() As Image
            Dim img As New Image()
            img_loading = img
            img.TemplateControl = Me
            img.ApplyStyleSheetSkin(Me)
            img.ID = "img_loading"
            Return img
        End Function

        Private Function __BuildControl__control8() As LiteralControl
            ' Closes the layout table, so the multi-page control added after it renders below the
            ' tab strip row.
            Dim literal As New LiteralControl("</td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>" & vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function __BuildControlrMultiPage() As RadMultiPage
            Dim multiPage As New RadMultiPage()
            rMultiPage = multiPage
            multiPage.TemplateControl = Me
            multiPage.ApplyStyleSheetSkin(Me)
            multiPage.ID = "rMultiPage"
            Return multiPage
        End Function

        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & "    " & vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        ''' <summary>
        ''' Run when the master page instantiates the cph_01 placeholder, with __ctrl being that
        ''' placeholder's container. Each AddParsedSubObject call appends a child, so the call order
        ''' here fixes the rendered markup order.
        ''' </summary>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim literal2 As LiteralControl = __BuildControl__control2()
            Dim strip As RadTabStrip
            Dim literal7 As LiteralControl
            Dim saveButton As ImageButton
            Dim loadingImage As Image
            Dim literal8 As LiteralControl
            Dim multiPage As RadMultiPage
            Dim literal9 As LiteralControl
            Dim schemeField As HiddenField
            Dim literal3 As LiteralControl
            Dim maxProxiesField As HiddenField
            Dim literal4 As LiteralControl
            Dim maxProxiesTemplateField As HiddenField
            Dim literal5 As LiteralControl
            Dim paramsField As HiddenField
            Dim literal6 As LiteralControl
            ' The container is used through IParserAccessor so children can be added the same way
            ' parsed markup would add them.
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal2)
            schemeField = __BuildControlhid_SchemeGUID()
            parser.AddParsedSubObject(schemeField)
            literal3 = __BuildControl__control3()
            parser.AddParsedSubObject(literal3)
            maxProxiesField = __BuildControlhid_MaxProxies()
            parser.AddParsedSubObject(maxProxiesField)
            literal4 = __BuildControl__control4()
            parser.AddParsedSubObject(literal4)
            maxProxiesTemplateField = __BuildControlhid_MaxProxiesTemplate()
            parser.AddParsedSubObject(maxProxiesTemplateField)
            literal5 = __BuildControl__control5()
            parser.AddParsedSubObject(literal5)
            paramsField = __BuildControlhid_ParamsGUID()
            parser.AddParsedSubObject(paramsField)
            literal6 = __BuildControl__control6()
            parser.AddParsedSubObject(literal6)
            strip = __BuildControlrStrip()
            parser.AddParsedSubObject(strip)
            literal7 = __BuildControl__control7()
            parser.AddParsedSubObject(literal7)
            saveButton = __BuildControlbtn_Save()
            parser.AddParsedSubObject(saveButton)
            loadingImage = __BuildControlimg_loading()
            parser.AddParsedSubObject(loadingImage)
            literal8 = __BuildControl__control8()
            parser.AddParsedSubObject(literal8)
            multiPage = __BuildControlrMultiPage()
            parser.AddParsedSubObject(multiPage)
            literal9 = __BuildControl__control9()
            parser.AddParsedSubObject(literal9)
        End Sub

        Private Sub __BuildControlTree(ByVal __ctrl As editor_phone_params_paramseditor_aspx)
            ' The master page file is set before the content template is registered, because
            ' content for cph_01 is only used through that master.
            __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
            InitializeCulture()
            ' Only the builder delegate is registered here. __BuildControlContent1 runs later,
            ' when the placeholder is created, not during this call.
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            ' This whitespace literal is the page's own direct child. All visible content comes
            ' through the cph_01 template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        ''' <summary>
        ''' The base initialization runs first, then the tree is built. The shared dependencies are
        ''' attached last, and they were filled by the constructor, which always runs before this
        ''' override.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed constant is returned rather than computed at runtime.
            Return 508640046
        End Function

        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Forwards the request unchanged to the base page processing, which drives the page
            ' life cycle, including FrameworkInitialize.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
