Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_licensing_licensekey_aspx
        Inherits Global.editor_licensing_licenseKey

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/licensing/licenseKey.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/licensing/licenseKey.aspx"
                dependencies(1) = "~/editor/builder/mp_popup.master"
                dependencies(2) = "~/editor/builder/mp_popup.master.vb"
                dependencies(3) = "~/editor/licensing/licenseKey.aspx.vb"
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

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 253
            traceData(3) = 6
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
        Private Function __BuildControlhid_GUID() As System.Web.UI.WebControls.HiddenField
            Dim ctrl As New System.Web.UI.WebControls.HiddenField()
            hid_GUID = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hid_GUID"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 259
            traceData(3) = 48
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 307
            traceData(3) = 6
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_update() As System.Web.UI.WebControls.HiddenField
            Dim ctrl As New System.Web.UI.WebControls.HiddenField()
            hid_update = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hid_update"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 313
            traceData(3) = 50
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 363
            traceData(3) = 6
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_BrandID() As System.Web.UI.WebControls.HiddenField
            Dim ctrl As New System.Web.UI.WebControls.HiddenField()
            hid_BrandID = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hid_BrandID"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 369
            traceData(3) = 51
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 420
            traceData(3) = 6
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_LicenseDate() As System.Web.UI.WebControls.HiddenField
            Dim ctrl As New System.Web.UI.WebControls.HiddenField()
            hid_LicenseDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hid_LicenseDate"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 426
            traceData(3) = 55
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    <table cellpadding=""1"" cellspacing=""0"" style=""float:left;"">" & vbCrLf & "        <tr>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 481
            traceData(3) = 97
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_customerNumber() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lbl_customerNumber = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_customerNumber"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 578
            traceData(3) = 52
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 630
            traceData(3) = 23
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlval_customerNumber() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            val_customerNumber = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "val_customerNumber"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 653
            traceData(3) = 52
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td></td>" & vbCrLf & "        </tr>" & vbCrLf & "        <tr>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 705
            traceData(3) = 75
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_invoiceNumber() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lbl_invoiceNumber = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_invoiceNumber"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 780
            traceData(3) = 51
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 831
            traceData(3) = 23
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlval_invoiceNumber() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            val_invoiceNumber = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "val_invoiceNumber"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 854
            traceData(3) = 51
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td></td>" & vbCrLf & "        </tr>" & vbCrLf & "        <tr>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 905
            traceData(3) = 75
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_licenseKey() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lbl_licenseKey = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_licenseKey"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 980
            traceData(3) = 48
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1028
            traceData(3) = 23
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlval_licenseKey() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            val_licenseKey = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "val_licenseKey"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 1051
            traceData(3) = 48
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1099
            traceData(3) = 23
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_generateCode() As System.Web.UI.WebControls.ImageButton
            Dim ctrl As New System.Web.UI.WebControls.ImageButton()
            btn_generateCode = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_generateCode"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 1122
            traceData(3) = 56
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "        </tr>" & vbCrLf & "        <tr>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1178
            traceData(3) = 52
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_licenseDate() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lbl_licenseDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_licenseDate"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 1230
            traceData(3) = 49
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1279
            traceData(3) = 23
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_licenseDate() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_licenseDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_licenseDate"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 1302
            traceData(3) = 52
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td></td>" & vbCrLf & "        </tr> " & vbCrLf & "        <tr>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1354
            traceData(3) = 76
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_licenseCounter() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lbl_licenseCounter = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_licenseCounter"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 1430
            traceData(3) = 52
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1482
            traceData(3) = 23
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_licenseCounter() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_licenseCounter = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_licenseCounter"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 1505
            traceData(3) = 55
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td></td>" & vbCrLf & "        </tr>" & vbCrLf & "        <tr>" & vbCrLf & "            <td></td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1560
            traceData(3) = 98
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_save() As System.Web.UI.WebControls.ImageButton
            Dim ctrl As New System.Web.UI.WebControls.ImageButton()
            btn_save = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_save"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 1658
            traceData(3) = 48
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td></td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf & "    <div style=""float:left; margin-left:32px;"">" & vbCrLf & "        ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1706
            traceData(3) = 116
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllbl_params() As System.Web.UI.WebControls.Label
            Dim ctrl As New System.Web.UI.WebControls.Label()
            lbl_params = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lbl_params"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 1822
            traceData(3) = 44
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        <br />" & vbCrLf & "        ")
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1866
            traceData(3) = 26
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_params() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_params = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_params"
            Dim traceData(4) As Object
            traceData(0) = ctrl
            traceData(1) = Nothing
            traceData(2) = 1892
            traceData(3) = 47
            traceData(4) = False
            Me.__PageInspector_SetTraceData(traceData)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    </div>" & vbCrLf)
            literal.TemplateControl = Me
            Dim traceData(4) As Object
            traceData(0) = literal
            traceData(1) = Nothing
            traceData(2) = 1939
            traceData(3) = 14
            traceData(4) = True
            Me.__PageInspector_SetTraceData(traceData)
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
            Dim control2 As System.Web.UI.LiteralControl = Me.__BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(control2)
            Dim hidGuid As System.Web.UI.WebControls.HiddenField = Me.__BuildControlhid_GUID()
            parser.AddParsedSubObject(hidGuid)
            Dim control3 As System.Web.UI.LiteralControl = Me.__BuildControl__control3()
            parser.AddParsedSubObject(control3)
            Dim hidUpdate As System.Web.UI.WebControls.HiddenField = Me.__BuildControlhid_update()
            parser.AddParsedSubObject(hidUpdate)
            Dim control4 As System.Web.UI.LiteralControl = Me.__BuildControl__control4()
            parser.AddParsedSubObject(control4)
            Dim hidBrandId As System.Web.UI.WebControls.HiddenField = Me.__BuildControlhid_BrandID()
            parser.AddParsedSubObject(hidBrandId)
            Dim control5 As System.Web.UI.LiteralControl = Me.__BuildControl__control5()
            parser.AddParsedSubObject(control5)
            Dim hidLicenseDate As System.Web.UI.WebControls.HiddenField = Me.__BuildControlhid_LicenseDate()
            parser.AddParsedSubObject(hidLicenseDate)
            Dim control6 As System.Web.UI.LiteralControl = Me.__BuildControl__control6()
            parser.AddParsedSubObject(control6)
            Dim lblCustomerNumber As System.Web.UI.WebControls.Label = Me.__BuildControllbl_customerNumber()
            parser.AddParsedSubObject(lblCustomerNumber)
            Dim control7 As System.Web.UI.LiteralControl = Me.__BuildControl__control7()
            parser.AddParsedSubObject(control7)
            Dim valCustomerNumber As System.Web.UI.WebControls.Label = Me.__BuildControlval_customerNumber()
            parser.AddParsedSubObject(valCustomerNumber)
            Dim control8 As System.Web.UI.LiteralControl = Me.__BuildControl__control8()
            parser.AddParsedSubObject(control8)
            Dim lblInvoiceNumber As System.Web.UI.WebControls.Label = Me.__BuildControllbl_invoiceNumber()
            parser.AddParsedSubObject(lblInvoiceNumber)
            Dim control9 As System.Web.UI.LiteralControl = Me.__BuildControl__control9()
            parser.AddParsedSubObject(control9)
            Dim valInvoiceNumber As System.Web.UI.WebControls.Label = Me.__BuildControlval_invoiceNumber()
            parser.AddParsedSubObject(valInvoiceNumber)
            Dim control10 As System.Web.UI.LiteralControl = Me.__BuildControl__control10()
            parser.AddParsedSubObject(control10)
            Dim lblLicenseKey As System.Web.UI.WebControls.Label = Me.__BuildControllbl_licenseKey()
            parser.AddParsedSubObject(lblLicenseKey)
            Dim control11 As System.Web.UI.LiteralControl = Me.__BuildControl__control11()
            parser.AddParsedSubObject(control11)
            Dim valLicenseKey As System.Web.UI.WebControls.Label = Me.__BuildControlval_licenseKey()
            parser.AddParsedSubObject(valLicenseKey)
            Dim control12 As System.Web.UI.LiteralControl = Me.__BuildControl__control12()
            parser.AddParsedSubObject(control12)
            Dim btnGenerateCode As System.Web.UI.WebControls.ImageButton = Me.__BuildControlbtn_generateCode()
            parser.AddParsedSubObject(btnGenerateCode)
            Dim control13 As System.Web.UI.LiteralControl = Me.__BuildControl__control13()
            parser.AddParsedSubObject(control13)
            Dim lblLicenseDate As System.Web.UI.WebControls.Label = Me.__BuildControllbl_licenseDate()
            parser.AddParsedSubObject(lblLicenseDate)
            Dim control14 As System.Web.UI.LiteralControl = Me.__BuildControl__control14()
            parser.AddParsedSubObject(control14)
            Dim tboxLicenseDate As System.Web.UI.WebControls.TextBox = Me.__BuildControltbox_licenseDate()
            parser.AddParsedSubObject(tboxLicenseDate)
            Dim control15 As System.Web.UI.LiteralControl = Me.__BuildControl__control15()
            parser.AddParsedSubObject(control15)
            Dim lblLicenseCounter As System.Web.UI.WebControls.Label = Me.__BuildControllbl_licenseCounter()
            parser.AddParsedSubObject(lblLicenseCounter)
            Dim control16 As System.Web.UI.LiteralControl = Me.__BuildControl__control16()
            parser.AddParsedSubObject(control16)
            Dim tboxLicenseCounter As System.Web.UI.WebControls.TextBox = Me.__BuildControltbox_licenseCounter()
            parser.AddParsedSubObject(tboxLicenseCounter)
            Dim control17 As System.Web.UI.LiteralControl = Me.__BuildControl__control17()
            parser.AddParsedSubObject(control17)
            Dim btnSave As System.Web.UI.WebControls.ImageButton = Me.__BuildControlbtn_save()
            parser.AddParsedSubObject(btnSave)
            Dim control18 As System.Web.UI.LiteralControl = Me.__BuildControl__control18()
            parser.AddParsedSubObject(control18)
            Dim lblParams As System.Web.UI.WebControls.Label = Me.__BuildControllbl_params()
            parser.AddParsedSubObject(lblParams)
            Dim control19 As System.Web.UI.LiteralControl = Me.__BuildControl__control19()
            parser.AddParsedSubObject(control19)
            Dim tboxParams As System.Web.UI.WebControls.TextBox = Me.__BuildControltbox_params()
            parser.AddParsedSubObject(tboxParams)
            Dim control20 As System.Web.UI.LiteralControl = Me.__BuildControl__control20()
            parser.AddParsedSubObject(control20)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_licensing_licensekey_aspx)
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
            Return -683291273
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
