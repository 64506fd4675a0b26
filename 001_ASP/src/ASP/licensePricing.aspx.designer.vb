Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class editor_licensing_licensepricing_aspx
        Inherits Global.editor_licensing_licensePricing

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/licensing/licensePricing.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/licensing/licensePricing.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/licensing/licensePricing.aspx.vb"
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

        <DebuggerNonUserCode>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhid_schemeGUID() As HiddenField
            Dim ctrl As New HiddenField()
            hid_schemeGUID = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hid_schemeGUID"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhid_customerGUID() As HiddenField
            Dim ctrl As New HiddenField()
            hid_customerGUID = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hid_customerGUID"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control4() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControldiv_licenseSchemes() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_licenseSchemes = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_licenseSchemes"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "div_licenseSchemes")
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlrGrid() As Telerik.Web.UI.RadGrid
            Dim ctrl As New Telerik.Web.UI.RadGrid()
            rGrid = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rGrid"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControldiv_licensePricing() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_licensePricing = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_licensePricing"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("class", "div_licensePricing")
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Dim leadingLiteral As LiteralControl = __BuildControl__control6()
            Dim grid As Telerik.Web.UI.RadGrid
            Dim trailingLiteral As LiteralControl
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(leadingLiteral)
            grid = __BuildControlrGrid()
            parser.AddParsedSubObject(grid)
            trailingLiteral = __BuildControl__control7()
            parser.AddParsedSubObject(trailingLiteral)
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlbtn_dummy() As Button
            Dim ctrl As New Button()
            btn_dummy = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_dummy"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    " & vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlrCal_CalculationStart() As Telerik.Web.UI.RadMonthYearPicker
            Dim ctrl As New Telerik.Web.UI.RadMonthYearPicker()
            rCal_CalculationStart = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "rCal_CalculationStart"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "    ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControldiv_datePicker() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            div_datePicker = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "div_datePicker"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            Dim leadingLiteral As LiteralControl = __BuildControl__control10()
            Dim picker As Telerik.Web.UI.RadMonthYearPicker
            Dim trailingLiteral As LiteralControl
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(leadingLiteral)
            picker = __BuildControlrCal_CalculationStart()
            parser.AddParsedSubObject(picker)
            trailingLiteral = __BuildControl__control11()
            parser.AddParsedSubObject(trailingLiteral)
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(__BuildControl__control2())
            parser.AddParsedSubObject(__BuildControlhid_schemeGUID())
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControlhid_customerGUID())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControldiv_licenseSchemes())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControldiv_licensePricing())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControlbtn_dummy())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControldiv_datePicker())
            parser.AddParsedSubObject(__BuildControl__control12())
        End Sub

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_licensing_licensepricing_aspx)
            __ctrl.Title = ""
            __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
            InitializeCulture()
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -647274156
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
