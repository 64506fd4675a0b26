' Stand-in for Telerik UI for ASP.NET AJAX's RadGrid columns and column editors: each column fills the
' cells of the grid items (text, check box, drop-down text, buttons, templates), creates the editors of
' items in edit mode and reads the edited values back.
Imports System.Collections.ObjectModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public MustInherit Class GridColumn
    Public Property UniqueName As String = ""
    Public Property HeaderText As String = ""
    Public Property Visible As Boolean = True
    Public Property Groupable As Boolean = True
    Public ReadOnly Property HeaderStyle As New TableItemStyle
    Public ReadOnly Property ItemStyle As New TableItemStyle
    ''' <summary>The table view the column was added to (for detail tables: the table view definition).</summary>
    Public Property OwnerTableView As GridTableView

    ''' <summary>Field the column shows; sorting and edited values use it.</summary>
    Friend Overridable ReadOnly Property FieldName As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>True when the column has an editor in items that are edited.</summary>
    Friend Overridable ReadOnly Property IsEditable As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>Creates the controls of a cell of a data or insert item (before ItemCreated).</summary>
    Friend Overridable Sub InitializeCell(cell As TableCell, item As GridDataItem)
    End Sub

    ''' <summary>Shows the data of the item in the cell (before ItemDataBound).</summary>
    Friend Overridable Sub BindCell(cell As TableCell, item As GridDataItem, dataItem As Object)
    End Sub

    ''' <summary>Puts the edited value(s) of the cell into values (key: the column's field).</summary>
    Friend Overridable Sub ExtractValues(values As IDictionary, cell As TableCell, item As GridDataItem)
    End Sub

    ''' <summary>The column's editor for an item whose cells carry no editor (edit form from a user control).</summary>
    Friend Overridable Function CreateEditor() As GridColumnEditorBase
        Return Nothing
    End Function

    Friend Function KeyName() As String
        Return If(FieldName > "", FieldName, UniqueName)
    End Function

    ''' <summary>The value of an input control: a list's selected value, a check box's state, a text box's text.</summary>
    Friend Shared Function InputValue(c As Control) As Object
        If TypeOf c Is RadDropDownList Then Return DirectCast(c, RadDropDownList).SelectedValue
        If TypeOf c Is ListControl Then Return DirectCast(c, ListControl).SelectedValue
        If TypeOf c Is ICheckBoxControl Then Return DirectCast(c, ICheckBoxControl).Checked
        If TypeOf c Is ITextControl Then Return DirectCast(c, ITextControl).Text
        Return Nothing
    End Function
End Class

''' <summary>Structural column raised through ColumnCreated whenever a table view creates its columns.</summary>
Public Class GridRowIndicatorColumn
    Inherits GridColumn
    Friend Sub New()
        UniqueName = "RowIndicator"
        Visible = False
    End Sub
End Class

Public Class GridExpandColumn
    Inherits GridColumn
    Friend Sub New()
        UniqueName = "ExpandColumn"
    End Sub
End Class

''' <summary>Common part of the columns that show DataField and edit it (in one input control: text box, check box, drop-down; or in a template).</summary>
Public MustInherit Class GridEditableColumn
    Inherits GridColumn
    Public Property DataField As String = ""
    Public Property [ReadOnly] As Boolean

    Friend Overrides ReadOnly Property FieldName As String
        Get
            Return DataField
        End Get
    End Property
    Friend Overrides ReadOnly Property IsEditable As Boolean
        Get
            Return Not [ReadOnly]
        End Get
    End Property

    ''' <summary>In items that show editors: the column's editor in the cell.</summary>
    Friend Overrides Sub InitializeCell(cell As TableCell, item As GridDataItem)
        If item.ShowsEditorFor(Me) Then
            Dim editor As GridColumnEditorBase = CreateEditor()
            cell.Controls.Add(editor.EditorControl)
            item.RegisterEditor(UniqueName, editor)
        End If
    End Sub

    ''' <summary>The value of the column's editor; an empty text or selection is Nothing.</summary>
    Friend Overrides Sub ExtractValues(values As IDictionary, cell As TableCell, item As GridDataItem)
        Dim editor As GridColumnEditorBase = item.FindEditor(UniqueName)
        If editor Is Nothing Then Return
        Dim value As Object = InputValue(editor.EditorControl)
        values(KeyName()) = If(TypeOf value Is String AndAlso CStr(value) = "", Nothing, value)
    End Sub
End Class

Public Class GridBoundColumn
    Inherits GridEditableColumn

    Friend Overrides Function CreateEditor() As GridColumnEditorBase
        Return New GridTextBoxColumnEditor With {.InputID = "TB_" & UniqueName}
    End Function

    Friend Overrides Sub BindCell(cell As TableCell, item As GridDataItem, dataItem As Object)
        Dim value As Object = DataFields.GetValue(dataItem, DataField)
        Dim editor As GridTextBoxColumnEditor = TryCast(item.FindEditor(UniqueName), GridTextBoxColumnEditor)
        If editor IsNot Nothing AndAlso editor.TextBoxControl.Parent Is cell Then
            editor.TextBoxControl.Text = DataFields.ToText(value)
        Else
            Dim text As String = DataFields.ToText(value)
            cell.Text = If(text = "", "&nbsp;", text)
        End If
    End Sub
End Class

Public Class GridCheckBoxColumn
    Inherits GridEditableColumn

    ''' <summary>The check box shows the value in every item; it is enabled where the item is edited.</summary>
    Friend Overrides Sub InitializeCell(cell As TableCell, item As GridDataItem)
        Dim editor As GridCheckBoxColumnEditor = DirectCast(CreateEditor(), GridCheckBoxColumnEditor)
        Dim editing As Boolean = item.ShowsEditorFor(Me)
        editor.CheckBoxControl.Enabled = editing
        cell.Controls.Add(editor.CheckBoxControl)
        If editing Then item.RegisterEditor(UniqueName, editor)
    End Sub

    Friend Overrides Function CreateEditor() As GridColumnEditorBase
        Return New GridCheckBoxColumnEditor With {.InputID = "CB_" & UniqueName}
    End Function

    Friend Overrides Sub BindCell(cell As TableCell, item As GridDataItem, dataItem As Object)
        For Each c As Control In cell.Controls
            If TypeOf c Is CheckBox Then DirectCast(c, CheckBox).Checked = ToBoolean(DataFields.GetValue(dataItem, DataField))
        Next
    End Sub

    Friend Shared Function ToBoolean(value As Object) As Boolean
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return False
        If TypeOf value Is Boolean Then Return DirectCast(value, Boolean)
        Dim s As String = Convert.ToString(value).Trim()
        Dim b As Boolean
        If Boolean.TryParse(s, b) Then Return b
        Dim d As Double
        If Double.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then Return d <> 0
        Return False
    End Function
End Class

''' <summary>Shows the text of a list row (ListTextField) whose ListValueField equals the item's value; edits with a drop-down of the list.
''' The list is the table ListDataMember of the table view's DataSet source.</summary>
Public Class GridDropDownColumn
    Inherits GridEditableColumn
    Public Property ListDataMember As String = ""
    Public Property ListTextField As String = ""
    Public Property ListValueField As String = ""

    Friend Overrides Function CreateEditor() As GridColumnEditorBase
        Return New GridDropDownListColumnEditor With {.InputID = "DDL_" & UniqueName}
    End Function

    Friend Overrides Sub BindCell(cell As TableCell, item As GridDataItem, dataItem As Object)
        Dim value As Object = DataFields.GetValue(dataItem, DataField)
        Dim list As DataTable = DataFields.GetListTable(item.OwnerTableView.DataSource, ListDataMember)
        Dim editor As GridDropDownListColumnEditor = TryCast(item.FindEditor(UniqueName), GridDropDownListColumnEditor)
        If editor IsNot Nothing AndAlso editor.DropDownListControl.Parent Is cell Then
            FillList(editor.DropDownListControl, list)
            Dim li As ListItem = editor.DropDownListControl.Items.FindByValue(DataFields.ToText(value))
            If li IsNot Nothing Then
                editor.DropDownListControl.ClearSelection()
                li.Selected = True
            End If
        Else
            Dim text As String = LookupText(list, value)
            cell.Text = If(text = "", "&nbsp;", text)
        End If
    End Sub

    Friend Sub FillList(ddl As DropDownList, list As DataTable)
        ddl.Items.Clear()
        If list Is Nothing Then Return
        For Each row As DataRow In list.Rows
            ddl.Items.Add(New ListItem(DataFields.ToText(DataFields.GetValue(row, ListTextField)), DataFields.ToText(DataFields.GetValue(row, ListValueField))))
        Next
    End Sub

    Private Function LookupText(list As DataTable, value As Object) As String
        If list Is Nothing Then Return DataFields.ToText(value)
        For Each row As DataRow In list.Rows
            If DataFields.SameValue(DataFields.GetValue(row, ListValueField), value) Then Return DataFields.ToText(DataFields.GetValue(row, ListTextField))
        Next
        Return ""
    End Function

End Class

''' <summary>Cells from an ItemTemplate; edited items (and batch-edited rows) from the EditItemTemplate.</summary>
Public Class GridTemplateColumn
    Inherits GridEditableColumn
    Public Property ItemTemplate As ITemplate
    Public Property EditItemTemplate As ITemplate

    Friend Overrides ReadOnly Property IsEditable As Boolean
        Get
            Return EditItemTemplate IsNot Nothing
        End Get
    End Property

    Friend Overrides Sub InitializeCell(cell As TableCell, item As GridDataItem)
        If item.ShowsEditorFor(Me) Then
            EditItemTemplate.InstantiateIn(cell)
            item.RegisterEditor(UniqueName, New GridTemplateColumnEditor)
        ElseIf ItemTemplate IsNot Nothing Then
            ItemTemplate.InstantiateIn(cell)
        End If
    End Sub

    Friend Overrides Sub BindCell(cell As TableCell, item As GridDataItem, dataItem As Object)
        If item.FindEditor(UniqueName) Is Nothing Then Return
        Dim value As String = DataFields.ToText(DataFields.GetValue(dataItem, KeyName()))
        Dim c As Control = FindValueControl(cell)
        If TypeOf c Is RadDropDownList Then
            DirectCast(c, RadDropDownList).SelectedValue = value
        ElseIf TypeOf c Is ListControl Then
            Dim li As ListItem = DirectCast(c, ListControl).Items.FindByValue(value)
            If li IsNot Nothing Then
                DirectCast(c, ListControl).ClearSelection()
                li.Selected = True
            End If
        ElseIf TypeOf c Is ICheckBoxControl Then
            DirectCast(c, ICheckBoxControl).Checked = GridCheckBoxColumn.ToBoolean(DataFields.GetValue(dataItem, KeyName()))
        ElseIf TypeOf c Is ITextControl Then
            DirectCast(c, ITextControl).Text = value
        End If
    End Sub

    Friend Overrides Sub ExtractValues(values As IDictionary, cell As TableCell, item As GridDataItem)
        If item.FindEditor(UniqueName) Is Nothing Then Return
        If TypeOf EditItemTemplate Is IBindableTemplate Then
            Dim extracted As Specialized.IOrderedDictionary = DirectCast(EditItemTemplate, IBindableTemplate).ExtractValues(cell)
            If extracted IsNot Nothing Then
                For Each entry As DictionaryEntry In extracted
                    values(entry.Key) = entry.Value
                Next
            End If
        End If
        If values.Contains(KeyName()) Then Return
        Dim c As Control = FindValueControl(cell)
        If c IsNot Nothing Then values(KeyName()) = InputValue(c)
    End Sub

    ''' <summary>The first input control of an instantiated template (drop-down, list, check box or text box).</summary>
    Private Shared Function FindValueControl(parent As Control) As Control
        For Each c As Control In parent.Controls
            If TypeOf c Is RadDropDownList OrElse TypeOf c Is ListControl OrElse TypeOf c Is ICheckBoxControl OrElse TypeOf c Is IEditableTextControl Then Return c
            Dim inner As Control = FindValueControl(c)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function
End Class

''' <summary>A button per data item that raises ItemCommand with CommandName (by default the column's UniqueName).</summary>
Public Class GridButtonColumn
    Inherits GridColumn
    Public Property CommandName As String = ""
    Public Property CommandArgument As String = ""
    Public Property ButtonType As GridButtonColumnType = GridButtonColumnType.LinkButton
    Public Property ImageUrl As String = ""
    Public Property Text As String = ""
    Public Property ConfirmText As String = ""

    Friend Overrides Sub InitializeCell(cell As TableCell, item As GridDataItem)
        If item.IsInsertItem Then Return
        Dim name As String = If(CommandName > "", CommandName, UniqueName)
        cell.Controls.Add(CreateButton(ButtonType, name, CommandArgument, Text, ImageUrl, ConfirmText, False))
    End Sub

    Friend Shared Function CreateButton(type As GridButtonColumnType, commandName As String, commandArgument As String, text As String, imageUrl As String, confirmText As String, causesValidation As Boolean) As WebControl
        Dim script As String = ""
        If confirmText > "" Then script = "if (!confirm(" & ClientScripts.Js(confirmText) & ")) return false;"
        Select Case type
            Case GridButtonColumnType.ImageButton
                Dim b As New ImageButton With {.CommandName = commandName, .CommandArgument = commandArgument, .ImageUrl = imageUrl,
                    .AlternateText = text, .ToolTip = text, .CausesValidation = causesValidation, .OnClientClick = script}
                Return b
            Case Else
                Return New LinkButton With {.CommandName = commandName, .CommandArgument = commandArgument, .Text = If(text > "", text, commandName),
                    .CausesValidation = causesValidation, .OnClientClick = script}
        End Select
    End Function
End Class

''' <summary>Edit button per row; in an in-place edited row the Update (Insert) and Cancel buttons.</summary>
Public Class GridEditCommandColumn
    Inherits GridColumn
    Public Property ButtonType As GridButtonColumnType = GridButtonColumnType.LinkButton
    Public Property EditText As String = "Edit"
    Public Property EditImageUrl As String = ""
    Public Property UpdateImageUrl As String = ""
    Public Property InsertImageUrl As String = ""
    Public Property CancelImageUrl As String = ""

    Friend Overrides Sub InitializeCell(cell As TableCell, item As GridDataItem)
        If item.IsInEditMode Then
            If item.OwnerTableView.EditMode = GridEditMode.InPlace Then
                For Each b As WebControl In CreateEditButtons(item.IsInsertItem)
                    cell.Controls.Add(b)
                Next
            End If
        ElseIf item.OwnerTableView.EditMode <> GridEditMode.Batch Then
            cell.Controls.Add(GridButtonColumn.CreateButton(ButtonType, RadGrid.EditCommandName, "", EditText, EditImageUrl, "", False))
        End If
    End Sub

    Friend Function CreateEditButtons(insert As Boolean) As List(Of WebControl)
        Dim list As New List(Of WebControl)
        If insert Then
            list.Add(GridButtonColumn.CreateButton(ButtonType, RadGrid.PerformInsertCommandName, "", "Insert", If(InsertImageUrl > "", InsertImageUrl, UpdateImageUrl), "", True))
        Else
            list.Add(GridButtonColumn.CreateButton(ButtonType, RadGrid.UpdateCommandName, "", "Update", UpdateImageUrl, "", True))
        End If
        list.Add(GridButtonColumn.CreateButton(ButtonType, RadGrid.CancelCommandName, "", "Cancel", CancelImageUrl, "", False))
        Return list
    End Function
End Class

''' <summary>A check box per row that marks the row selected (RadGrid.SelectedItems).</summary>
Public Class GridClientSelectColumn
    Inherits GridColumn

    Friend Overrides Sub InitializeCell(cell As TableCell, item As GridDataItem)
        If item.IsInsertItem Then Return
        cell.Controls.Add(New CheckBox With {.ID = "SelectCheckBox"})
    End Sub
End Class

''' <summary>Deletes a row: a Delete button, or in batch editing a check box marking the row for deletion.</summary>
Public Class GridClientDeleteColumn
    Inherits GridButtonColumn

    Public Sub New()
        CommandName = RadGrid.DeleteCommandName
        ButtonType = GridButtonColumnType.LinkButton
        Text = "Delete"
    End Sub

    Friend Overrides Sub InitializeCell(cell As TableCell, item As GridDataItem)
        If item.IsInsertItem Then Return
        If item.OwnerTableView.EditMode = GridEditMode.Batch Then
            cell.Controls.Add(New CheckBox With {.ID = "DeleteCheckBox", .ToolTip = Text})
            If ImageUrl > "" Then cell.Controls.Add(New Image With {.ImageUrl = ImageUrl, .AlternateText = Text, .ToolTip = Text})
        Else
            MyBase.InitializeCell(cell, item)
        End If
    End Sub
End Class

Public Class GridColumnCollection
    Inherits Collection(Of GridColumn)

    Private ReadOnly _owner As GridTableView
    Friend Sub New(owner As GridTableView)
        _owner = owner
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As GridColumn)
        item.OwnerTableView = _owner
        MyBase.InsertItem(index, item)
    End Sub

    ''' <summary>The column with the given UniqueName, or Nothing.</summary>
    Public Function FindByUniqueNameSafe(uniqueName As String) As GridColumn
        For Each c As GridColumn In Me
            If String.Equals(c.UniqueName, uniqueName, StringComparison.OrdinalIgnoreCase) Then Return c
        Next
        Return Nothing
    End Function
End Class

' ---- column editors -------------------------------------------------------------------------------

Public MustInherit Class GridColumnEditorBase
    ''' <summary>The input control of the editor (Nothing for template editors).</summary>
    Friend Overridable ReadOnly Property EditorControl As Control
        Get
            Return Nothing
        End Get
    End Property
End Class

''' <summary>An editor that edits in one input control, named by InputID when the editor is made.</summary>
Public MustInherit Class GridInputColumnEditor(Of TInput As {Control, New})
    Inherits GridColumnEditorBase
    Protected ReadOnly Input As New TInput
    Friend WriteOnly Property InputID As String
        Set(value As String)
            Input.ID = value
        End Set
    End Property
    Friend Overrides ReadOnly Property EditorControl As Control
        Get
            Return Input
        End Get
    End Property
End Class

Public Class GridCheckBoxColumnEditor
    Inherits GridInputColumnEditor(Of CheckBox)
    Public ReadOnly Property CheckBoxControl As CheckBox = Input
End Class

Public Class GridTextBoxColumnEditor
    Inherits GridInputColumnEditor(Of TextBox)
    Public ReadOnly Property TextBoxControl As TextBox = Input
End Class

Public Class GridTemplateColumnEditor
    Inherits GridColumnEditorBase
End Class

Public Class GridDropDownListColumnEditor
    Inherits GridInputColumnEditor(Of DropDownList)
    Public ReadOnly Property DropDownListControl As DropDownList = Input
End Class

''' <summary>The editors of an edited item, by column UniqueName.</summary>
Public Class GridEditManager
    Private ReadOnly _item As GridDataItem
    Friend Sub New(item As GridDataItem)
        _item = item
    End Sub

    Public Function GetColumnEditor(columnUniqueName As String) As GridColumnEditorBase
        Dim editor As GridColumnEditorBase = _item.FindEditor(columnUniqueName)
        If editor IsNot Nothing Then Return editor
        ' Items edited through a user control carry no column editors in their cells; the editor is made on request.
        Dim column As GridColumn = _item.OwnerTableView.Columns.FindByUniqueNameSafe(columnUniqueName)
        If column Is Nothing Then Throw New InvalidOperationException("Cannot find a column with UniqueName '" & columnUniqueName & "'")
        editor = column.CreateEditor()
        If editor IsNot Nothing Then _item.RegisterEditor(columnUniqueName, editor)
        Return editor
    End Function
End Class
