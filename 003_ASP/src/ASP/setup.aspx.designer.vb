Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class editor_phone_params_setup_aspx
        Inherits Global.editor_phone_params_setup

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/phone_params/setup.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/phone_params/setup.aspx"
                dependencies(1) = "~/editor/builder/mp_popup.master"
                dependencies(2) = "~/editor/builder/mp_popup.master.vb"
                dependencies(3) = "~/editor/phone_params/setup.aspx.vb"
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

        <DebuggerNonUserCode>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    <style>" & vbCrLf &
                "        hr { height:1px; border:none; border-top:dotted 1px dimgray; background:white; }" & vbCrLf &
                "        .div_directSetup { display:table; }" & vbCrLf &
                "        .div_directSetup > div { display:table-cell; vertical-align:middle; padding:4px; }" & vbCrLf &
                "        .div_permalinks a > div { display:table; }" & vbCrLf &
                "        .div_permalinks a > div > div { display:table-cell; vertical-align:middle; padding:4px; }" & vbCrLf &
                "        .div_permalinks a > div > div:nth-child(2) { font-size:200%; text-transform:uppercase; }" & vbCrLf &
                "        .div_createSetups { display:table; margin:4px; }" & vbCrLf &
                "        .div_createSetups table { margin:10px auto; border:solid 1px steelblue; border-radius:5px;  border-collapse:unset; }" & vbCrLf &
                "        .div_createSetups table:hover { background:gainsboro; }" & vbCrLf &
                "        .div_createSetups table td { text-align:center; padding:10px 15px; }" & vbCrLf &
                "        .div_permalinks { margin:4px; }" & vbCrLf &
                "    </style>" & vbCrLf &
                "    " & vbCrLf &
                "    <div class=""div_directSetup"">" & vbCrLf &
                "        <div>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 246, 927, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode>
        Private Function __BuildControllbl_directSetup() As Label
            Dim ctrl As New Label()
            lbl_directSetup = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_directSetup"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1173, 49, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "        <div>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1222, 21, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControldd_directSetupTemplates() As DropDownList
            Dim ctrl As New DropDownList()
            dd_directSetupTemplates = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "dd_directSetupTemplates"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1243, 64, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "        <div>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1307, 21, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtn_directSetupEXE() As ImageButton
            Dim ctrl As New ImageButton()
            btn_directSetupEXE = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_directSetupEXE"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1328, 58, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "        <div>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1386, 21, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtn_directSetupMSI() As ImageButton
            Dim ctrl As New ImageButton()
            btn_directSetupMSI = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_directSetupMSI"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1407, 58, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "    </div>" & vbCrLf & "        " & vbCrLf & "    <hr />" & vbCrLf & vbCrLf & "    <div class=""div_createSetups"">" & vbCrLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1465, 88, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlval_versionInfo() As Label
            Dim ctrl As New Label()
            val_versionInfo = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "val_versionInfo"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1553, 49, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        <div>" & vbCrLf & "            <table>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1602, 110, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControllbl_builtIt() As Label
            Dim ctrl As New Label()
            lbl_builtIt = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_builtIt"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1712, 45, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                        <br /><br />" & vbCrLf & "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1757, 64, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtn_buildIt() As ImageButton
            Dim ctrl As New ImageButton()
            btn_buildIt = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_buildIt"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1821, 51, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </div>" & vbCrLf & "    </div>" & vbCrLf & vbCrLf & "    <hr />" & vbCrLf & vbCrLf & "    <div class=""div_permalinks"">" & vbCrLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1872, 160, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControldiv_permalinksText() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_permalinksText = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_permalinksText"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2032, 46, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2078, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControldiv_permalink_exe() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_permalink_exe = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_permalink_exe"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2088, 45, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2133, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControldiv_permalink_msi() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_permalink_msi = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_permalink_msi"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2143, 45, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    </div>" & vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2188, 16, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent1(__ctrl As Control)
            Dim styleLiteral As LiteralControl = __BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(styleLiteral)
            parser.AddParsedSubObject(__BuildControllbl_directSetup())
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControldd_directSetupTemplates())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControlbtn_directSetupEXE())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControlbtn_directSetupMSI())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControlval_versionInfo())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControllbl_builtIt())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControlbtn_buildIt())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControldiv_permalinksText())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControldiv_permalink_exe())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControldiv_permalink_msi())
            parser.AddParsedSubObject(__BuildControl__control12())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(__ctrl As editor_phone_params_setup_aspx)
            __ctrl.Title = ""
            __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("cph_01", New CompiledTemplateBuilder(AddressOf __BuildControlContent1))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -196774569
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
