Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HelpersObnorelTelerik

    ''' <summary>
    ''' The maker's grid helpers: a page describes its columns as a list of GridColumn; RenderTableView
    ''' creates the grid columns from it, RenderColumnCreated applies the display settings again when the
    ''' grid creates its columns, RenderCommandRow fills the command row, and the button helpers show the
    ''' state of a row on its buttons.
    ''' </summary>
    Public Class RadGrid

        ''' <summary>Folder of the button images (ends with a slash); the image names below are in it.</summary>
        Public Shared Property ImgFolder As String = ""
        Public Shared Property ImgURLEdit As String = ""
        Public Shared Property ImgURLUpdate As String = ""
        Public Shared Property ImgURLCancel As String = ""

        Friend Enum ColumnKind
            Bound
            CheckBox
            EditCommand
            Button
            DropDown
            Template
            ClientDelete
        End Enum

        ''' <summary>A column of a grid as a page describes it; the constructor used decides the kind of column.</summary>
        Public Class GridColumn
            Friend ReadOnly Kind As ColumnKind
            Friend ReadOnly Name As String
            Friend ReadOnly Visible As Boolean
            Friend ReadOnly HeaderText As String = ""
            Friend ReadOnly Width As Integer
            Friend ReadOnly HeaderAlign As HorizontalAlign = HorizontalAlign.NotSet
            Friend ReadOnly ItemAlign As HorizontalAlign = HorizontalAlign.NotSet
            Friend ReadOnly ButtonType As Telerik.Web.UI.GridButtonColumnType = Telerik.Web.UI.GridButtonColumnType.ImageButton
            Friend ReadOnly Text As String = ""
            Friend ReadOnly ConfirmText As String = ""
            Friend ReadOnly Image As String = ""
            Friend ReadOnly ListDataMember As String = ""
            Friend ReadOnly ListValueField As String = ""
            Friend ReadOnly ListTextField As String = ""
            Friend ReadOnly ItemTemplate As ITemplate
            Friend ReadOnly EditItemTemplate As ITemplate

            ''' <summary>A text column of the field name (edited with a text box).</summary>
            Public Sub New(name As String, visible As Boolean, headerText As String, width As Integer, headerAlign As HorizontalAlign, itemAlign As HorizontalAlign)
                Me.New(ColumnKind.Bound, name, visible, headerText, width)
                Me.HeaderAlign = headerAlign
                Me.ItemAlign = itemAlign
            End Sub

            ''' <summary>A check box column of the (boolean) field name.</summary>
            Public Sub New(name As String, visible As Boolean, headerText As String, width As Integer)
                Me.New(ColumnKind.CheckBox, name, visible, headerText, width)
                Me.ItemAlign = HorizontalAlign.Center
            End Sub

            ''' <summary>The edit column: Edit button, Update/Cancel while editing (images ImgURLEdit/ImgURLUpdate/ImgURLCancel).</summary>
            Public Sub New(name As String, visible As Boolean, width As Integer, buttonType As Telerik.Web.UI.GridButtonColumnType, text As String)
                Me.New(ColumnKind.EditCommand, name, visible, "", width)
                Me.ButtonType = buttonType
                Me.Text = text
            End Sub

            ''' <summary>A button raising the command "name" (image in ImgFolder; confirmation asked when confirmText is given).</summary>
            Public Sub New(name As String, visible As Boolean, headerText As String, width As Integer, buttonType As Telerik.Web.UI.GridButtonColumnType, text As String, confirmText As String, imageName As String)
                Me.New(ColumnKind.Button, name, visible, headerText, width)
                Me.ButtonType = buttonType
                Me.Text = text
                Me.ConfirmText = confirmText
                Me.Image = imageName
            End Sub

            ''' <summary>A drop-down column: shows listTextField of the row of table listDataMember whose listValueField equals the field.</summary>
            Public Sub New(name As String, visible As Boolean, headerText As String, width As Integer, listDataMember As String, listValueField As String, listTextField As String, headerAlign As HorizontalAlign, itemAlign As HorizontalAlign)
                Me.New(ColumnKind.DropDown, name, visible, headerText, width)
                Me.ListDataMember = listDataMember
                Me.ListValueField = listValueField
                Me.ListTextField = listTextField
                Me.HeaderAlign = headerAlign
                Me.ItemAlign = itemAlign
            End Sub

            ''' <summary>A template column (item template; edit template for edited rows).</summary>
            Public Sub New(name As String, visible As Boolean, headerText As String, width As Integer, itemTemplate As ITemplate, editItemTemplate As ITemplate)
                Me.New(ColumnKind.Template, name, visible, headerText, width)
                Me.ItemTemplate = itemTemplate
                Me.EditItemTemplate = editItemTemplate
            End Sub

            ''' <summary>A delete column (in batch editing: marks the row deleted) with the image at imageUrl.</summary>
            Public Sub New(name As String, visible As Boolean, width As Integer, imageUrl As String)
                Me.New(ColumnKind.ClientDelete, name, visible, "", width)
                Me.Image = imageUrl
            End Sub

            Private Sub New(kind As ColumnKind, name As String, visible As Boolean, headerText As String, width As Integer)
                Me.Kind = kind
                Me.Name = name
                Me.Visible = visible
                Me.HeaderText = If(headerText, "")
                Me.Width = width
            End Sub

            Private Shared Function ImageUrl(imageName As String) As String
                If String.IsNullOrEmpty(imageName) Then Return ""
                Return ImgFolder & imageName
            End Function

            ''' <summary>The grid column described.</summary>
            Friend Function CreateColumn() As Telerik.Web.UI.GridColumn
                Dim column As Telerik.Web.UI.GridColumn
                Select Case Kind
                    Case ColumnKind.CheckBox
                        column = New Telerik.Web.UI.GridCheckBoxColumn With {.DataField = Name}
                    Case ColumnKind.EditCommand
                        column = New Telerik.Web.UI.GridEditCommandColumn With {
                            .ButtonType = ButtonType, .EditText = Text,
                            .EditImageUrl = ImageUrl(ImgURLEdit), .UpdateImageUrl = ImageUrl(ImgURLUpdate),
                            .InsertImageUrl = ImageUrl(ImgURLUpdate), .CancelImageUrl = ImageUrl(ImgURLCancel)}
                    Case ColumnKind.Button
                        column = New Telerik.Web.UI.GridButtonColumn With {
                            .CommandName = Name, .ButtonType = ButtonType, .Text = Text, .ConfirmText = ConfirmText, .ImageUrl = ImageUrl(Image)}
                    Case ColumnKind.DropDown
                        column = New Telerik.Web.UI.GridDropDownColumn With {
                            .DataField = Name, .ListDataMember = ListDataMember, .ListValueField = ListValueField, .ListTextField = ListTextField}
                    Case ColumnKind.Template
                        column = New Telerik.Web.UI.GridTemplateColumn With {.DataField = Name, .ItemTemplate = ItemTemplate, .EditItemTemplate = EditItemTemplate}
                    Case ColumnKind.ClientDelete
                        column = New Telerik.Web.UI.GridClientDeleteColumn With {.ButtonType = Telerik.Web.UI.GridButtonColumnType.ImageButton, .ImageUrl = Image}
                    Case Else
                        column = New Telerik.Web.UI.GridBoundColumn With {.DataField = Name}
                End Select
                column.UniqueName = Name
                ApplyTo(column, True)
                Return column
            End Function

            ''' <summary>Visibility, header text, alignment and (when setWidth) width of the column.</summary>
            Friend Sub ApplyTo(column As Telerik.Web.UI.GridColumn, setWidth As Boolean)
                column.Visible = Visible
                column.HeaderText = HeaderText
                column.HeaderStyle.HorizontalAlign = HeaderAlign
                column.ItemStyle.HorizontalAlign = ItemAlign
                If setWidth AndAlso Width > 0 Then
                    column.HeaderStyle.Width = Unit.Pixel(Width)
                    column.ItemStyle.Width = Unit.Pixel(Width)
                End If
            End Sub
        End Class

        ''' <summary>General settings of a grid: skin, size (0 = not set), columns only as described (no auto-generated ones).</summary>
        Public Shared Sub SetGeneralSettings(grid As Telerik.Web.UI.RadGrid, enableEmbeddedSkins As Boolean, skin As String, width As Integer, height As Integer)
            With grid
                .EnableEmbeddedSkins = enableEmbeddedSkins
                .Skin = skin
                .AutoGenerateColumns = False
                .GridLines = GridLines.None
                If width > 0 Then .Width = Unit.Pixel(width)
                If height > 0 Then .Height = Unit.Pixel(height)
                .MasterTableView.AutoGenerateColumns = False
                .MasterTableView.Width = Unit.Percentage(100)
            End With
        End Sub

        ''' <summary>Adds the described columns, in list order, to a table view.</summary>
        Public Shared Sub RenderTableView(tableView As Object, gridColumns As IEnumerable)
            Dim view As Telerik.Web.UI.GridTableView = DirectCast(tableView, Telerik.Web.UI.GridTableView)
            view.AutoGenerateColumns = False
            For Each c As GridColumn In gridColumns
                view.Columns.Add(c.CreateColumn())
            Next
        End Sub

        ''' <summary>Applies the description again to the table view's columns (in ColumnCreated): visibility, header, alignment, width.</summary>
        Public Shared Sub RenderColumnCreated(gridColumns As IEnumerable, columns As Object, Optional setWidths As Boolean = True)
            Dim collection As Telerik.Web.UI.GridColumnCollection = DirectCast(columns, Telerik.Web.UI.GridColumnCollection)
            For Each c As GridColumn In gridColumns
                Dim column As Telerik.Web.UI.GridColumn = collection.FindByUniqueNameSafe(c.Name)
                If column IsNot Nothing Then c.ApplyTo(column, setWidths)
            Next
        End Sub

        ''' <summary>The command row with an "add" button (InitInsert, or the script href when given) and its text.</summary>
        Public Shared Sub RenderCommandRow(commandItem As Object, addNewText As String, href As String, imageName As String)
            RenderCommandRow(commandItem, True, addNewText, imageName, href, Nothing)
        End Sub

        ''' <summary>
        ''' The command row: when showAddButton, an add button with image ImgFolder+imageName and text; it starts an insert
        ''' (InitInsert) or, when clientScript is given, runs that script. extraControl is added after it.
        ''' </summary>
        Public Shared Sub RenderCommandRow(commandItem As Object, showAddButton As Boolean, addNewText As String, imageName As String, clientScript As String, extraControl As Control)
            Dim item As Telerik.Web.UI.GridCommandItem = DirectCast(commandItem, Telerik.Web.UI.GridCommandItem)
            Dim cell As TableCell = item.Cells(0)
            cell.Controls.Clear()
            If showAddButton Then
                Dim imageUrl As String = If(String.IsNullOrEmpty(imageName), "", ImgFolder & imageName)
                If String.IsNullOrEmpty(clientScript) Then
                    If imageUrl > "" Then
                        cell.Controls.Add(New ImageButton With {.CommandName = Telerik.Web.UI.RadGrid.InitInsertCommandName, .ImageUrl = imageUrl,
                            .AlternateText = addNewText, .ToolTip = addNewText, .CausesValidation = False, .CssClass = "rgAdd"})
                    End If
                    cell.Controls.Add(New LinkButton With {.CommandName = Telerik.Web.UI.RadGrid.InitInsertCommandName, .Text = addNewText,
                        .CausesValidation = False, .CssClass = "rgAddText"})
                Else
                    Dim link As New HyperLink With {.NavigateUrl = "#", .CssClass = "rgAddText"}
                    link.Attributes("onclick") = clientScript & "; return false;"
                    If imageUrl > "" Then link.Controls.Add(New Image With {.ImageUrl = imageUrl, .AlternateText = addNewText, .ToolTip = addNewText, .CssClass = "rgAdd"})
                    link.Controls.Add(New LiteralControl(" " & HttpUtility.HtmlEncode(addNewText)))
                    cell.Controls.Add(link)
                End If
            End If
            If extraControl IsNot Nothing Then
                cell.Controls.Add(New LiteralControl(" "))
                cell.Controls.Add(extraControl)
            End If
        End Sub

        ''' <summary>The data key value of the grid item (or of the grid item a control is in); "" when there is none.</summary>
        Public Shared Function GetKeyValue(item As Object, keyName As String) As Object
            Dim gridItem As Telerik.Web.UI.GridItem = FindGridItem(TryCast(item, Control))
            If gridItem Is Nothing OrElse gridItem.ItemIndex < 0 Then Return ""
            Dim keys As Telerik.Web.UI.GridDataKeyArray = gridItem.OwnerTableView.DataKeyValues
            If gridItem.ItemIndex >= keys.Count Then Return ""
            Dim value As Object = keys(gridItem.ItemIndex)(keyName)
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            Return value
        End Function

        Private Shared Function FindGridItem(c As Control) As Telerik.Web.UI.GridItem
            While c IsNot Nothing
                If TypeOf c Is Telerik.Web.UI.GridItem Then Return DirectCast(c, Telerik.Web.UI.GridItem)
                c = c.Parent
            End While
            Return Nothing
        End Function

        Private Shared Function FindImageButton(cell As TableCell) As ImageButton
            For Each c As Control In cell.Controls
                If TypeOf c Is ImageButton Then Return DirectCast(c, ImageButton)
            Next
            Return Nothing
        End Function

        Private Shared Function IsTrue(value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return False
            If TypeOf value Is Boolean Then Return DirectCast(value, Boolean)
            Dim s As String = Convert.ToString(value).Trim()
            Dim b As Boolean
            If Boolean.TryParse(s, b) Then Return b
            Dim d As Double
            Return Double.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) AndAlso d <> 0
        End Function

        ''' <summary>
        ''' The button of column columnName shows whether the row's key keyName is set: image String.Format(imageFormat, "true"/"false"),
        ''' tooltip the action the click does (textSetActive when off, textSetInactive when on).
        ''' </summary>
        Public Shared Sub SetActivateButton(item As Telerik.Web.UI.GridDataItem, columnName As String, keyName As String, imageFormat As String, textSetActive As String, textSetInactive As String, ajaxManager As Telerik.Web.UI.RadAjaxManager, loadingPanel As Telerik.Web.UI.RadAjaxLoadingPanel)
            Dim button As ImageButton = FindImageButton(item(columnName))
            If button Is Nothing Then Return
            Dim active As Boolean = IsTrue(GetKeyValue(item, keyName))
            button.ImageUrl = String.Format(imageFormat, active.ToString().ToLowerInvariant())
            button.ToolTip = If(active, textSetInactive, textSetActive)
            button.AlternateText = button.ToolTip
            If ajaxManager IsNot Nothing Then ajaxManager.AjaxSettings.AddAjaxSetting(button, item.OwnerTableView.OwnerGrid, loadingPanel)
        End Sub

        ''' <summary>
        ''' The button of column columnName shows whether the row's key keyName equals onValue: imageOn/imageOff; tooltip the action the click
        ''' does (textOff when on, textOn when off).
        ''' </summary>
        Public Shared Sub SetTwoStatesButton(item As Telerik.Web.UI.GridDataItem, columnName As String, keyName As String, onValue As Object, imageOn As String, imageOff As String, textOn As String, textOff As String, ajaxManager As Telerik.Web.UI.RadAjaxManager, loadingPanel As Telerik.Web.UI.RadAjaxLoadingPanel)
            Dim button As ImageButton = FindImageButton(item(columnName))
            If button Is Nothing Then Return
            Dim isOn As Boolean = SameValue(GetKeyValue(item, keyName), onValue)
            button.ImageUrl = If(isOn, imageOn, imageOff)
            button.ToolTip = If(isOn, textOff, textOn)
            button.AlternateText = button.ToolTip
            If ajaxManager IsNot Nothing Then ajaxManager.AjaxSettings.AddAjaxSetting(button, item.OwnerTableView.OwnerGrid, loadingPanel)
        End Sub

        ''' <summary>Compares a stored value with a state (enum values by their number).</summary>
        Private Shared Function SameValue(value As Object, state As Object) As Boolean
            If TypeOf state Is [Enum] Then state = Convert.ToInt64(state)
            Dim a As String = Convert.ToString(value).Trim()
            Dim b As String = Convert.ToString(state).Trim()
            Dim x, y As Double
            If Double.TryParse(a, x) AndAlso Double.TryParse(b, y) Then Return x = y
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

    End Class

End Namespace
