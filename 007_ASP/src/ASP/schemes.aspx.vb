' Builds the control tree for a schemes editing page, whose behavior is in the base class
' editor_phone_params_schemes. FrameworkInitialize calls BuildControlTree, which sets the master
' page and registers BuildContent1 as the template for the placeholder cph_01. When that template
' runs, BuildContent1 calls the Build* helpers in markup order and appends each result to the
' container. Each helper that makes a named control stores it in the matching base-class field
' before returning, so base-class code can reach it after construction. The shared dependency list
' is built once by the first constructor and attached to every instance during
' FrameworkInitialize.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class editor_phone_params_schemes_aspx
        Inherits Global.editor_phone_params_schemes

        ''' <summary>
        ''' Shared by all instances: it becomes True after the first constructor has filled
        ''' fileDependencies, so later instances skip that work.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the wrapped form of the six dependency paths. FrameworkInitialize passes it to
        ''' AddWrappedFileDependencies, so it must be set before any instance initializes.
        ''' </summary>
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/editor/phone_params/schemes.aspx"
            ' Only the first instance enters this block. The array is declared with upper bound 5,
            ' which gives exactly the six slots filled below.
            If Not initialized Then
                Dim dependencies(5) As String
                dependencies(0) = "~/editor/phone_params/schemes.aspx"
                dependencies(1) = "~/editor/builder/mp_editor.master"
                dependencies(2) = "~/editor/builder/mp_editor.master.vb"
                dependencies(3) = "~/editor/phone_params/schemes.aspx.vb"
                dependencies(4) = "~/editor/builder/alphaIndex.ascx"
                dependencies(5) = "~/editor/builder/alphaIndex.ascx.vb"
                ' The paths are wrapped once and cached in the shared field. Every instance then
                ' reuses the same object instead of rebuilding it.
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' Runs on every construction, outside the guard. ScriptTimeout is in seconds, so
            ' 30,000,000 is about 347 days.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means page events are not bound to handlers by method name. The base
        ''' class must attach its handlers itself.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode>
        Private Function BuildLiteral1() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildHidSchemeGUID() As HiddenField
            Dim field As New HiddenField()
            ' The field is stored in the base-class member before the ID is set, so the member
            ' already points to this instance when the tree is built.
            hid_schemeGUID = field
            field.TemplateControl = Me
            field.ID = "hid_schemeGUID"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral2() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildHidAlphaIndex() As HiddenField
            Dim field As New HiddenField()
            hid_AlphaIndex = field
            field.TemplateControl = Me
            field.ID = "hid_AlphaIndex"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral3() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildHidAgentGUID() As HiddenField
            Dim field As New HiddenField()
            hid_AgentGUID = field
            field.TemplateControl = Me
            field.ID = "hid_AgentGUID"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral4() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildHidExportSchemeGUID() As HiddenField
            Dim field As New HiddenField()
            hid_ExportSchemeGUID = field
            field.TemplateControl = Me
            field.ID = "hid_ExportSchemeGUID"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral5() As LiteralControl
            ' Opens the outer holderContent table, its first row and cell, and a nested full-width
            ' table whose first cell will hold the alphaIndex control. BuildLiteral6 and
            ' BuildLiteral10 close these tags in that order.
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "<table cellpadding=""0"" cellspacing=""0"" class=""holderContent"">" & vbCrLf & "    <tr>" & vbCrLf & "        <td style=""padding-bottom:3px;"">" & vbCrLf & "            <table cellpadding=""0"" cellspacing=""0"" style=""width:100%"">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildAlphaIndex() As editor_builder_alphaindex_ascx
            Dim index As New editor_builder_alphaindex_ascx()
            alphaIndex = index
            ' The user control is bound to the hosting page before it gets its ID, which prepares
            ' its own child controls for use inside this page.
            index.InitializeAsUserControl(Me.Page)
            index.ID = "alphaIndex"
            Return index
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral6() As LiteralControl
            ' Closes the cell opened at the end of BuildLiteral5 and leaves the nested row open
            ' for the td_forSuperAdmin cell.
            Dim literal As New LiteralControl("</td>" & vbCrLf & "                    ")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral7() As LiteralControl
            ' Opens a right-aligned inner table and row inside td_forSuperAdmin. BuildLiteral9
            ' closes both.
            Dim literal As New LiteralControl(vbCrLf & "                        <table cellpadding=""0"" cellspacing=""0"" align=""right"">" & vbCrLf & "                            <tr>" & vbCrLf & "                                ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBtnBrands() As ImageButton
            Dim button As New ImageButton()
            btn_Brands = button
            ' Applies the page theme's stylesheet skin to the button before the ID is set.
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_Brands"
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTdBrands() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            td_brands = cell
            ' The style is set through IAttributeAccessor, so it is rendered as a raw attribute on
            ' the cell: the brands button sits 10px left of the agents cell.
            CType(cell, IAttributeAccessor).SetAttribute("style", "padding-right:10px")
            cell.ID = "td_brands"
            Dim button As ImageButton = BuildBtnBrands()
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(button)
            Return cell
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral8() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                                ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDdAgents() As DropDownList
            Dim list As New DropDownList()
            dd_Agents = list
            list.ApplyStyleSheetSkin(Me)
            list.ID = "dd_Agents"
            Return list
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTdAgents() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            td_agents = cell
            cell.ID = "td_agents"
            Dim list As DropDownList = BuildDdAgents()
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(list)
            Return cell
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral9() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                            </tr>" & vbCrLf & "                        </table>" & vbCrLf & "                    ")
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTdForSuperAdmin() As HtmlTableCell
            ' Makes the right-aligned cell of the nested row. Its inner table holds td_brands and
            ' td_agents side by side. Both are also stored in their own fields, so each can be
            ' reached separately from the outer cell.
            Dim cell As New HtmlTableCell("td")
            td_forSuperAdmin = cell
            cell.TemplateControl = Me
            cell.ID = "td_forSuperAdmin"
            CType(cell, IAttributeAccessor).SetAttribute("style", "text-align:right")
            Dim tableStart As LiteralControl = BuildLiteral7()
            Dim brandsCell As HtmlTableCell
            Dim separator As LiteralControl
            Dim agentsCell As HtmlTableCell
            Dim tableEnd As LiteralControl
            Dim parser As IParserAccessor = cell
            ' Children must be added in this order: the table-opening literal, the two cells, then
            ' the closing literal. Any other order would render the cells outside the inner
            ' table's row.
            parser.AddParsedSubObject(tableStart)
            brandsCell = BuildTdBrands()
            parser.AddParsedSubObject(brandsCell)
            separator = BuildLiteral8()
            parser.AddParsedSubObject(separator)
            agentsCell = BuildTdAgents()
            parser.AddParsedSubObject(agentsCell)
            tableEnd = BuildLiteral9()
            parser.AddParsedSubObject(tableEnd)
            Return cell
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral10() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                </tr>" & vbCrLf & "            </table>" & vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <tr>" & vbCrLf & "        <td>")
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildRGrid() As Telerik.Web.UI.RadGrid
            Dim grid As New Telerik.Web.UI.RadGrid()
            rGrid = grid
            ' The grid gets the page as its TemplateControl and then the theme skin. Only after
            ' that does it receive its ID.
            grid.TemplateControl = Me
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "rGrid"
            Return grid
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral11() As LiteralControl
            ' Closes the cell, row and table opened by BuildLiteral10 and BuildLiteral5. The
            ' duplicate-scheme table that follows therefore sits outside holderContent.
            Dim literal As New LiteralControl("</td>" & vbCrLf & "    </tr>" & vbCrLf & "</table>" & vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTdDuplicateSchemeDesc() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            td_DuplicateSchemeDesc = cell
            cell.ID = "td_DuplicateSchemeDesc"
            Return cell
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildDuplicateSchemeDescCells(cells As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = BuildTdDuplicateSchemeDesc()
            cells.Add(cell)
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildDuplicateSchemeDescRow() As HtmlTableRow
            Dim row As New HtmlTableRow()
            BuildDuplicateSchemeDescCells(row.Cells)
            Return row
        End Function

        <DebuggerNonUserCode>
        Private Function BuildRadDuplicateScheme() As RadioButtonList
            Dim list As New RadioButtonList()
            rad_DuplicateScheme = list
            list.ApplyStyleSheetSkin(Me)
            list.ID = "rad_DuplicateScheme"
            Return list
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDuplicateSchemeListCell() As HtmlTableCell
            ' This cell gets no ID and is not stored in a field. It is reached only through the
            ' radio list inside it.
            Dim cell As New HtmlTableCell("td")
            Dim list As RadioButtonList = BuildRadDuplicateScheme()
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(list)
            Return cell
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildDuplicateSchemeListCells(cells As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = BuildDuplicateSchemeListCell()
            cells.Add(cell)
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildDuplicateSchemeListRow() As HtmlTableRow
            Dim row As New HtmlTableRow()
            BuildDuplicateSchemeListCells(row.Cells)
            Return row
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBtnDuplicateScheme() As ImageButton
            Dim button As New ImageButton()
            btn_DuplicateScheme = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_DuplicateScheme"
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDuplicateSchemeSaveCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            ' Right-aligns the save button within its single-column row.
            CType(cell, IAttributeAccessor).SetAttribute("style", "text-align:right")
            Dim button As ImageButton = BuildBtnDuplicateScheme()
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(button)
            Return cell
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildDuplicateSchemeSaveCells(cells As HtmlTableCellCollection)
            Dim cell As HtmlTableCell = BuildDuplicateSchemeSaveCell()
            cells.Add(cell)
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildDuplicateSchemeSaveRow() As HtmlTableRow
            Dim row As New HtmlTableRow()
            BuildDuplicateSchemeSaveCells(row.Cells)
            Return row
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildDuplicateSchemeRows(rows As HtmlTableRowCollection)
            Dim descRow As HtmlTableRow = BuildDuplicateSchemeDescRow()
            rows.Add(descRow)
            Dim listRow As HtmlTableRow = BuildDuplicateSchemeListRow()
            rows.Add(listRow)
            Dim saveRow As HtmlTableRow = BuildDuplicateSchemeSaveRow()
            rows.Add(saveRow)
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildTblDuplicateScheme() As HtmlTable
            Dim table As New HtmlTable()
            tbl_DuplicateScheme = table
            table.TemplateControl = Me
            table.ID = "tbl_DuplicateScheme"
            table.CellPadding = 0
            table.CellSpacing = 0
            ' The table is rendered hidden through an inline style, so it takes no space until
            ' something on the client changes the style. The table's rows are added through its
            ' Rows collection, not AddParsedSubObject.
            CType(table, IAttributeAccessor).SetAttribute("style", "display:none")
            BuildDuplicateSchemeRows(table.Rows)
            Return table
        End Function

        <DebuggerNonUserCode>
        Private Function BuildLiteral12() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf)
            literal.TemplateControl = Me
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildContent1(container As Control)
            Dim contentStart As LiteralControl = BuildLiteral1()
            Dim index As editor_builder_alphaindex_ascx
            Dim afterIndex As LiteralControl
            Dim superAdminCell As HtmlTableCell
            Dim beforeGrid As LiteralControl
            Dim grid As Telerik.Web.UI.RadGrid
            Dim afterGrid As LiteralControl
            Dim duplicateTable As HtmlTable
            Dim contentEnd As LiteralControl
            Dim schemeField As HiddenField
            Dim separator1 As LiteralControl
            Dim alphaIndexField As HiddenField
            Dim separator2 As LiteralControl
            Dim agentField As HiddenField
            Dim separator3 As LiteralControl
            Dim exportSchemeField As HiddenField
            Dim tableStart As LiteralControl
            ' Render order follows the order of AddParsedSubObject calls. The four hidden fields
            ' come first, separated by line breaks. The remaining literals must alternate with the
            ' controls so their tags nest. For example, BuildLiteral5 opens two tables,
            ' BuildLiteral6 closes one cell, BuildLiteral10 closes the nested table and opens a
            ' new row and cell for the grid, and BuildLiteral11 closes the outer table.
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(contentStart)
            schemeField = BuildHidSchemeGUID()
            parser.AddParsedSubObject(schemeField)
            separator1 = BuildLiteral2()
            parser.AddParsedSubObject(separator1)
            alphaIndexField = BuildHidAlphaIndex()
            parser.AddParsedSubObject(alphaIndexField)
            separator2 = BuildLiteral3()
            parser.AddParsedSubObject(separator2)
            agentField = BuildHidAgentGUID()
            parser.AddParsedSubObject(agentField)
            separator3 = BuildLiteral4()
            parser.AddParsedSubObject(separator3)
            exportSchemeField = BuildHidExportSchemeGUID()
            parser.AddParsedSubObject(exportSchemeField)
            tableStart = BuildLiteral5()
            parser.AddParsedSubObject(tableStart)
            index = BuildAlphaIndex()
            parser.AddParsedSubObject(index)
            afterIndex = BuildLiteral6()
            parser.AddParsedSubObject(afterIndex)
            superAdminCell = BuildTdForSuperAdmin()
            parser.AddParsedSubObject(superAdminCell)
            beforeGrid = BuildLiteral10()
            parser.AddParsedSubObject(beforeGrid)
            grid = BuildRGrid()
            parser.AddParsedSubObject(grid)
            afterGrid = BuildLiteral11()
            parser.AddParsedSubObject(afterGrid)
            duplicateTable = BuildTblDuplicateScheme()
            parser.AddParsedSubObject(duplicateTable)
            contentEnd = BuildLiteral12()
            parser.AddParsedSubObject(contentEnd)
        End Sub

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(page As editor_phone_params_schemes_aspx)
            ' The master page file is set before the content template is registered, because
            ' content for cph_01 only makes sense inside that master.
            page.MasterPageFile = "~/editor/builder/mp_editor.master"
            InitializeCulture()
            ' BuildContent1 is not called here. It is wrapped in a template, and the master
            ' placeholder runs it later to fill itself.
            AddContentTemplate("cph_01", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildContent1)))
            Dim parser As IParserAccessor = page
            ' This line break is added directly to the page, not to the content template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first. Then the tree is built, and last the shared
            ' dependencies cached by the constructor are attached.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed integer that does not depend on instance state, so every instance of
            ' this page type reports the same value.
            Return 867834658
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            ' Passes the request straight to the base implementation, which runs the page life
            ' cycle, including FrameworkInitialize.
            MyBase.ProcessRequest(context)
        End Sub

    End Class
End Namespace
