' Stand-in for Telerik UI for ASP.NET AJAX's RadGrid: a data grid bound through NeedDataSource, rendered
' as an HTML table (command row, pager, header, rows, edit forms, group headers, detail tables). Buttons
' and links post back in full; the grid raises ItemCommand and then does the command's own work (edit,
' update, insert, delete, page, sort, expand, batch save), binding again before it renders.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class RadGrid
    Inherits WebControl
    Implements INamingContainer, IPostBackEventHandler

    Public Const InitInsertCommandName As String = "InitInsert"
    Public Const PerformInsertCommandName As String = "PerformInsert"
    Public Const EditCommandName As String = "Edit"
    Public Const UpdateCommandName As String = "Update"
    Public Const CancelCommandName As String = "Cancel"
    Public Const DeleteCommandName As String = "Delete"
    Public Const PageCommandName As String = "Page"
    Public Const SortCommandName As String = "Sort"
    Public Const ExpandCollapseCommandName As String = "ExpandCollapse"
    Public Const RebindGridCommandName As String = "RebindGrid"
    Public Const BatchEditCommandName As String = "BatchEdit"
    Public Const ChangePageSizeCommandName As String = "ChangePageSize"

    Private ReadOnly _master As GridTableView
    Private _editIndexes As New GridIndexCollection
    Private _states As New Hashtable
    Private _rebindRequested As Boolean
    Private _rebindReason As GridRebindReason = GridRebindReason.ExplicitRebind
    Private _bound As Boolean
    Private _preRenderDone As Boolean

    Public Event NeedDataSource As EventHandler(Of GridNeedDataSourceEventArgs)
    Public Event ColumnCreated As EventHandler(Of GridColumnCreatedEventArgs)
    Public Event ItemCreated As EventHandler(Of GridItemEventArgs)
    Public Event ItemDataBound As EventHandler(Of GridItemEventArgs)
    Public Event ItemCommand As EventHandler(Of GridCommandEventArgs)
    Public Event PageIndexChanged As EventHandler(Of GridPageChangedEventArgs)
    Public Event PageSizeChanged As EventHandler(Of GridPageSizeChangedEventArgs)
    Public Event DetailTableDataBind As EventHandler(Of GridDetailTableDataBindEventArgs)
    Public Event BatchEditCommand As EventHandler(Of GridBatchEditingEventArgs)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
        _master = New GridTableView(Me) With {.ID = "ctl00"}
    End Sub

#Region "Properties"
    Public ReadOnly Property MasterTableView As GridTableView
        Get
            Return _master
        End Get
    End Property

    Public Property DataSource As Object
    Public Property AllowPaging As Boolean
    Public Property PageSize As Integer = 10
    Public Property AutoGenerateColumns As Boolean
        Get
            Return _master.AutoGenerateColumns
        End Get
        Set(value As Boolean)
            _master.AutoGenerateColumns = value
        End Set
    End Property
    ''' <summary>
    ''' The three AllowAutomatic flags are only stored in this stub. Delete, Update and
    ''' PerformInsert just change the edit state and rebind, so the page must write the changes
    ''' itself in ItemCommand. Telerik's grid with a data source control carries these operations
    ''' out on that source automatically.
    ''' </summary>
    Public Property AllowAutomaticDeletes As Boolean
    Public Property AllowAutomaticInserts As Boolean
    Public Property AllowAutomaticUpdates As Boolean
    Public Property AllowMultiRowSelection As Boolean
    Public Property ShowGroupPanel As Boolean
    Public Property GridLines As GridLines = GridLines.None
    Public Property Skin As String = "Default"
    Public Property EnableEmbeddedSkins As Boolean = True
    Public ReadOnly Property PagerStyle As New GridPagerStyle
    Public ReadOnly Property ClientSettings As New GridClientSettings
    Public ReadOnly Property GroupingSettings As New GridGroupingSettings
    Public ReadOnly Property SelectedItemStyle As New TableItemStyle

    ''' <summary>Hierarchical indexes of the items in edit mode (kept across postbacks).</summary>
    Public ReadOnly Property EditIndexes As GridIndexCollection
        Get
            Return _editIndexes
        End Get
    End Property

    ''' <summary>The data items of all table views (master rows, then the rows of the detail tables).</summary>
    Public ReadOnly Property Items As GridDataItemCollection
        Get
            Dim list As New List(Of GridDataItem)
            CollectItems(_master, list)
            Return New GridDataItemCollection(list)
        End Get
    End Property

    ''' <summary>Rows marked selected (Selected, or the check box of a GridClientSelectColumn ticked).</summary>
    Public ReadOnly Property SelectedItems As GridItemCollection
        Get
            Dim list As New List(Of GridItem)
            For Each item As GridDataItem In Items
                If item.Selected OrElse item.SelectCheckBoxChecked Then list.Add(item)
            Next
            Return New GridItemCollection(list)
        End Get
    End Property

    Private Sub CollectItems(view As GridTableView, list As List(Of GridDataItem))
        Dim nested As New List(Of GridNestedViewItem)
        For Each item As GridItem In view.AllItems()
            If TypeOf item Is GridDataItem AndAlso Not DirectCast(item, GridDataItem).IsInsertItem Then list.Add(DirectCast(item, GridDataItem))
            If TypeOf item Is GridNestedViewItem Then nested.Add(DirectCast(item, GridNestedViewItem))
        Next
        For Each n As GridNestedViewItem In nested
            For Each v As GridTableView In n.Views
                CollectItems(v, list)
            Next
        Next
    End Sub

    ''' <summary>Per table view state kept in view state (page index, insert row, sorting), by view path.</summary>
    Friend Function StateOf(path As String) As Hashtable
        Dim h As Hashtable = TryCast(_states(path), Hashtable)
        If h Is Nothing Then
            h = New Hashtable
            _states(path) = h
        End If
        Return h
    End Function
#End Region

#Region "Life cycle"
    Protected Overrides Sub OnInit(e As EventArgs)
        If Not Controls.Contains(_master) Then Controls.Add(_master)
        MyBase.OnInit(e)
    End Sub

    Protected Overrides Function SaveViewState() As Object
        Return New Triplet(MyBase.SaveViewState(), New ArrayList(_editIndexes.ToList()), _states)
    End Function

    Protected Overrides Sub LoadViewState(savedState As Object)
        Dim t As Triplet = TryCast(savedState, Triplet)
        If t Is Nothing Then
            MyBase.LoadViewState(savedState)
            Return
        End If
        MyBase.LoadViewState(t.First)
        _editIndexes.Clear()
        If t.Second IsNot Nothing Then
            For Each s As String In DirectCast(t.Second, ArrayList)
                _editIndexes.Add(s)
            Next
        End If
        If t.Third IsNot Nothing Then _states = DirectCast(t.Third, Hashtable)
    End Sub

    Protected Overrides Sub CreateChildControls()
        If Not Controls.Contains(_master) Then Controls.Add(_master)
        _master.EnsureChildControls()
    End Sub

    ''' <summary>Binds again (raising NeedDataSource) before the grid renders; at once when called after PreRender.</summary>
    Public Sub Rebind()
        RequestRebind(GridRebindReason.ExplicitRebind)
    End Sub

    Private Sub RequestRebind(reason As GridRebindReason)
        If Not _rebindRequested Then _rebindReason = reason
        _rebindRequested = True
        If _preRenderDone Then BindNow()
    End Sub

    Private Sub BindNow()
        Dim reason As GridRebindReason = _rebindReason
        If Not _bound AndAlso (Page Is Nothing OrElse Not Page.IsPostBack OrElse Not _master.HasItemLayout) Then reason = GridRebindReason.InitialLoad
        _rebindRequested = False
        RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs(reason, False))
        _master.BindData()
        _bound = True
    End Sub

    ''' <summary>Asks the page for the data without binding (batch edit templates need it when re-created on a postback).</summary>
    Friend Sub FetchDataSource()
        If DataSource Is Nothing Then RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs(GridRebindReason.PostBackEvent, False))
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        EnsureChildControls()
        If _rebindRequested OrElse (Not _bound AndAlso (Page Is Nothing OrElse Not Page.IsPostBack OrElse Not _master.HasItemLayout)) Then BindNow()
        _preRenderDone = True
        If Page IsNot Nothing Then Page.ClientScript.GetPostBackEventReference(Me, "")
        MyBase.OnPreRender(e)
    End Sub

    Friend Function LoadEditFormControl(path As String) As Control
        Dim tc As TemplateControl = If(TemplateControl, DirectCast(Page, TemplateControl))
        Return tc.LoadControl(path)
    End Function

    Friend Sub RaiseColumnCreated(e As GridColumnCreatedEventArgs)
        RaiseEvent ColumnCreated(Me, e)
    End Sub
    Friend Sub RaiseItemCreated(item As GridItem)
        RaiseEvent ItemCreated(Me, New GridItemEventArgs(item))
    End Sub
    Friend Sub RaiseItemDataBound(item As GridItem)
        RaiseEvent ItemDataBound(Me, New GridItemEventArgs(item))
    End Sub
    Friend Sub RaiseDetailTableDataBind(view As GridTableView)
        RaiseEvent DetailTableDataBind(Me, New GridDetailTableDataBindEventArgs(view))
    End Sub
