' Stand-in for Telerik UI for ASP.NET AJAX's RadGrid items: the rows of a table view (header, command row,
' pager, data rows with their edit form, insert row, group headers, nested detail tables, "no records").
' Buttons in the rows raise their Command event; the item passes it up to the grid as a GridCommandEventArgs.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public MustInherit Class GridItem
    Inherits TableRow
    Implements INamingContainer

    Private ReadOnly _owner As GridTableView
    Private ReadOnly _itemIndex As Integer
    ''' <summary>Column of each cell (Nothing for cells that belong to no column).</summary>
    Friend ReadOnly CellColumns As New List(Of GridColumn)

    Protected Sub New(owner As GridTableView, itemIndex As Integer)
        _owner = owner
        _itemIndex = itemIndex
    End Sub

    Public ReadOnly Property OwnerTableView As GridTableView
        Get
            Return _owner
        End Get
    End Property

    ''' <summary>Index of the data item within the page of its table view; -1 for other items (and the insert item).</summary>
    Public ReadOnly Property ItemIndex As Integer
        Get
            Return _itemIndex
        End Get
    End Property

    ''' <summary>"3" for the fourth master row, "3:0_1" for the second row of the first detail table under it.</summary>
    Public ReadOnly Property ItemIndexHierarchical As String
        Get
            Return _owner.ItemPath(_itemIndex)
        End Get
    End Property

    ''' <summary>The bound data row/object; set while the grid binds, Nothing when the item was re-created from view state.</summary>
    Public Property DataItem As Object

    Public Overridable ReadOnly Property IsInEditMode As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property Expanded As Boolean
        Get
            Dim o As Object = ViewState("Expanded")
            Return o IsNot Nothing AndAlso CBool(o)
        End Get
        Set(value As Boolean)
            ViewState("Expanded") = value
        End Set
    End Property

    Public Overridable Property Selected As Boolean
        Get
            Dim o As Object = ViewState("Selected")
            Return o IsNot Nothing AndAlso CBool(o)
        End Get
        Set(value As Boolean)
            ViewState("Selected") = value
        End Set
    End Property

    ''' <summary>The cell of the column with this UniqueName.</summary>
    Default Public ReadOnly Property Item(columnUniqueName As String) As TableCell
        Get
            For i As Integer = 0 To CellColumns.Count - 1
                Dim c As GridColumn = CellColumns(i)
                If c IsNot Nothing AndAlso String.Equals(c.UniqueName, columnUniqueName, StringComparison.OrdinalIgnoreCase) Then Return Cells(i)
            Next
            ' Telerik throws a GridException here, while this stub throws an
            ' InvalidOperationException, so a handler that catches GridException will not catch
            ' this one.
            Throw New InvalidOperationException("Cannot find a cell bound to column name '" & columnUniqueName & "'")
        End Get
    End Property

    ''' <summary>Creates the cells and their controls (before ItemCreated).</summary>
    Friend Overridable Sub InitializeCells()
    End Sub

    ''' <summary>Fills the cells from DataItem (before ItemDataBound).</summary>
    Friend Overridable Sub BindCells()
    End Sub

    Protected Friend Function AddCell(column As GridColumn, Optional header As Boolean = False) As TableCell
        Dim cell As TableCell = If(header, New TableHeaderCell(), New GridTableCell())
        Cells.Add(cell)
        CellColumns.Add(column)
        Return cell
    End Function

    Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
        If TypeOf args Is CommandEventArgs AndAlso Not TypeOf args Is GridCommandEventArgs Then
            RaiseBubbleEvent(Me, New GridCommandEventArgs(Me, DirectCast(args, CommandEventArgs)))
            Return True
        End If
        Return False
    End Function

    Protected Overridable ReadOnly Property DefaultCssClass As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' This override writes only the class, the Style value, ForeColor, BackColor and the other
    ''' Attributes. Any other style a TableRow would render, such as font, height, border or
    ''' alignment, never reaches the markup in this stub.
    ''' </summary>
    Protected Overrides Sub Render(writer As HtmlTextWriter)
        Dim css As String = If(CssClass > "", CssClass, DefaultCssClass)
        If Selected Then
            css = (css & " rgSelectedRow").Trim()
            MergeStyle(_owner.OwnerGrid.SelectedItemStyle)
        End If
        If css > "" Then writer.AddAttribute(HtmlTextWriterAttribute.Class, css)
        Dim style As String = If(Me.Style.Value, "").Trim()
        If style > "" AndAlso Not style.EndsWith(";") Then style &= ";"
        If Not ForeColor.IsEmpty Then style &= "color:" & Drawing.ColorTranslator.ToHtml(ForeColor) & ";"
        If Not BackColor.IsEmpty Then style &= "background-color:" & Drawing.ColorTranslator.ToHtml(BackColor) & ";"
        If style > "" Then writer.AddAttribute(HtmlTextWriterAttribute.Style, style)
        For Each key As String In Attributes.Keys
            If key <> "style" AndAlso key <> "class" Then writer.AddAttribute(key, Attributes(key))
        Next
        writer.RenderBeginTag(HtmlTextWriterTag.Tr)
        RenderRowContents(writer)
        writer.RenderEndTag()
        RenderAfterRow(writer)
    End Sub

    ''' <summary>The expand/collapse cell of hierarchical tables, then the cells of the visible columns.</summary>
    Protected Overridable Sub RenderRowContents(writer As HtmlTextWriter)
        If _owner.HasDetailTables Then RenderExpandCell(writer)
        For i As Integer = 0 To Cells.Count - 1
            Dim column As GridColumn = If(i < CellColumns.Count, CellColumns(i), Nothing)
            If TypeOf Cells(i) Is GridEditFormCell Then Continue For
            If column IsNot Nothing AndAlso Not column.Visible Then Continue For
            If column IsNot Nothing Then Cells(i).MergeStyle(If(TypeOf Me Is GridHeaderItem, column.HeaderStyle, column.ItemStyle))
            RenderCell(writer, Cells(i), column)
        Next
    End Sub

    Protected Overridable Sub RenderCell(writer As HtmlTextWriter, cell As TableCell, column As GridColumn)
        cell.RenderControl(writer)
    End Sub

    Protected Overridable Sub RenderExpandCell(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "rgExpandCol")
        writer.RenderBeginTag(If(TypeOf Me Is GridHeaderItem, HtmlTextWriterTag.Th, HtmlTextWriterTag.Td))
        writer.RenderEndTag()
    End Sub

    Protected Overridable Sub RenderAfterRow(writer As HtmlTextWriter)
    End Sub

    ''' <summary>Renders the only cell of a full-width item spanning all columns.</summary>
    Protected Sub RenderSpanningCell(writer As HtmlTextWriter, cell As TableCell)
        cell.ColumnSpan = _owner.RenderedColumnCount()
        cell.RenderControl(writer)
    End Sub
End Class

''' <summary>A data cell; in batch editing the text of its editor counts as its text until the page sets one.</summary>
Public Class GridTableCell
    Inherits TableCell

    Public Overrides Property Text As String
        Get
            Dim t As String = MyBase.Text
            If t = "" AndAlso HasControls() Then
                For Each c As Control In Controls
                    If TypeOf c Is TextBox Then Return DirectCast(c, TextBox).Text
                Next
            End If
            Return t
        End Get
        Set(value As String)
            MyBase.Text = value
        End Set
    End Property
End Class

Public Class GridHeaderItem
    Inherits GridItem
    Friend Sub New(owner As GridTableView)
        MyBase.New(owner, -1)
    End Sub

    Friend Overrides Sub InitializeCells()
        For Each column As GridColumn In OwnerTableView.Columns
            Dim cell As TableCell = AddCell(column, True)
            cell.CssClass = "rgHeader"
        Next
    End Sub

    Protected Overrides Sub RenderCell(writer As HtmlTextWriter, cell As TableCell, column As GridColumn)
        ' The header text is taken when rendering, so ColumnCreated handlers may change it at any time.
        If cell.HasControls() OrElse cell.Text > "" OrElse column Is Nothing Then
            cell.RenderControl(writer)
            Return
        End If
        Dim text As String = If(column.HeaderText > "", column.HeaderText, "&nbsp;")
        If OwnerTableView.AllowSorting AndAlso column.FieldName > "" Then
            Dim dir As String = OwnerTableView.SortDirectionOf(column.FieldName)
            Dim href As String = OwnerTableView.OwnerGrid.PostBackHref(RadGrid.SortCommandName, OwnerTableView.ViewPath, column.FieldName)
            text = "<a href=""" & href & """>" & text & "</a>" & If(dir = "ASC", " &#9650;", If(dir = "DESC", " &#9660;", ""))
        End If
        cell.Text = text
        cell.RenderControl(writer)
        cell.Text = ""
    End Sub
End Class

''' <summary>A row of one cell spanning all columns (command row, pager, "no records", group header).</summary>
Public MustInherit Class GridSpanningItem
    Inherits GridItem
    Private ReadOnly _css As String
    Friend Sub New(owner As GridTableView, css As String)
        MyBase.New(owner, -1)
        _css = css
    End Sub

    Protected Overrides ReadOnly Property DefaultCssClass As String
        Get
            Return _css
        End Get
    End Property

    Friend Overrides Sub InitializeCells()
        AddCell(Nothing)
    End Sub

    Protected Overrides Sub RenderRowContents(writer As HtmlTextWriter)
        RenderSpanningCell(writer, Cells(0))
    End Sub
End Class

''' <summary>The command row (Add new record / Refresh; in batch editing also Save changes / Cancel changes).</summary>
Public Class GridCommandItem
    Inherits GridSpanningItem
    Friend ReadOnly IsTop As Boolean
    Friend Sub New(owner As GridTableView, isTop As Boolean)
        MyBase.New(owner, "rgCommandRow")
        Me.IsTop = isTop
    End Sub

    Friend Overrides Sub InitializeCells()
        Dim cell As TableCell = AddCell(Nothing)
        cell.CssClass = "rgCommandCell"
        cell.Controls.Add(New LinkButton With {.CommandName = RadGrid.InitInsertCommandName, .Text = "Add new record", .CausesValidation = False})
        cell.Controls.Add(New LiteralControl(" "))
        If OwnerTableView.EditMode = GridEditMode.Batch Then
            cell.Controls.Add(New LinkButton With {.CommandName = RadGrid.BatchEditCommandName, .Text = "Save changes", .CausesValidation = False})
            cell.Controls.Add(New LiteralControl(" "))
            cell.Controls.Add(New LinkButton With {.CommandName = RadGrid.RebindGridCommandName, .Text = "Cancel changes", .CausesValidation = False})
        Else
            cell.Controls.Add(New LinkButton With {.CommandName = RadGrid.RebindGridCommandName, .Text = "Refresh", .CausesValidation = False})
        End If
    End Sub
End Class

''' <summary>The pager row: previous/next and page number links posting back to the grid.</summary>
Public Class GridPagerItem
    Inherits GridSpanningItem
    Friend Sub New(owner As GridTableView)
        MyBase.New(owner, "rgPager")
    End Sub

    Friend Overrides Sub InitializeCells()
        AddCell(Nothing).CssClass = "rgPagerCell"
    End Sub

    Protected Overrides Sub RenderRowContents(writer As HtmlTextWriter)
        Dim view As GridTableView = OwnerTableView
        Dim grid As RadGrid = view.OwnerGrid
        Dim pages As Integer = Math.Max(view.PageCount, 1)
        Dim current As Integer = view.RenderedPageIndex
        Dim sb As New Text.StringBuilder
        Dim link = Sub(arg As String, text As String, enabled As Boolean, css As String)
                       If enabled Then
                           sb.AppendFormat("<a href=""{0}"" class=""{1}"">{2}</a> ", grid.PostBackHref(RadGrid.PageCommandName, view.ViewPath, arg), css, text)
                       Else
                           sb.AppendFormat("<span class=""{0} rgDisabled"">{1}</span> ", css, text)
                       End If
                   End Sub
        ' Any mode other than NumericPages or NextPrev, including Slider and Advanced, renders
        ' here as first/prev and next/last links around the page numbers. Telerik gives those
        ' modes their own pager controls.
        Dim mode As GridPagerMode = view.EffectivePagerStyle.Mode
        If mode <> GridPagerMode.NumericPages Then
            link("First", "&laquo;", current > 0, "rgPageFirst")
            link("Prev", "&lsaquo;", current > 0, "rgPagePrev")
        End If
        If mode <> GridPagerMode.NextPrev Then
            Dim first As Integer = Math.Max(0, current - 5)
            Dim last As Integer = Math.Min(pages - 1, first + 9)
            For p As Integer = first To last
                If p = current Then
                    sb.AppendFormat("<span class=""rgCurrentPage"">{0}</span> ", p + 1)
                Else
                    link(CStr(p + 1), CStr(p + 1), True, "rgPageNumber")
                End If
            Next
        End If
        If mode <> GridPagerMode.NumericPages Then
            link("Next", "&rsaquo;", current < pages - 1, "rgPageNext")
            link("Last", "&raquo;", current < pages - 1, "rgPageLast")
        End If
        Dim size As Integer = view.PageSize
        Dim sizes As New SortedSet(Of Integer) From {10, 20, 50, size}
        sb.Append("<span class=""rgPageSize"">Page size: <select onchange=""" & HttpUtility.HtmlAttributeEncode(grid.PostBackScript(RadGrid.ChangePageSizeCommandName, view.ViewPath, "' + this.value + '")) & """>")
        For Each n As Integer In sizes
            sb.AppendFormat("<option value=""{0}""{1}>{0}</option>", n, If(n = size, " selected=""selected""", ""))
        Next
        sb.Append("</select></span> ")
        sb.AppendFormat("<span class=""rgInfoPart"">Page {0} of {1}, items {2}</span>", current + 1, pages, view.TotalItemCount)
        Cells(0).Text = sb.ToString()
        RenderSpanningCell(writer, Cells(0))
        Cells(0).Text = ""
    End Sub
