Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_licensing_licensecalculation_aspx
        Inherits Global.editor_licensing_licenseCalculation

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/editor/licensing/licenseCalculation.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/licensing/licenseCalculation.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/licensing/licenseCalculation.aspx.vb"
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
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "    <table class=""tbl_header"">" & vbCrLf & "        <tr>" & vbCrLf & "            <td>Profil:</td>" & vbCrLf & "            <td>Artikel:</td>" & vbCrLf & "            <td>Lizenzenpreis:</td>" & vbCrLf & "            <td>&nbsp;</td>" & vbCrLf & "        </tr>" & vbCrLf & "        <tr>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlcmb_customers() As Telerik.Web.UI.RadComboBox
            Dim combo As New Telerik.Web.UI.RadComboBox()
            cmb_customers = combo
            combo.TemplateControl = Me
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = "cmb_customers"
            Return combo
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlcmb_schemes() As Telerik.Web.UI.RadComboBox
            Dim combo As New Telerik.Web.UI.RadComboBox()
            cmb_schemes = combo
            combo.TemplateControl = Me
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = "cmb_schemes"
            Return combo
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_get() As System.Web.UI.WebControls.Button
            Dim button As New System.Web.UI.WebControls.Button()
            btn_get = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_get"
            button.Text = "Abrechnung"
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl("</td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf & "    " & vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbl_pdfResults() As System.Web.UI.WebControls.Table
            Dim table As New System.Web.UI.WebControls.Table()
            tbl_pdfResults = table
            table.ApplyStyleSheetSkin(Me)
            table.ID = "tbl_pdfResults"
            table.EnableViewState = True
            Return table
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    ")
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_results() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim div As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            div_results = div
            div.TemplateControl = Me
            div.ID = "div_results"
            CType(div, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width:120px; height:120px;")
            Dim literalBefore As System.Web.UI.LiteralControl = __BuildControl__control6()
            Dim table As System.Web.UI.WebControls.Table
            Dim literalAfter As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = div
            parser.AddParsedSubObject(literalBefore)
            table = __BuildControltbl_pdfResults()
            parser.AddParsedSubObject(table)
            literalAfter = __BuildControl__control7()
            parser.AddParsedSubObject(literalAfter)
            Return div
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_licenseCalculation_console() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim div As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            div_licenseCalculation_console = div
            div.TemplateControl = Me
            div.ID = "div_licenseCalculation_console"
            CType(div, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_licenseCalculation_console")
            Return div
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As System.Web.UI.Control)
            Dim headerLiteral As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim consoleDiv As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim endLiteral As System.Web.UI.LiteralControl
            Dim customersCombo As Telerik.Web.UI.RadComboBox
            Dim literal3 As System.Web.UI.LiteralControl
            Dim schemesCombo As Telerik.Web.UI.RadComboBox
            Dim literal4 As System.Web.UI.LiteralControl
            Dim getButton As System.Web.UI.WebControls.Button
            Dim literal5 As System.Web.UI.LiteralControl
            Dim resultsDiv As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim literal8 As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(headerLiteral)
            customersCombo = __BuildControlcmb_customers()
            parser.AddParsedSubObject(customersCombo)
            literal3 = __BuildControl__control3()
            parser.AddParsedSubObject(literal3)
            schemesCombo = __BuildControlcmb_schemes()
            parser.AddParsedSubObject(schemesCombo)
            literal4 = __BuildControl__control4()
            parser.AddParsedSubObject(literal4)
            getButton = __BuildControlbtn_get()
            parser.AddParsedSubObject(getButton)
            literal5 = __BuildControl__control5()
            parser.AddParsedSubObject(literal5)
            resultsDiv = __BuildControldiv_results()
            parser.AddParsedSubObject(resultsDiv)
            literal8 = __BuildControl__control8()
            parser.AddParsedSubObject(literal8)
            consoleDiv = __BuildControldiv_licenseCalculation_console()
            parser.AddParsedSubObject(consoleDiv)
            endLiteral = __BuildControl__control9()
            parser.AddParsedSubObject(endLiteral)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As editor_licensing_licensecalculation_aspx)
            __ctrl.Title = ""
            __ctrl.MasterPageFile = "~/editor/builder/mp_editor.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("cph_01", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent1)))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -222808472
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
