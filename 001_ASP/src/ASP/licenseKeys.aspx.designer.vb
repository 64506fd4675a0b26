Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class editor_licensing_licensekeys_aspx
    Inherits Global.editor_licensing_licenseKeys

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/editor/licensing/licenseKeys.aspx"
        If Not __initialized Then
            Dim dependencies(3) As String
            dependencies(0) = "~/editor/licensing/licenseKeys.aspx"
            dependencies(1) = "~/editor/builder/mp_editor.master"
            dependencies(2) = "~/editor/builder/mp_editor.master.vb"
            dependencies(3) = "~/editor/licensing/licenseKeys.aspx.vb"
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

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "    " & vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 256, 8, True})
        Return literal
    End Function

    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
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

    <DebuggerNonUserCode()>
    Private Function __BuildControlhid_gridExpands() As HiddenField
        Dim ctrl As New HiddenField()
        hid_gridExpands = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hid_gridExpands"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 264, 55, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 319, 2, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhid_guid() As HiddenField
        Dim ctrl As New HiddenField()
        hid_guid = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "hid_guid"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 321, 48, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 369, 4, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 434, 6, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrCal_ValidUntil() As Telerik.Web.UI.RadCalendar
        Dim ctrl As New Telerik.Web.UI.RadCalendar()
        rCal_ValidUntil = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rCal_ValidUntil"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 440, 59, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 499, 2, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldiv_datePicker() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_datePicker = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "div_datePicker"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
        Dim literal As LiteralControl = __BuildControl__control5()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(literal)
        parser.AddParsedSubObject(__BuildControlrCal_ValidUntil())
        parser.AddParsedSubObject(__BuildControl__control6())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 373, 134, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbCrLf & "<div class=""clearfix"">" & vbCrLf & "    ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 507, 32, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "        <div class=""div_filter_block"">" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 603, 54, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_FilterSchemes() As Label
        Dim ctrl As New Label()
        lbl_FilterSchemes = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_FilterSchemes"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 657, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 708, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldd_FilterSchemes() As DropDownList
        Dim ctrl As New DropDownList()
        dd_FilterSchemes = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dd_FilterSchemes"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 722, 57, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_filter_block"">" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 779, 70, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_FilterCustomerNumber() As Label
        Dim ctrl As New Label()
        lbl_FilterCustomerNumber = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_FilterCustomerNumber"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 849, 58, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 907, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_FilterCustomerNumber() As TextBox
        Dim ctrl As New TextBox()
        tBox_FilterCustomerNumber = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_FilterCustomerNumber"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 921, 61, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            <span class=""span_filter_result filter_result_CuNr"" />" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_filter_block"">" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 982, 138, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_FilterInvoiceNumber() As Label
        Dim ctrl As New Label()
        lbl_FilterInvoiceNumber = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_FilterInvoiceNumber"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1120, 57, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1177, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_FilterInvoiceNumber() As TextBox
        Dim ctrl As New TextBox()
        tBox_FilterInvoiceNumber = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_FilterInvoiceNumber"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1191, 60, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            <span class=""span_filter_result filter_result_InvNr"" />" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_filter_block"">" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1251, 139, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_FilterLicenseKey() As Label
        Dim ctrl As New Label()
        lbl_FilterLicenseKey = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_FilterLicenseKey"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1390, 54, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1444, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_FilterLicenseKey() As TextBox
        Dim ctrl As New TextBox()
        tBox_FilterLicenseKey = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_FilterLicenseKey"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1458, 57, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            <span class=""span_filter_result filter_result_LicenseKey"" />" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_filter_block"">" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1515, 144, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_FilterPhoneID() As Label
        Dim ctrl As New Label()
        lbl_FilterPhoneID = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_FilterPhoneID"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1659, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1710, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltBox_FilterPhoneID() As TextBox
        Dim ctrl As New TextBox()
        tBox_FilterPhoneID = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "tBox_FilterPhoneID"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1724, 54, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            <span class=""span_filter_result filter_result_PhoneId"" />" & vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_filter_block"">" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1778, 141, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_FilterTrialKeys() As Label
        Dim ctrl As New Label()
        lbl_FilterTrialKeys = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_FilterTrialKeys"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1919, 53, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1972, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldd_FilterTrialKeys() As DropDownList
        Dim ctrl As New DropDownList()
        dd_FilterTrialKeys = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dd_FilterTrialKeys"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1986, 59, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_filter_block"">" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2045, 70, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_FilterDeleted() As Label
        Dim ctrl As New Label()
        lbl_FilterDeleted = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_FilterDeleted"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2115, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2166, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldd_FilterDeleted() As DropDownList
        Dim ctrl As New DropDownList()
        dd_FilterDeleted = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "dd_FilterDeleted"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2180, 57, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        <div class=""div_filter_block"">" & vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2237, 70, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtn_FilterSet() As ImageButton
        Dim ctrl As New ImageButton()
        btn_FilterSet = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btn_FilterSet"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2307, 53, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "            ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2360, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtn_FilterClear() As ImageButton
        Dim ctrl As New ImageButton()
        btn_FilterClear = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btn_FilterClear"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2374, 55, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2429, 22, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldiv_filter() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_filter = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "div_filter"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_filter clearfix")
        Dim literal As LiteralControl = __BuildControl__control8()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(literal)
        parser.AddParsedSubObject(__BuildControllbl_FilterSchemes())
        parser.AddParsedSubObject(__BuildControl__control9())
        parser.AddParsedSubObject(__BuildControldd_FilterSchemes())
        parser.AddParsedSubObject(__BuildControl__control10())
        parser.AddParsedSubObject(__BuildControllbl_FilterCustomerNumber())
        parser.AddParsedSubObject(__BuildControl__control11())
        parser.AddParsedSubObject(__BuildControltBox_FilterCustomerNumber())
        parser.AddParsedSubObject(__BuildControl__control12())
        parser.AddParsedSubObject(__BuildControllbl_FilterInvoiceNumber())
        parser.AddParsedSubObject(__BuildControl__control13())
        parser.AddParsedSubObject(__BuildControltBox_FilterInvoiceNumber())
        parser.AddParsedSubObject(__BuildControl__control14())
        parser.AddParsedSubObject(__BuildControllbl_FilterLicenseKey())
        parser.AddParsedSubObject(__BuildControl__control15())
        parser.AddParsedSubObject(__BuildControltBox_FilterLicenseKey())
        parser.AddParsedSubObject(__BuildControl__control16())
        parser.AddParsedSubObject(__BuildControllbl_FilterPhoneID())
        parser.AddParsedSubObject(__BuildControl__control17())
        parser.AddParsedSubObject(__BuildControltBox_FilterPhoneID())
        parser.AddParsedSubObject(__BuildControl__control18())
        parser.AddParsedSubObject(__BuildControllbl_FilterTrialKeys())
        parser.AddParsedSubObject(__BuildControl__control19())
        parser.AddParsedSubObject(__BuildControldd_FilterTrialKeys())
        parser.AddParsedSubObject(__BuildControl__control20())
        parser.AddParsedSubObject(__BuildControllbl_FilterDeleted())
        parser.AddParsedSubObject(__BuildControl__control21())
        parser.AddParsedSubObject(__BuildControldd_FilterDeleted())
        parser.AddParsedSubObject(__BuildControl__control22())
        parser.AddParsedSubObject(__BuildControlbtn_FilterSet())
        parser.AddParsedSubObject(__BuildControl__control23())
        parser.AddParsedSubObject(__BuildControlbtn_FilterClear())
        parser.AddParsedSubObject(__BuildControl__control24())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 539, 1918, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "    ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2457, 6, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldiv_stats() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_stats = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "div_stats"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_icon div_stats")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2463, 64, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "    ")
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2527, 6, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldiv_logs_poll() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_logs_poll = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "div_logs_poll"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "div_icon div_logs_poll")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2533, 72, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & "</div>" & vbCrLf & vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2605, 14, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrGrid() As Telerik.Web.UI.RadGrid
        Dim ctrl As New Telerik.Web.UI.RadGrid()
        rGrid = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rGrid"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2619, 45, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As LiteralControl
        Dim literal As New LiteralControl(vbCrLf & vbCrLf)
        literal.TemplateControl = Me
        Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2664, 4, True})
        Return literal
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(ByVal __ctrl As Control)
        Dim literal As LiteralControl = __BuildControl__control2()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(literal)
        parser.AddParsedSubObject(__BuildControlhid_gridExpands())
        parser.AddParsedSubObject(__BuildControl__control3())
        parser.AddParsedSubObject(__BuildControlhid_guid())
        parser.AddParsedSubObject(__BuildControl__control4())
        parser.AddParsedSubObject(__BuildControldiv_datePicker())
        parser.AddParsedSubObject(__BuildControl__control7())
        parser.AddParsedSubObject(__BuildControldiv_filter())
        parser.AddParsedSubObject(__BuildControl__control25())
        parser.AddParsedSubObject(__BuildControldiv_stats())
        parser.AddParsedSubObject(__BuildControl__control26())
        parser.AddParsedSubObject(__BuildControldiv_logs_poll())
        parser.AddParsedSubObject(__BuildControl__control27())
        parser.AddParsedSubObject(__BuildControlrGrid())
        parser.AddParsedSubObject(__BuildControl__control28())
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As editor_licensing_licensekeys_aspx)
        __ctrl.Title = ""
        __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
        InitializeCulture()
        AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -168909761
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