End Class

Public Class GridNoRecordsItem
    Inherits GridSpanningItem
    Friend Sub New(owner As GridTableView)
        MyBase.New(owner, "rgNoRecords")
    End Sub

    Friend Overrides Sub InitializeCells()
        AddCell(Nothing).Text = "No records to display."
    End Sub
End Class

''' <summary>A group header: DataCell shows "HeaderText: value" of the group's select fields; DataItem holds the group values.</summary>
Public Class GridGroupHeaderItem
    Inherits GridSpanningItem
    Friend Sub New(owner As GridTableView)
        MyBase.New(owner, "rgGroupHeader")
    End Sub

    Public ReadOnly Property DataCell As TableCell
        Get
            Return Cells(0)
        End Get
    End Property

    Friend Overrides Sub BindCells()
        Dim drv As DataRowView = TryCast(DataItem, DataRowView)
        If drv Is Nothing Then Return
        Dim parts As New List(Of String)
        ' Only the first group-by expression is read, so each group header in this stub shows the
        ' fields of one grouping level. Telerik adds a header level for each expression.
        Dim expr As GridGroupByExpression = OwnerTableView.GroupByExpressions(0)
        Dim fields As IList(Of GridGroupByField) = If(expr.SelectFields.Count > 0, expr.SelectFields, expr.GroupByFields)
        For i As Integer = 0 To fields.Count - 1
            Dim f As GridGroupByField = fields(i)
            Dim head As String = If(f.HeaderText > "", f.HeaderText, f.FieldName)
            parts.Add(head & f.HeaderValueSeparator & DataFields.ToText(drv(i)))
        Next
        DataCell.Text = String.Join("; ", parts)
    End Sub
End Class

''' <summary>The row under a data item holding its detail tables (rendered while the item is expanded).</summary>
Public Class GridNestedViewItem
    Inherits GridItem
    Private ReadOnly _parent As GridDataItem
    Friend ReadOnly Views As New List(Of GridTableView)

    Friend Sub New(owner As GridTableView, parent As GridDataItem)
        MyBase.New(owner, -1)
        _parent = parent
    End Sub

    Public ReadOnly Property ParentItem As GridDataItem
        Get
            Return _parent
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultCssClass As String
        Get
            Return "rgNestedViewRow"
        End Get
    End Property

    Friend Overrides Sub InitializeCells()
        Dim cell As TableCell = AddCell(Nothing)
        cell.CssClass = "rgNestedViewCell"
        For k As Integer = 0 To OwnerTableView.DetailTables.Count - 1
            Dim view As GridTableView = GridTableView.CreateDetailView(OwnerTableView.DetailTables(k), _parent, k)
            cell.Controls.Add(view)
            Views.Add(view)
        Next
    End Sub

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        If Not _parent.Expanded Then Return
        MyBase.Render(writer)
    End Sub

    Protected Overrides Sub RenderRowContents(writer As HtmlTextWriter)
        writer.RenderBeginTag(HtmlTextWriterTag.Td)
        writer.RenderEndTag()
        Cells(0).ColumnSpan = OwnerTableView.RenderedColumnCount() - 1
        Cells(0).RenderControl(writer)
    End Sub
