Option Strict On
Option Explicit On


Namespace ASP
<Global.System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class editor_phone_params_accounts_v2_aspx
    Inherits Global.editor_phone_params_accounts_v2

    Private Shared __initialized As Boolean

    Private Shared __fileDependencies As Object

    Private Shared __PageInspector_SetTraceDataMethod As Global.System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/editor/phone_params/accounts.v2.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/editor/phone_params/accounts.v2.aspx"
            dependencies(1) = "~/editor/builder/mp_popup2.master"
            dependencies(2) = "~/editor/builder/mp_popup2.master.vb"
            dependencies(3) = "~/editor/phone_params/accounts.v2.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As Global.System.Web.UI.LiteralControl
        Dim __ctrl As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl(vbCrLf & "    ")
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 259, 6, True})
        Return __ctrl
    End Function

    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As Global.System.Reflection.MethodInfo
        Dim helperType As Global.System.Type = Global.System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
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

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_schemeGUID() As Global.System.Web.UI.WebControls.HiddenField
        Dim __ctrl As Global.System.Web.UI.WebControls.HiddenField = New Global.System.Web.UI.WebControls.HiddenField()
        Me.hid_schemeGUID = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hid_schemeGUID"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 265, 54, False})
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As Global.System.Web.UI.LiteralControl
        Dim __ctrl As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl(vbCrLf & "    ")
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 319, 6, True})
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhid_groupGUID() As Global.System.Web.UI.WebControls.HiddenField
        Dim __ctrl As Global.System.Web.UI.WebControls.HiddenField = New Global.System.Web.UI.WebControls.HiddenField()
        Me.hid_groupGUID = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hid_groupGUID"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 325, 53, False})
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As Global.System.Web.UI.LiteralControl
        Dim __ctrl As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl(vbCrLf & "    ")
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 378, 6, True})
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_back() As Global.System.Web.UI.WebControls.Button
        Dim __ctrl As Global.System.Web.UI.WebControls.Button = New Global.System.Web.UI.WebControls.Button()
        Me.btn_back = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btn_back"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 384, 43, False})
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As Global.System.Web.UI.LiteralControl
        Dim __ctrl As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl(vbCrLf & "    ")
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 427, 6, True})
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlrGrid() As Global.Telerik.Web.UI.RadGrid
        Dim __ctrl As Global.Telerik.Web.UI.RadGrid = New Global.Telerik.Web.UI.RadGrid()
        Me.rGrid = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "rGrid"
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 433, 45, False})
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As Global.System.Web.UI.LiteralControl
        Dim __ctrl As Global.System.Web.UI.LiteralControl = New Global.System.Web.UI.LiteralControl(vbCrLf)
        __ctrl.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {__ctrl, Nothing, 478, 2, True})
        Return __ctrl
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(ByVal __ctrl As Global.System.Web.UI.Control)
        Dim literal2 As Global.System.Web.UI.LiteralControl = Me.__BuildControl__control2()
        Dim schemeField As Global.System.Web.UI.WebControls.HiddenField
        Dim literal3 As Global.System.Web.UI.LiteralControl
        Dim groupField As Global.System.Web.UI.WebControls.HiddenField
        Dim literal4 As Global.System.Web.UI.LiteralControl
        Dim backButton As Global.System.Web.UI.WebControls.Button
        Dim literal5 As Global.System.Web.UI.LiteralControl
        Dim grid As Global.Telerik.Web.UI.RadGrid
        Dim literal6 As Global.System.Web.UI.LiteralControl
        Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
        __parser.AddParsedSubObject(literal2)
        schemeField = Me.__BuildControlhid_schemeGUID()
        __parser.AddParsedSubObject(schemeField)
        literal3 = Me.__BuildControl__control3()
        __parser.AddParsedSubObject(literal3)
        groupField = Me.__BuildControlhid_groupGUID()
        __parser.AddParsedSubObject(groupField)
        literal4 = Me.__BuildControl__control4()
        __parser.AddParsedSubObject(literal4)
        backButton = Me.__BuildControlbtn_back()
        __parser.AddParsedSubObject(backButton)
        literal5 = Me.__BuildControl__control5()
        __parser.AddParsedSubObject(literal5)
        grid = Me.__BuildControlrGrid()
        __parser.AddParsedSubObject(grid)
        literal6 = Me.__BuildControl__control6()
        __parser.AddParsedSubObject(literal6)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As editor_phone_params_accounts_v2_aspx)
        __ctrl.Title = ""
        __ctrl.MasterPageFile = "~/editor/builder/mp_popup2.master"
        Me.InitializeCulture()
        Me.AddContentTemplate("cph_01", New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1121115806
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
