' Sets up the stats scheme page at run time: it places the page under the editor master page,
' fills that master's cph_01 placeholder with two named divs, and records the files the page
' depends on. The constructor builds the dependency list once, guarded by shared fields, while
' FrameworkInitialize builds the control tree and attaches that list on each instance. The div
' builders also store each div in the inherited div_schemes and div_chart fields, which the page's
' code uses to reach them by ClientID.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_stats_statsscheme_aspx
        Inherits Global.editor_stats_statsScheme

        ''' <summary>
        ''' Shared by all instances and set after the first construction, so the dependency array is
        ''' wrapped only once per application domain.
        ''' </summary>
        Private Shared pInitialized As Boolean
        Private Shared pFileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/stats/statsScheme.aspx"
            If Not pInitialized Then
                Dim dependencies As String() = New String(3) {}
                dependencies(0) = "~/editor/stats/statsScheme.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/stats/statsScheme.aspx.vb"
                pFileDependencies = GetWrappedFileDependencies(dependencies)
                pInitialized = True
            End If
            ' Runs on every construction, not just the first; ScriptTimeout is measured in
            ' seconds.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers such as Page_Load are not wired up by their names, so the
        ''' page's code must attach its handlers through Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function BuildLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildControlDivSchemes() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_schemes = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_schemes"
            Return ctrl
        End Function

        Private Function BuildControlDivChart() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_chart = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_chart"
            ' The fixed height gives the chart a box to draw into, and the width is relative to
            ' its container.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:90%; height:600px; margin:0 auto;")
            Return ctrl
        End Function

        ''' <summary>
        ''' The order of the AddParsedSubObject calls is the render order: whitespace, div_schemes,
        ''' whitespace, div_chart, whitespace.
        ''' </summary>
        Private Sub BuildControlContent1(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildControlDivSchemes())
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildControlDivChart())
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & "        " & vbCrLf))
        End Sub

        Private Sub BuildControlTree(ctrl As editor_stats_statsscheme_aspx)
            ctrl.Title = ""
            ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
            InitializeCulture()
            ' The template runs only when the master page creates its cph_01 content, so
            ' BuildControlContent1 runs later than this line.
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContent1)))
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Uses the list prepared once in the constructor, so every instance reports the same
            ' dependencies.
            AddWrappedFileDependencies(pFileDependencies)
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -160364543
        End Function

        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
