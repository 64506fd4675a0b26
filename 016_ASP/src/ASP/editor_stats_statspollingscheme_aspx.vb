' Builds the page's control tree on top of its code-behind class and points it at the mp_popup
' master page. FrameworkInitialize sets that master, registers a "cph_01" content template and
' attaches file dependencies that the first constructor collects once per process. When the
' template runs, it adds a whitespace literal, the polling user control, which is also stored in
' the inherited statsPolling field, and a trailing newline. Each control is reported to a trace
' hook that stays inert unless its helper type resolves at class load.
Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_stats_statspollingscheme_aspx
        Inherits Global.editor_stats_statsPollingScheme
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Set once by the first constructor; every later instance skips rebuilding the dependency
        ''' list.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Nothing when the helper cannot be found, and each __PageInspector_SetTraceData call then
        ''' returns without doing anything.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/stats/statsPollingScheme.aspx"
            If Not __initialized Then
                ' Lists six paths: this page, the popup master and the polling control, each with
                ' its code file.
                Dim dependencies(5) As String
                dependencies(0) = "~/editor/stats/statsPollingScheme.aspx"
                dependencies(1) = "~/editor/builder/mp_popup.master"
                dependencies(2) = "~/editor/builder/mp_popup.master.vb"
                dependencies(3) = "~/editor/stats/statsPollingScheme.aspx.vb"
                dependencies(4) = "~/editor/stats/statsPolling.ascx"
                dependencies(5) = "~/editor/stats/statsPolling.ascx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' This is applied on every construction; the value is in seconds, which is roughly 347
            ' days.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' With False, handlers are not matched to page events by name.
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 362, 6, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            ' Passing False for throwOnError makes an absent assembly produce Nothing instead of
            ' throwing.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                ' GetMethod returns Nothing when no public method has this name.
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                ' The method is called as a static method with the array as its arguments.
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlstatsPolling() As editor_stats_statspolling_ascx
            Dim pollingControl As New editor_stats_statspolling_ascx()
            ' The field is assigned first so the code-behind sees the same instance that is added
            ' to the tree.
            statsPolling = pollingControl
            ' This ties the user control to the hosting page before its ID is set.
            pollingControl.InitializeAsUserControl(Me.Page)
            pollingControl.ID = "statsPolling"
            Me.__PageInspector_SetTraceData(New Object() {pollingControl, Nothing, 368, 53, False})
            Return pollingControl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 421, 2, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
            ' The order of AddParsedSubObject calls sets the render order inside the placeholder.
            Dim leadingLiteral As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(leadingLiteral)
            Dim pollingControl As editor_stats_statspolling_ascx = __BuildControlstatsPolling()
            parser.AddParsedSubObject(pollingControl)
            Dim trailingLiteral As System.Web.UI.LiteralControl = __BuildControl__control3()
            parser.AddParsedSubObject(trailingLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_stats_statspollingscheme_aspx)
            __ctrl.Title = ""
            ' ASP.NET accepts a master page assignment only before PreInit ends, which is why it
            ' is made during tree construction.
            __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
            InitializeCulture()
            ' The builder defers __BuildControlContent1 until the popup master fills its cph_01
            ' placeholder.
            AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(AddressOf __BuildControlContent1))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            ' This relies on __fileDependencies, which the constructor has already filled by the
            ' time this runs.
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1212956262
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' The request is handled entirely by the base implementation.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
