Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_licensing_licensecalculationbis_aspx
        Inherits Global.editor_licensing_licenseCalculationBIS

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/licensing/licenseCalculationBIS.aspx"
            If Not __initialized Then
                Dim dependencies As String() = New String(3) {}
                dependencies(0) = "~/editor/licensing/licenseCalculationBIS.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/licensing/licenseCalculationBIS.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf &
                "    <style>" & vbCrLf &
                "        .div_results { display:inline-block; }" & vbCrLf &
                "        .div_results > div { border-bottom:solid 1px silver; margin-top:30px; }" & vbCrLf &
                "        .div_results > div > div { font-weight:bold; font-size:200%; display:block; color:silver; border-bottom:dashed 1px gainsboro; }" & vbCrLf &
                "        .div_results > div > table td { padding:3px; min-width:64px; height:64px; text-align:center; }" & vbCrLf &
                "        .td_loading { background:url(../../skins/default/images/loading16.gif) 50% 50% no-repeat; }" & vbCrLf &
                "        .td_error { background:url(../../skins/default/images/ico48_alert.png) 50% 50% no-repeat; vertical-align:bottom; }" & vbCrLf &
                "    </style>" & vbCrLf &
                "    " & vbCrLf &
                "    <table class=""tbl_header"">" & vbCrLf &
                "        <tr>" & vbCrLf &
                "            <td>Profil:</td>" & vbCrLf &
                "            <td>Artikel:</td>" & vbCrLf &
                "            <td>Lizenzenpreis:</td>" & vbCrLf &
                "            <td>&nbsp;</td>" & vbCrLf &
                "        </tr>" & vbCrLf &
                "        <tr>" & vbCrLf &
                "            <td>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 306, 850, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            Dim traceHelpers As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If traceHelpers IsNot Nothing Then
                Return traceHelpers.GetMethod(helperName)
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
        Private Function __BuildControldd_customers() As DropDownList
            Dim ctrl As New DropDownList()
            dd_customers = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dd_customers"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1156, 53, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1209, 23, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldd_schemes() As DropDownList
            Dim ctrl As New DropDownList()
            dd_schemes = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dd_schemes"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1232, 51, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1283, 23, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_get() As Button
            Dim ctrl As New Button()
            btn_get = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_get"
            ctrl.Text = "Abrechnung"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1306, 60, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl("</td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf & "    " & vbCrLf & "    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1366, 46, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_date() As HiddenField
            Dim ctrl As New HiddenField()
            hid_date = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hid_date"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1412, 48, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1460, 6, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_results() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_results = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_results"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "div_results")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1466, 59, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1525, 8, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_licenseCalculation_console() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_licenseCalculation_console = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_licenseCalculation_console"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "div_licenseCalculation_console")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1533, 97, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1630, 4, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim headerLiteral As LiteralControl = __BuildControl__control2()
            Dim resultsDiv As HtmlGenericControl
            Dim literal7 As LiteralControl
            Dim consoleDiv As HtmlGenericControl
            Dim literal8 As LiteralControl
            Dim customersList As DropDownList
            Dim literal3 As LiteralControl
            Dim schemesList As DropDownList
            Dim literal4 As LiteralControl
            Dim getButton As Button
            Dim literal5 As LiteralControl
            Dim dateField As HiddenField
            Dim literal6 As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(headerLiteral)
            customersList = __BuildControldd_customers()
            parser.AddParsedSubObject(customersList)
            literal3 = __BuildControl__control3()
            parser.AddParsedSubObject(literal3)
            schemesList = __BuildControldd_schemes()
            parser.AddParsedSubObject(schemesList)
            literal4 = __BuildControl__control4()
            parser.AddParsedSubObject(literal4)
            getButton = __BuildControlbtn_get()
            parser.AddParsedSubObject(getButton)
            literal5 = __BuildControl__control5()
            parser.AddParsedSubObject(literal5)
            dateField = __BuildControlhid_date()
            parser.AddParsedSubObject(dateField)
            literal6 = __BuildControl__control6()
            parser.AddParsedSubObject(literal6)
            resultsDiv = __BuildControldiv_results()
            parser.AddParsedSubObject(resultsDiv)
            literal7 = __BuildControl__control7()
            parser.AddParsedSubObject(literal7)
            consoleDiv = __BuildControldiv_licenseCalculation_console()
            parser.AddParsedSubObject(consoleDiv)
            literal8 = __BuildControl__control8()
            parser.AddParsedSubObject(literal8)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_licensing_licensecalculationbis_aspx)
            __ctrl.Title = ""
            __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1715178467
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
