Option Strict On
Option Explicit On


Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class editor_phone_params_messageeditor_aspx
    Inherits Global.editor_phone_params_messageEditor

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/editor/phone_params/messageEditor.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/editor/phone_params/messageEditor.aspx"
            dependencies(1) = "~/editor/builder/mp_popup.master"
            dependencies(2) = "~/editor/builder/mp_popup.master.vb"
            dependencies(3) = "~/editor/phone_params/messageEditor.aspx.vb"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "       " & vbCrLf & "<table cellpadding=""0"" cellspacing=""0"" style=""width:100%"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td>" & vbCrLf & "            <table cellpadding=""0"" cellspacing=""0"" style=""width:100%"">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        <table cellpadding=""2"" cellspacing=""0"" style=""text-align:center"">" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 275
        traceData(3) = 378
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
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
    Private Function __BuildControllbl_Width() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_Width = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_Width"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 653
        traceData(3) = 43
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 696
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_Height() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_Height = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_Height"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 739
        traceData(3) = 44
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 783
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_Modal() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_Modal = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_Modal"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 826
        traceData(3) = 43
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 869
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_FadeInMS() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_FadeInMS = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_FadeInMS"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 912
        traceData(3) = 46
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 958
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_FormBorder() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_FormBorder = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_FormBorder"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1001
        traceData(3) = 48
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1049
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_Position() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_Position = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_Position"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1092
        traceData(3) = 46
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1138
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_TopMost() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_TopMost = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_TopMost"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1181
        traceData(3) = 45
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1226
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllbl_MessageDateLimit() As System.Web.UI.WebControls.Label
        Dim ctrl As New System.Web.UI.WebControls.Label()
        lbl_MessageDateLimit = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_MessageDateLimit"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1269
        traceData(3) = 54
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                            </tr>" & vbCrLf & "                            <tr>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1323
        traceData(3) = 112
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltBox_Width() As System.Web.UI.WebControls.TextBox
        Dim ctrl As New System.Web.UI.WebControls.TextBox()
        tBox_Width = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_Width"
        ctrl.Columns = 2
        ctrl.MaxLength = 3
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1435
        traceData(3) = 72
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1507
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltBox_Height() As System.Web.UI.WebControls.TextBox
        Dim ctrl As New System.Web.UI.WebControls.TextBox()
        tBox_Height = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_Height"
        ctrl.Columns = 2
        ctrl.MaxLength = 3
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1550
        traceData(3) = 73
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1623
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcBox_Modal() As System.Web.UI.WebControls.CheckBox
        Dim ctrl As New System.Web.UI.WebControls.CheckBox()
        cBox_Modal = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cBox_Modal"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1666
        traceData(3) = 47
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1713
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltBox_FadeInMS() As System.Web.UI.WebControls.TextBox
        Dim ctrl As New System.Web.UI.WebControls.TextBox()
        tBox_FadeInMS = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_FadeInMS"
        ctrl.Columns = 2
        ctrl.MaxLength = 4
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1756
        traceData(3) = 75
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1831
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcBox_FormBorder() As System.Web.UI.WebControls.CheckBox
        Dim ctrl As New System.Web.UI.WebControls.CheckBox()
        cBox_FormBorder = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cBox_FormBorder"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1874
        traceData(3) = 52
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 1926
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldd_Position() As System.Web.UI.WebControls.DropDownList
        Dim ctrl As New System.Web.UI.WebControls.DropDownList()
        dd_Position = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dd_Position"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 1969
        traceData(3) = 52
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 2021
        traceData(3) = 43
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcBox_TopMost() As System.Web.UI.WebControls.CheckBox
        Dim ctrl As New System.Web.UI.WebControls.CheckBox()
        cBox_TopMost = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cBox_TopMost"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 2064
        traceData(3) = 49
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                <td>" & vbCrLf & "                                    <table cellpadding=""0"" cellspacing=""0"">" & vbCrLf & "                                        <tr>" & vbCrLf & "                                            <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 2113
        traceData(3) = 216
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlrDatePick_DateLimit() As Telerik.Web.UI.RadDatePicker
        Dim ctrl As New Telerik.Web.UI.RadDatePicker()
        rDatePick_DateLimit = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rDatePick_DateLimit"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 2329
        traceData(3) = 65
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                            <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 2394
        traceData(3) = 55
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltBox_MessageDateLimitHour() As System.Web.UI.WebControls.TextBox
        Dim ctrl As New System.Web.UI.WebControls.TextBox()
        tBox_MessageDateLimitHour = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_MessageDateLimitHour"
        ctrl.Columns = 1
        ctrl.MaxLength = 2
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 2449
        traceData(3) = 87
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                            <td>:</td>" & vbCrLf & "                                            <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 2536
        traceData(3) = 111
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltBox_MessageDateLimitMinutes() As System.Web.UI.WebControls.TextBox
        Dim ctrl As New System.Web.UI.WebControls.TextBox()
        tBox_MessageDateLimitMinutes = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_MessageDateLimitMinutes"
        ctrl.Columns = 1
        ctrl.MaxLength = 2
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 2647
        traceData(3) = 90
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                                        </tr>" & vbCrLf & "                                    </table>" & vbCrLf & "                                </td>" & vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    </td>" & vbCrLf & "                    <td style=""text-align:right; padding-right:16px"">")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 2737
        traceData(3) = 304
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtn_Next() As System.Web.UI.WebControls.ImageButton
        Dim ctrl As New System.Web.UI.WebControls.ImageButton()
        btn_Next = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btn_Next"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 3041
        traceData(3) = 48
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "        <td>")
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 3089
        traceData(3) = 100
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlrEditor() As Telerik.Web.UI.RadEditor
        Dim ctrl As New Telerik.Web.UI.RadEditor()
        rEditor = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rEditor"
        Dim traceData(4) As Object
        traceData(0) = ctrl
        traceData(1) = Nothing
        traceData(2) = 3189
        traceData(3) = 49
        traceData(4) = False
        Me.__PageInspector_SetTraceData(traceData)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As System.Web.UI.LiteralControl
        Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>" & vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Dim traceData(4) As Object
        traceData(0) = literal
        traceData(1) = Nothing
        traceData(2) = 3238
        traceData(3) = 30
        traceData(4) = True
        Me.__PageInspector_SetTraceData(traceData)
        Return literal
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
        Dim control2 As System.Web.UI.LiteralControl = __BuildControl__control2()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(control2)
        Dim labelWidth As System.Web.UI.WebControls.Label = __BuildControllbl_Width()
        parser.AddParsedSubObject(labelWidth)
        Dim control3 As System.Web.UI.LiteralControl = __BuildControl__control3()
        parser.AddParsedSubObject(control3)
        Dim labelHeight As System.Web.UI.WebControls.Label = __BuildControllbl_Height()
        parser.AddParsedSubObject(labelHeight)
        Dim control4 As System.Web.UI.LiteralControl = __BuildControl__control4()
        parser.AddParsedSubObject(control4)
        Dim labelModal As System.Web.UI.WebControls.Label = __BuildControllbl_Modal()
        parser.AddParsedSubObject(labelModal)
        Dim control5 As System.Web.UI.LiteralControl = __BuildControl__control5()
        parser.AddParsedSubObject(control5)
        Dim labelFadeInMS As System.Web.UI.WebControls.Label = __BuildControllbl_FadeInMS()
        parser.AddParsedSubObject(labelFadeInMS)
        Dim control6 As System.Web.UI.LiteralControl = __BuildControl__control6()
        parser.AddParsedSubObject(control6)
        Dim labelFormBorder As System.Web.UI.WebControls.Label = __BuildControllbl_FormBorder()
        parser.AddParsedSubObject(labelFormBorder)
        Dim control7 As System.Web.UI.LiteralControl = __BuildControl__control7()
        parser.AddParsedSubObject(control7)
        Dim labelPosition As System.Web.UI.WebControls.Label = __BuildControllbl_Position()
        parser.AddParsedSubObject(labelPosition)
        Dim control8 As System.Web.UI.LiteralControl = __BuildControl__control8()
        parser.AddParsedSubObject(control8)
        Dim labelTopMost As System.Web.UI.WebControls.Label = __BuildControllbl_TopMost()
        parser.AddParsedSubObject(labelTopMost)
        Dim control9 As System.Web.UI.LiteralControl = __BuildControl__control9()
        parser.AddParsedSubObject(control9)
        Dim labelMessageDateLimit As System.Web.UI.WebControls.Label = __BuildControllbl_MessageDateLimit()
        parser.AddParsedSubObject(labelMessageDateLimit)
        Dim control10 As System.Web.UI.LiteralControl = __BuildControl__control10()
        parser.AddParsedSubObject(control10)
        Dim textBoxWidth As System.Web.UI.WebControls.TextBox = __BuildControltBox_Width()
        parser.AddParsedSubObject(textBoxWidth)
        Dim control11 As System.Web.UI.LiteralControl = __BuildControl__control11()
        parser.AddParsedSubObject(control11)
        Dim textBoxHeight As System.Web.UI.WebControls.TextBox = __BuildControltBox_Height()
        parser.AddParsedSubObject(textBoxHeight)
        Dim control12 As System.Web.UI.LiteralControl = __BuildControl__control12()
        parser.AddParsedSubObject(control12)
        Dim checkBoxModal As System.Web.UI.WebControls.CheckBox = __BuildControlcBox_Modal()
        parser.AddParsedSubObject(checkBoxModal)
        Dim control13 As System.Web.UI.LiteralControl = __BuildControl__control13()
        parser.AddParsedSubObject(control13)
        Dim textBoxFadeInMS As System.Web.UI.WebControls.TextBox = __BuildControltBox_FadeInMS()
        parser.AddParsedSubObject(textBoxFadeInMS)
        Dim control14 As System.Web.UI.LiteralControl = __BuildControl__control14()
        parser.AddParsedSubObject(control14)
        Dim checkBoxFormBorder As System.Web.UI.WebControls.CheckBox = __BuildControlcBox_FormBorder()
        parser.AddParsedSubObject(checkBoxFormBorder)
        Dim control15 As System.Web.UI.LiteralControl = __BuildControl__control15()
        parser.AddParsedSubObject(control15)
        Dim dropDownPosition As System.Web.UI.WebControls.DropDownList = __BuildControldd_Position()
        parser.AddParsedSubObject(dropDownPosition)
        Dim control16 As System.Web.UI.LiteralControl = __BuildControl__control16()
        parser.AddParsedSubObject(control16)
        Dim checkBoxTopMost As System.Web.UI.WebControls.CheckBox = __BuildControlcBox_TopMost()
        parser.AddParsedSubObject(checkBoxTopMost)
        Dim control17 As System.Web.UI.LiteralControl = __BuildControl__control17()
        parser.AddParsedSubObject(control17)
        Dim datePickerDateLimit As Telerik.Web.UI.RadDatePicker = __BuildControlrDatePick_DateLimit()
        parser.AddParsedSubObject(datePickerDateLimit)
        Dim control18 As System.Web.UI.LiteralControl = __BuildControl__control18()
        parser.AddParsedSubObject(control18)
        Dim textBoxDateLimitHour As System.Web.UI.WebControls.TextBox = __BuildControltBox_MessageDateLimitHour()
        parser.AddParsedSubObject(textBoxDateLimitHour)
        Dim control19 As System.Web.UI.LiteralControl = __BuildControl__control19()
        parser.AddParsedSubObject(control19)
        Dim textBoxDateLimitMinutes As System.Web.UI.WebControls.TextBox = __BuildControltBox_MessageDateLimitMinutes()
        parser.AddParsedSubObject(textBoxDateLimitMinutes)
        Dim control20 As System.Web.UI.LiteralControl = __BuildControl__control20()
        parser.AddParsedSubObject(control20)
        Dim buttonNext As System.Web.UI.WebControls.ImageButton = __BuildControlbtn_Next()
        parser.AddParsedSubObject(buttonNext)
        Dim control21 As System.Web.UI.LiteralControl = __BuildControl__control21()
        parser.AddParsedSubObject(control21)
        Dim editor As Telerik.Web.UI.RadEditor = __BuildControlrEditor()
        parser.AddParsedSubObject(editor)
        Dim control22 As System.Web.UI.LiteralControl = __BuildControl__control22()
        parser.AddParsedSubObject(control22)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As editor_phone_params_messageeditor_aspx)
        __ctrl.MasterPageFile = "~/editor/builder/mp_popup.master"
        InitializeCulture()
        AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1314619803
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
