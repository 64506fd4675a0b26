' Builds the page's control tree on top of its code-behind class and points it at the mp_editor
' master page. On each request the framework calls FrameworkInitialize, which sets the master
' page, registers a content template for the "cph_01" placeholder and then attaches the shared
' file-dependency list. When the master page runs that template, it adds a whitespace literal, one
' polling user control stored in the inherited statsPolling field, and a closing literal, in that
' order. Each control built is passed to an optional trace hook that does nothing when its helper
' type cannot be loaded.
Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_stats_statspollingall_aspx
        Inherits Global.editor_stats_statsPollingAll
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by all instances: after the first constructor sets it, later constructions reuse
        ''' __fileDependencies instead of rebuilding the list.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Resolved once, when the class is first used; it stays Nothing when the helper type is
        ''' not loadable, and that turns every trace call into a no-op.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/stats/statsPollingAll.aspx"
            If Not __initialized Then
                ' Six slots, indices 0 to 5: the page, its master and the user control, each with
                ' its code file.
                Dim dependencies(5) As String
                dependencies(0) = "~/editor/stats/statsPollingAll.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/stats/statsPollingAll.aspx.vb"
                dependencies(4) = "~/editor/stats/statsPolling.ascx"
                dependencies(5) = "~/editor/stats/statsPolling.ascx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' This runs on every construction, outside the one-time block. ScriptTimeout is in
            ' seconds, so 30,000,000 s is about 347 days.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' False stops the framework from binding handlers such as Page_Load by name, so
                ' the code-behind must attach its events explicitly.
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            ' The array is handed unchanged to the helper through reflection.
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 357, 6, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            ' throwOnError is False, so a missing assembly yields Nothing rather than an
            ' exception.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' The Nothing target invokes it as a static method.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlstatsPolling() As editor_stats_statspolling_ascx
            Dim pollingControl As New editor_stats_statspolling_ascx()
            ' The field is assigned before initialization, so code-behind can reach the control
            ' through statsPolling.
            statsPolling = pollingControl
            pollingControl.InitializeAsUserControl(Me.Page)
            pollingControl.ID = "statsPolling"
            Me.__PageInspector_SetTraceData(New Object() {pollingControl, Nothing, 363, 53, False})
            Return pollingControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 416, 2, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
            ' Controls render in the order they are added here: leading whitespace, the polling
            ' control, then the closing newline.
            Dim leadingLiteral As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(leadingLiteral)
            Dim pollingControl As editor_stats_statspolling_ascx = __BuildControlstatsPolling()
            parser.AddParsedSubObject(pollingControl)
            Dim trailingLiteral As System.Web.UI.LiteralControl = __BuildControl__control3()
            parser.AddParsedSubObject(trailingLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_stats_statspollingall_aspx)
            __ctrl.Title = ""
            ' This must be set here, during FrameworkInitialize, because ASP.NET rejects a
            ' MasterPageFile change after PreInit.
            __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
            InitializeCulture()
            ' The delegate is not run now; the master page calls __BuildControlContent1 when it
            ' instantiates its cph_01 placeholder.
            AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(AddressOf __BuildControlContent1))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            ' The dependencies are added after the tree is built, using the list that the first
            ' constructor stored.
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1212956262
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