#End Region

#Region "Commands"
    ''' <summary>href of a link that posts back "command|path|argument" to the grid.</summary>
    Friend Function PostBackHref(command As String, path As String, argument As String) As String
        Return Page.ClientScript.GetPostBackClientHyperlink(Me, command & "|" & path & "|" & argument)
    End Function

    ''' <summary>Script that posts back "command|path|argument" to the grid (the argument may be a script expression between ' + and + ').</summary>
    Friend Function PostBackScript(command As String, path As String, argument As String) As String
        Return "__doPostBack('" & UniqueID & "','" & command & "|" & path & "|" & argument & "')"
    End Function

    ''' <summary>"command|path|argument": Page/Sort/ChangePageSize take the table view path; other commands the item path ("2", "0:0_1").</summary>
    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        EnsureChildControls()
        Dim parts As String() = If(eventArgument, "").Split(New Char() {"|"c}, 3)
        Dim command As String = parts(0)
        Dim path As String = If(parts.Length > 1, parts(1), "")
        Dim argument As String = If(parts.Length > 2, parts(2), "")
        Dim item As GridItem
        If command = PageCommandName OrElse command = SortCommandName OrElse command = ChangePageSizeCommandName Then
            Dim view As GridTableView = FindView(path)
            If view Is Nothing Then Return
            item = view.AllItems().FirstOrDefault(Function(i) If(command = SortCommandName, TypeOf i Is GridHeaderItem, TypeOf i Is GridPagerItem))
            If item Is Nothing Then item = view.AllItems().FirstOrDefault()
            If item Is Nothing Then Return
        ElseIf command = ExpandCollapseCommandName Then
            Dim view As GridTableView = FindView(path)
            If view Is Nothing Then Return
            item = FindItem(view, CInt(argument))
        Else
            item = FindItemByPath(path)
        End If
        If item Is Nothing Then Return
        HandleCommand(New GridCommandEventArgs(item, New CommandEventArgs(command, argument)))
    End Sub

    Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
        Dim e As GridCommandEventArgs = TryCast(args, GridCommandEventArgs)
        If e Is Nothing Then Return False
        HandleCommand(e)
        Return True
    End Function

    Private Sub HandleCommand(e As GridCommandEventArgs)
        If String.IsNullOrEmpty(e.CommandName) Then Return
        Dim view As GridTableView = e.Item.OwnerTableView
        If e.CommandName = PageCommandName Then
            Dim pe As New GridPageChangedEventArgs(e.Item, e, NewPageIndex(view, CStr(e.CommandArgument)))
            RaiseEvent ItemCommand(Me, pe)
            If pe.Canceled Then Return
            RaiseEvent PageIndexChanged(Me, pe)
            If pe.Canceled Then Return
            view.CurrentPageIndex = pe.NewPageIndex
            RequestRebind(GridRebindReason.PostBackEvent)
            Return
        End If
        If e.CommandName = ChangePageSizeCommandName Then
            Dim size As Integer
            If Not Integer.TryParse(CStr(e.CommandArgument), size) OrElse size < 1 Then Return
            Dim se As New GridPageSizeChangedEventArgs(e.Item, e, size)
            RaiseEvent ItemCommand(Me, se)
            If se.Canceled Then Return
            RaiseEvent PageSizeChanged(Me, se)
            If se.Canceled Then Return
            view.ChoosePageSize(se.NewPageSize)
            view.CurrentPageIndex = 0
            RequestRebind(GridRebindReason.PostBackEvent)
            Return
        End If
        RaiseEvent ItemCommand(Me, e)
        If e.Canceled Then Return
        Dim path As String = e.Item.ItemIndexHierarchical
        Select Case e.CommandName
            Case InitInsertCommandName
                view.IsItemInserted = True
                RequestRebind(GridRebindReason.PostBackEvent)
            Case PerformInsertCommandName
                view.IsItemInserted = False
                RequestRebind(GridRebindReason.PostBackEvent)
            Case EditCommandName
                If Not _editIndexes.Contains(path) Then _editIndexes.Add(path)
                RequestRebind(GridRebindReason.PostBackEvent)
            Case UpdateCommandName
                _editIndexes.Remove(path)
                RequestRebind(GridRebindReason.PostBackEvent)
            Case CancelCommandName
                If TypeOf e.Item Is GridDataInsertItem Then view.IsItemInserted = False Else _editIndexes.Remove(path)
                RequestRebind(GridRebindReason.PostBackEvent)
            ' A Delete command here only rebinds and removes nothing by itself. Telerik's grid
            ' with AllowAutomaticDeletes and a data source control deletes the row through that
            ' source.
            Case DeleteCommandName
                RequestRebind(GridRebindReason.PostBackEvent)
            Case SortCommandName
                view.ToggleSort(CStr(e.CommandArgument))
                RequestRebind(GridRebindReason.PostBackEvent)
            Case ExpandCollapseCommandName
                e.Item.Expanded = Not e.Item.Expanded
            Case RebindGridCommandName
                view.IsItemInserted = False
                RequestRebind(GridRebindReason.PostBackEvent)
            Case BatchEditCommandName
                Dim commands As New List(Of GridBatchEditingCommand)
                CollectBatchCommands(_master, commands)
                Dim be As New GridBatchEditingEventArgs(commands)
                RaiseEvent BatchEditCommand(Me, be)
                ResetInserts(_master)
                RequestRebind(GridRebindReason.PostBackEvent)
        End Select
    End Sub

    Private Shared Function NewPageIndex(view As GridTableView, argument As String) As Integer
        Dim current As Integer = view.RenderedPageIndex
        Dim last As Integer = Math.Max(view.PageCount - 1, 0)
        Dim n As Integer
        Select Case argument
            Case "First" : n = 0
            Case "Prev" : n = current - 1
            Case "Next" : n = current + 1
            Case "Last" : n = last
            Case Else
                If Not Integer.TryParse(argument, n) Then n = current + 1
                n -= 1
        End Select
        Return Math.Min(Math.Max(n, 0), last)
    End Function

    ''' <summary>The changes of all batch-edited tables: new rows, rows marked for deletion, rows whose editors changed.</summary>
    Private Sub CollectBatchCommands(view As GridTableView, commands As List(Of GridBatchEditingCommand))
        For Each item As GridItem In view.AllItems()
            If view.EditMode = GridEditMode.Batch AndAlso TypeOf item Is GridDataItem Then
                Dim dataItem As GridDataItem = DirectCast(item, GridDataItem)
                If dataItem.IsInsertItem Then
                    Dim values As New Hashtable
                    dataItem.ExtractValues(values)
                    commands.Add(New GridBatchEditingCommand(GridBatchEditingCommandType.Insert, view, values))
                    Continue For
                End If
                Dim original As Hashtable = If(dataItem.OriginalValues, New Hashtable)
                Dim keys As Hashtable = If(view.KeysOf(dataItem.ItemIndex), New Hashtable)
                Dim newValues As New Hashtable(original)
                For Each k As DictionaryEntry In keys
                    If Not newValues.ContainsKey(k.Key) Then newValues(k.Key) = k.Value
                Next
                If dataItem.MarkedForDeletion Then
                    commands.Add(New GridBatchEditingCommand(GridBatchEditingCommandType.Delete, view, newValues))
                    Continue For
                End If
                Dim current As New Hashtable
                dataItem.ExtractValues(current)
                Dim changed As Boolean = False
                For Each k As DictionaryEntry In current
                    If Not DataFields.SameValue(k.Value, original(k.Key)) Then changed = True
                    newValues(k.Key) = k.Value
                Next
                If changed Then commands.Add(New GridBatchEditingCommand(GridBatchEditingCommandType.Update, view, newValues))
            ElseIf TypeOf item Is GridNestedViewItem Then
                For Each v As GridTableView In DirectCast(item, GridNestedViewItem).Views
                    CollectBatchCommands(v, commands)
                Next
            End If
        Next
    End Sub

    Private Sub ResetInserts(view As GridTableView)
        If view.EditMode = GridEditMode.Batch Then view.IsItemInserted = False
        For Each item As GridItem In view.AllItems()
            If TypeOf item Is GridNestedViewItem Then
                For Each v As GridTableView In DirectCast(item, GridNestedViewItem).Views
                    ResetInserts(v)
                Next
            End If
        Next
    End Sub

    ''' <summary>The table view with this path ("" = master; "&lt;item path&gt;:&lt;detail index&gt;").</summary>
    Friend Function FindView(path As String) As GridTableView
        If String.IsNullOrEmpty(path) Then Return _master
        Dim colon As Integer = path.LastIndexOf(":"c)
        If colon < 0 Then Return Nothing
        Dim parent As GridDataItem = TryCast(FindItemByPath(path.Substring(0, colon)), GridDataItem)
        Dim k As Integer
        If parent Is Nothing OrElse Not Integer.TryParse(path.Substring(colon + 1), k) Then Return Nothing
        For Each item As GridItem In parent.OwnerTableView.AllItems()
            Dim n As GridNestedViewItem = TryCast(item, GridNestedViewItem)
            If n IsNot Nothing AndAlso n.ParentItem Is parent AndAlso k < n.Views.Count Then Return n.Views(k)
        Next
        Return Nothing
    End Function

    ''' <summary>The data item with this hierarchical index ("2", "0:0_1"; "-1" is the insert row).</summary>
    Friend Function FindItemByPath(path As String) As GridItem
        If String.IsNullOrEmpty(path) Then Return Nothing
        Dim underscore As Integer = path.LastIndexOf("_"c)
        Dim view As GridTableView
        Dim index As Integer
        If underscore < 0 Then
            view = _master
            If Not Integer.TryParse(path, index) Then Return Nothing
        Else
            view = FindView(path.Substring(0, underscore))
            If view Is Nothing OrElse Not Integer.TryParse(path.Substring(underscore + 1), index) Then Return Nothing
        End If
        Return FindItem(view, index)
    End Function

    Private Shared Function FindItem(view As GridTableView, index As Integer) As GridItem
        For Each item As GridItem In view.AllItems()
            If TypeOf item Is GridDataItem AndAlso item.ItemIndex = index Then Return item
        Next
        Return Nothing
    End Function
#End Region

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, ("RadGrid RadGrid_" & Skin & " " & CssClass).Trim())
        If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString())
        If Not Height.IsEmpty Then
            writer.AddStyleAttribute(HtmlTextWriterStyle.Height, Height.ToString())
            writer.AddStyleAttribute(HtmlTextWriterStyle.Overflow, "auto")
        End If
        For Each key As String In Style.Keys
            writer.AddStyleAttribute(key, Style(key))
        Next
    End Sub
End Class
