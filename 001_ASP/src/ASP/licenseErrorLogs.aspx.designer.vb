Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_licensing_licenseerrorlogs_aspx
        Inherits Global.editor_licensing_licenseErrorLogs

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/editor/licensing/licenseErrorLogs.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/licensing/licenseErrorLogs.aspx"
                dependencies(1) = "~/editor/builder/mp_popup.master"
                dependencies(2) = "~/editor/builder/mp_popup.master.vb"
                dependencies(3) = "~/editor/licensing/licenseErrorLogs.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "    <table cellpadding=""0"" cellspacing=""0"" class=""holderContent"">" & vbCrLf & "        <tr>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 265, 99, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlrGrid() As Global.Telerik.Web.UI.RadGrid
            Dim grid As Global.Telerik.Web.UI.RadGrid = New Global.Telerik.Web.UI.RadGrid()
            Me.rGrid = grid
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "rGrid"
            Me.__PageInspector_SetTraceData(New Object() {grid, Nothing, 364, 45, False})
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("</td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 409, 36, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
            Dim headerLiteral As System.Web.UI.LiteralControl = Me.__BuildControl__control2()
            Dim grid As Global.Telerik.Web.UI.RadGrid
            Dim footerLiteral As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(headerLiteral)
            grid = Me.__BuildControlrGrid()
            parser.AddParsedSubObject(grid)
            footerLiteral = Me.__BuildControl__control3()
            parser.AddParsedSubObject(footerLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_licensing_licenseerrorlogs_aspx)
            __ctrl.Title = ""
            __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 778408110
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
