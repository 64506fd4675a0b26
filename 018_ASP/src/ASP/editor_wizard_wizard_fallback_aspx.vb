Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Builds this page's control tree and places its content inside the mp_wizard master page.
    ''' FrameworkInitialize runs the base setup, then BuildControlTree sets the master file and
    ''' registers BuildContent1 as the template for the cph_01 placeholder. BuildContent1 adds a
    ''' full-width table, whose single cell holds the wizardBox div, and then the save button. Each
    ''' builder stores its control in an inherited field (div_wizardHolder, tbl_holder, btn_save) so
    ''' base-class code can reach it.
    ''' </summary>
    Public Class editor_wizard_wizard_fallback_aspx
        Inherits Global.editor_wizard_wizard_fallback

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/wizard/wizard_fallback.aspx"
            ' ScriptTimeout is in seconds, so 30000000 allows roughly 347 days (30000000 / 86400).
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' With False, handlers are not wired up by method name, so the base class must
                ' attach any event handlers explicitly.
                Return False
            End Get
        End Property

        Private Function BuildLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function BuildWizardHolder() As HtmlGenericControl
            Dim holder As New HtmlGenericControl("div")
            ' The field and the returned control are the same object, so setting ID and class
            ' afterwards also affects what the field sees.
            div_wizardHolder = holder
            holder.ID = "div_wizardHolder"
            CType(holder, IAttributeAccessor).SetAttribute("class", "wizardBox")
            Return holder
        End Function

        Private Function BuildHolderCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim holder As HtmlGenericControl = BuildWizardHolder()
            ' Nests the div inside the cell the same way markup parsing would.
            CType(cell, IParserAccessor).AddParsedSubObject(holder)
            Return cell
        End Function

        Private Function BuildHolderRow() As HtmlTableRow
            Dim row As New HtmlTableRow()
            row.Cells.Add(BuildHolderCell())
            Return row
        End Function

        Private Function BuildHolderTable() As HtmlTable
            Dim table As New HtmlTable()
            tbl_holder = table
            table.TemplateControl = Me
            table.CellPadding = 5
            table.CellSpacing = 0
            table.ID = "tbl_holder"
            CType(table, IAttributeAccessor).SetAttribute("style", "width:100%; margin-top:120px;")
            table.Rows.Add(BuildHolderRow())
            Return table
        End Function

        Private Function BuildSaveButton() As Button
            Dim button As New Button()
            btn_save = button
            button.TemplateControl = Me
            ' The theme skin is applied before the ID is set.
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_save"
            Return button
        End Function

        Private Sub BuildContent1(container As Control)
            Dim parser As IParserAccessor = container
            ' These literals are the line breaks and indentation around the table and button in
            ' the rendered output.
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildHolderTable())
            parser.AddParsedSubObject(BuildLiteral(" " & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildSaveButton())
            parser.AddParsedSubObject(BuildLiteral(vbCrLf & vbCrLf))
        End Sub

        Private Sub BuildControlTree(page As editor_wizard_wizard_fallback_aspx)
            page.MasterPageFile = "~/editor/builder/mp_wizard.master"
            InitializeCulture()
            ' The template is instantiated into the master page's placeholder with the matching ID
            ' cph_01.
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(AddressOf BuildContent1))
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization runs first, so the tree is built on an already initialized page.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub

    End Class

End Namespace
