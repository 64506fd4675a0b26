Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class editor_licensing_licensecalculationter_aspx
        Inherits Global.editor_licensing_licenseCalculationTER
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/licensing/licenseCalculationTER.aspx"
            If Not initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/editor/licensing/licenseCalculationTER.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/licensing/licenseCalculationTER.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function BuildHeaderLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "    <table class=""tbl_header"">" & vbCrLf &
                "        <tr>" & vbCrLf &
                "            <td>Profil:</td>" & vbCrLf &
                "            <td>Artikel:</td>" & vbCrLf &
                "            <td>Lizenzenpreis:</td>" & vbCrLf &
                "            <td>&nbsp;</td>" & vbCrLf &
                "        </tr>" & vbCrLf &
                "        <tr>" & vbCrLf &
                "            <td>")
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildCmbCustomers() As RadComboBox
            Dim combo As New RadComboBox()
            Me.cmb_customers = combo
            combo.TemplateControl = Me
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = "cmb_customers"
            Return combo
        End Function

        Private Function BuildCellSeparatorLiteral() As LiteralControl
            Dim literal As New LiteralControl("</td>" & vbCrLf & "            <td>")
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildCmbSchemes() As RadComboBox
            Dim combo As New RadComboBox()
            Me.cmb_schemes = combo
            combo.TemplateControl = Me
            combo.ApplyStyleSheetSkin(Me)
            combo.ID = "cmb_schemes"
            Return combo
        End Function

        Private Function BuildBtnGet() As Button
            Dim button As New Button()
            Me.btn_get = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_get"
            button.Text = "Abrechnung"
            Return button
        End Function

        Private Function BuildTableEndLiteral() As LiteralControl
            Dim literal As New LiteralControl("</td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf & "    " & vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildResultsOpenLiteral() As LiteralControl
            Return New LiteralControl(vbCrLf & "        ")
        End Function

        Private Function BuildTblPdfResults() As Table
            Dim table As New Table()
            Me.tbl_pdfResults = table
            table.ApplyStyleSheetSkin(Me)
            table.ID = "tbl_pdfResults"
            table.EnableViewState = True
            Return table
        End Function

        Private Function BuildResultsCloseLiteral() As LiteralControl
            Return New LiteralControl(vbCrLf & "    ")
        End Function

        Private Function BuildDivResults() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            Me.div_results = div
            div.TemplateControl = Me
            div.ID = "div_results"
            DirectCast(div, IAttributeAccessor).SetAttribute("style", "width:120px; height:120px;")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(BuildResultsOpenLiteral())
            parser.AddParsedSubObject(BuildTblPdfResults())
            parser.AddParsedSubObject(BuildResultsCloseLiteral())
            Return div
        End Function

        Private Function BuildConsoleSeparatorLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildDivConsole() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            Me.div_licenseCalculation_console = div
            div.TemplateControl = Me
            div.ID = "div_licenseCalculation_console"
            DirectCast(div, IAttributeAccessor).SetAttribute("class", "div_licenseCalculation_console")
            Return div
        End Function

        Private Function BuildContentEndLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Sub BuildContent1(ByVal container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(BuildHeaderLiteral())
            parser.AddParsedSubObject(BuildCmbCustomers())
            parser.AddParsedSubObject(BuildCellSeparatorLiteral())
            parser.AddParsedSubObject(BuildCmbSchemes())
            parser.AddParsedSubObject(BuildCellSeparatorLiteral())
            parser.AddParsedSubObject(BuildBtnGet())
            parser.AddParsedSubObject(BuildTableEndLiteral())
            parser.AddParsedSubObject(BuildDivResults())
            parser.AddParsedSubObject(BuildConsoleSeparatorLiteral())
            parser.AddParsedSubObject(BuildDivConsole())
            parser.AddParsedSubObject(BuildContentEndLiteral())
        End Sub

        Private Sub BuildControlTree(ByVal page As editor_licensing_licensecalculationter_aspx)
            page.Title = ""
            page.MasterPageFile = "~/editor/builder/mp_editor.master"
            InitializeCulture()
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildContent1)))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -222808472
        End Function

        Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class
End Namespace