End Class

''' <summary>The cell under an edited row holding the edit form (a user control, or the Update/Cancel buttons).</summary>
Public Class GridEditFormCell
    Inherits TableCell
End Class

Public MustInherit Class GridEditableItem
    Inherits GridItem
    Private ReadOnly _editors As New Dictionary(Of String, GridColumnEditorBase)(StringComparer.OrdinalIgnoreCase)
    Private _editManager As GridEditManager

    Protected Sub New(owner As GridTableView, itemIndex As Integer)
        MyBase.New(owner, itemIndex)
    End Sub

    Public ReadOnly Property EditManager As GridEditManager
        Get
            If _editManager Is Nothing Then _editManager = New GridEditManager(DirectCast(Me, GridDataItem))
            Return _editManager
        End Get
    End Property

    Friend Sub RegisterEditor(uniqueName As String, editor As GridColumnEditorBase)
        _editors(uniqueName) = editor
    End Sub

    Friend Function FindEditor(uniqueName As String) As GridColumnEditorBase
        Dim e As GridColumnEditorBase = Nothing
        _editors.TryGetValue(uniqueName, e)
        Return e
    End Function

    ''' <summary>True when the page replaced the column's editor (e.g. set the cell's Text) while binding; it is then not made again on postbacks.</summary>
    Friend Function EditorDropped(uniqueName As String) As Boolean
        Dim dropped As String = TryCast(ViewState("Dropped"), String)
        Return dropped IsNot Nothing AndAlso dropped.Contains("|" & uniqueName & "|")
    End Function

    ''' <summary>After ItemDataBound: remembers the editors the page took out of their cells.</summary>
    Friend Sub RecordDroppedEditors()
        Dim dropped As String = ""
        For Each entry As KeyValuePair(Of String, GridColumnEditorBase) In _editors.ToList()
            Dim c As Control = entry.Value.EditorControl
            If c IsNot Nothing AndAlso (c.Parent Is Nothing OrElse c.Parent.Parent IsNot Me) Then
                dropped &= "|" & entry.Key & "|"
                _editors.Remove(entry.Key)
            End If
        Next
        If dropped > "" Then ViewState("Dropped") = dropped
    End Sub
End Class

Public Class GridDataItem
    Inherits GridEditableItem
    Private ReadOnly _inEdit As Boolean
    Private _editFormCell As GridEditFormCell

    Friend Sub New(owner As GridTableView, itemIndex As Integer, inEdit As Boolean)
        MyBase.New(owner, itemIndex)
        _inEdit = inEdit
    End Sub

    Public Overrides ReadOnly Property IsInEditMode As Boolean
        Get
            Return _inEdit
        End Get
    End Property

    Friend Overridable ReadOnly Property IsInsertItem As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>True when the cell of the column gets its editor.</summary>
    Friend Function ShowsEditorFor(column As GridColumn) As Boolean
        Return ShowsEditors AndAlso column.IsEditable AndAlso Not EditorDropped(column.UniqueName)
    End Function

    ''' <summary>True when the cells carry the column editors (edited in place or in the form, or batch editing).</summary>
    Friend ReadOnly Property ShowsEditors As Boolean
        Get
            If OwnerTableView.EditMode = GridEditMode.Batch Then Return True
            Return _inEdit AndAlso OwnerTableView.EditFormSettings.EditFormType <> GridEditFormType.WebUserControl
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultCssClass As String
        Get
            If _inEdit Then Return "rgEditRow"
            Return If(ItemIndex Mod 2 = 0, "rgRow", "rgAltRow")
        End Get
    End Property

    Friend Overrides Sub InitializeCells()
        For Each column As GridColumn In OwnerTableView.Columns
            Dim cell As TableCell = AddCell(column)
            column.InitializeCell(cell, Me)
        Next
        If _inEdit AndAlso NeedsEditForm() Then
            _editFormCell = New GridEditFormCell With {.CssClass = "rgEditFormCell"}
            Cells.Add(_editFormCell)
            CellColumns.Add(Nothing)
            Dim settings As GridEditFormSettings = OwnerTableView.EditFormSettings
            If settings.EditFormType = GridEditFormType.WebUserControl AndAlso settings.UserControlName > "" Then
                Dim uc As Control = OwnerTableView.OwnerGrid.LoadEditFormControl(settings.UserControlName)
                uc.ID = "EditFormControl"
                _editFormCell.Controls.Add(uc)
            End If
            Dim editColumn As GridEditCommandColumn = OwnerTableView.EditCommandColumn()
            If editColumn Is Nothing Then editColumn = New GridEditCommandColumn()
            Dim panel As New Panel With {.CssClass = "rgEditFormButtons"}
            _editFormCell.Controls.Add(panel)
            For Each b As WebControl In editColumn.CreateEditButtons(IsInsertItem)
                panel.Controls.Add(b)
                panel.Controls.Add(New LiteralControl(" "))
            Next
        End If
    End Sub

    ''' <summary>An edit form row is shown unless the row is edited in place with a visible edit column.</summary>
    Private Function NeedsEditForm() As Boolean
        If OwnerTableView.EditFormSettings.EditFormType = GridEditFormType.WebUserControl Then Return True
        If OwnerTableView.EditMode <> GridEditMode.InPlace Then Return True
        Dim editColumn As GridEditCommandColumn = OwnerTableView.EditCommandColumn()
        Return editColumn Is Nothing OrElse Not editColumn.Visible
    End Function

    Friend Overrides Sub BindCells()
        For i As Integer = 0 To CellColumns.Count - 1
            If CellColumns(i) IsNot Nothing Then CellColumns(i).BindCell(Cells(i), Me, DataItem)
        Next
        If OwnerTableView.EditMode = GridEditMode.Batch Then ViewState("Original") = ExtractOriginal()
    End Sub

    ''' <summary>The edited values of the row's editors, by field.</summary>
    Friend Sub ExtractValues(values As IDictionary)
        For i As Integer = 0 To CellColumns.Count - 1
            If CellColumns(i) IsNot Nothing Then CellColumns(i).ExtractValues(values, Cells(i), Me)
        Next
    End Sub

    ''' <summary>The values the batch editors started with (kept in view state to find the changed rows).</summary>
    Private Function ExtractOriginal() As Hashtable
        Dim h As New Hashtable
        ExtractValues(h)
        Return h
    End Function

    Friend ReadOnly Property OriginalValues As Hashtable
        Get
            Return TryCast(ViewState("Original"), Hashtable)
        End Get
    End Property

    Friend ReadOnly Property MarkedForDeletion As Boolean
        Get
            Return CheckBoxChecked("DeleteCheckBox")
        End Get
    End Property

    Friend ReadOnly Property SelectCheckBoxChecked As Boolean
        Get
            Return CheckBoxChecked("SelectCheckBox")
        End Get
    End Property

    ''' <summary>True when a cell holds a checked check box with this ID.</summary>
    Private Function CheckBoxChecked(id As String) As Boolean
        For Each cell As TableCell In Cells
            Dim cb As CheckBox = TryCast(cell.FindControl(id), CheckBox)
            If cb IsNot Nothing AndAlso cb.Checked Then Return True
        Next
        Return False
    End Function

    Protected Overrides Sub RenderExpandCell(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "rgExpandCol")
        writer.RenderBeginTag(HtmlTextWriterTag.Td)
        If Not IsInsertItem Then
            Dim grid As RadGrid = OwnerTableView.OwnerGrid
            writer.AddAttribute(HtmlTextWriterAttribute.Href, grid.PostBackHref(RadGrid.ExpandCollapseCommandName, OwnerTableView.ViewPath, CStr(ItemIndex)))
            writer.AddAttribute(HtmlTextWriterAttribute.Class, If(Expanded, "rgCollapse", "rgExpand"))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, If(Expanded, "Collapse", "Expand"))
            writer.RenderBeginTag(HtmlTextWriterTag.A)
            writer.Write(If(Expanded, "&minus;", "+"))
            writer.RenderEndTag()
        End If
        writer.RenderEndTag()
    End Sub

    Protected Overrides Sub RenderAfterRow(writer As HtmlTextWriter)
        If _editFormCell Is Nothing Then Return
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "rgEditForm")
        writer.RenderBeginTag(HtmlTextWriterTag.Tr)
        RenderSpanningCell(writer, _editFormCell)
        writer.RenderEndTag()
    End Sub
End Class

''' <summary>The row of a new record (InitInsert): editors without values; ItemIndex -1.</summary>
Public Class GridDataInsertItem
    Inherits GridDataItem
    Friend Sub New(owner As GridTableView)
        MyBase.New(owner, -1, True)
    End Sub

    Friend Overrides ReadOnly Property IsInsertItem As Boolean
        Get
            Return True
        End Get
    End Property
End Class
