' Stand-in for Telerik UI for ASP.NET AJAX's GridTableView: one table of a RadGrid (the master table or a
' detail table under a data row). It binds the rows of its data source (a DataSet table named DataMember,
' a DataTable, DataView or list; detail rows filtered by ParentTableRelation), pages, sorts and groups them,
' creates the items, and keeps what it needs to re-create them on a postback (item layout and data keys)
' in view state.
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Binds rows from DataSource and DataMember, keeps a detail table's rows to those matching the
''' parent item, sorts them and cuts out the current page. It then builds a plan of one-letter item
''' codes (command, pager, header, insert, group, data, nested view, no records). The codes, joined
''' by ";", go to ViewState("_d") together with the keys, page count, total and page index, and on a
''' postback CreateChildControls splits that string and CreateItem makes the same items again
''' without data. The page, sort, insert flag and chosen page size live in the owner grid's StateOf
''' hashtable under ViewPath. For a detail table, ViewPath joins the parent item's hierarchical
''' index and the detail table index, so a detail view made again under the same item finds its
''' state. CreateDetailView shares the template's column, relation, group-by and settings
''' collections, so a change to one of them shows in every detail view made from that template.
''' </summary>
Public MustInherit Class GridTableViewBase
    Inherits WebControl
    Implements INamingContainer

    Private ReadOnly _ownerGrid As RadGrid

    Protected Sub New(ownerGrid As RadGrid)
        MyBase.New(HtmlTextWriterTag.Table)
        _ownerGrid = ownerGrid
    End Sub

    Public ReadOnly Property OwnerGrid As RadGrid
        Get
            Return _ownerGrid
        End Get
    End Property
End Class

Public Class GridTableView
    Inherits GridTableViewBase

    Private _columns As GridColumnCollection
    Private _detailTables As New GridTableViewCollection
    Private _relations As New GridRelationFieldsCollection
    Private _groupBy As New GridGroupByExpressionCollection
    Private _pagerStyle As New GridPagerStyle
    Private _editFormSettings As New GridEditFormSettings
    Private _batchSettings As New GridBatchEditingSettings
    Private _allowPaging As Boolean?
    Private _pageSize As Integer?
    Private _dataSource As Object
    Private _parentItem As GridDataItem
    Private _detailIndex As Integer = -1
    Private _keys As ArrayList

    Public Sub New(ownerGrid As RadGrid)
        MyBase.New(ownerGrid)
        _columns = New GridColumnCollection(Me)
    End Sub

#Region "Definition"
    Public Property DataMember As String = ""
    Public Property DataKeyNames As String() = New String() {}
    Public Property CommandItemDisplay As GridCommandItemDisplay = GridCommandItemDisplay.None
    Public Property EditMode As GridEditMode = GridEditMode.EditForms
    Public Property AutoGenerateColumns As Boolean
    Public Property ShowHeader As Boolean = True
    Public Property AllowSorting As Boolean
    Public Property AllowMultiColumnSorting As Boolean
    Public Property AllowCustomPaging As Boolean
    Public Property HierarchyLoadMode As GridChildLoadMode = GridChildLoadMode.ServerOnDemand
    Public Property HierarchyDefaultExpanded As Boolean
    Public Property GroupLoadMode As GridGroupLoadMode = GridGroupLoadMode.Server
    Public Property GroupsDefaultExpanded As Boolean = True
    Public Property EnableColumnsViewState As Boolean = True
    ''' <summary>Total number of records when AllowCustomPaging is on (the data source then holds only the current page).</summary>
    Public Property VirtualItemCount As Integer

    Public ReadOnly Property Columns As GridColumnCollection
        Get
            Return _columns
        End Get
    End Property
    Public ReadOnly Property DetailTables As GridTableViewCollection
        Get
            Return _detailTables
        End Get
    End Property
    Public ReadOnly Property ParentTableRelation As GridRelationFieldsCollection
        Get
            Return _relations
        End Get
    End Property
    Public ReadOnly Property GroupByExpressions As GridGroupByExpressionCollection
        Get
            Return _groupBy
        End Get
    End Property
    Public ReadOnly Property PagerStyle As GridPagerStyle
        Get
            Return _pagerStyle
        End Get
    End Property
    Public ReadOnly Property EditFormSettings As GridEditFormSettings
        Get
            Return _editFormSettings
        End Get
    End Property
    Public ReadOnly Property BatchEditingSettings As GridBatchEditingSettings
        Get
            Return _batchSettings
        End Get
    End Property

    Public Property AllowPaging As Boolean
        Get
            Return If(_allowPaging, OwnerGrid.AllowPaging)
        End Get
        Set(value As Boolean)
            _allowPaging = value
        End Set
    End Property

    Public Property PageSize As Integer
        Get
            Dim chosen As Object = State("PageSize")
            If chosen IsNot Nothing Then Return CInt(chosen)
            Return If(_pageSize, OwnerGrid.PageSize)
        End Get
        Set(value As Integer)
            _pageSize = value
        End Set
    End Property

    Public ReadOnly Property HasDetailTables As Boolean
        Get
            Return _detailTables.Count > 0
        End Get
    End Property

    ''' <summary>The data of this table: set by the page (DetailTableDataBind) or, if not, the grid's DataSource.</summary>
    Public Property DataSource As Object
        Get
            Return If(_dataSource, OwnerGrid.DataSource)
        End Get
        Set(value As Object)
            _dataSource = value
        End Set
    End Property

    ''' <summary>For a detail table: the data item it belongs to.</summary>
    Public ReadOnly Property ParentItem As GridDataItem
        Get
            Return _parentItem
        End Get
    End Property
#End Region

#Region "State"
    Private ReadOnly Property State As Hashtable
        Get
            Return OwnerGrid.StateOf(ViewPath)
        End Get
    End Property

    Public Property CurrentPageIndex As Integer
        Get
            Dim o As Object = State("Page")
            Return If(o Is Nothing, 0, CInt(o))
        End Get
        Set(value As Integer)
            State("Page") = value
        End Set
    End Property

    Public Property IsItemInserted As Boolean
        Get
            Dim o As Object = State("Insert")
            Return o IsNot Nothing AndAlso CBool(o)
        End Get
        Set(value As Boolean)
            State("Insert") = value
        End Set
    End Property

    ''' <summary>The page size chosen in the pager (it outlasts the value the page sets on each request).</summary>
    Friend Sub ChoosePageSize(size As Integer)
        State("PageSize") = size
    End Sub

    ''' <summary>"field" or "field DESC"; empty when not sorted.</summary>
    Friend Property SortExpression As String
        Get
            Return If(CStr(State("Sort")), "")
        End Get
        Set(value As String)
            State("Sort") = value
        End Set
    End Property

    ''' <summary>"" for the master table; "&lt;parent item path&gt;:&lt;detail table index&gt;" for a detail table.</summary>
    Friend ReadOnly Property ViewPath As String
        Get
            If _parentItem Is Nothing Then Return ""
            Return _parentItem.ItemIndexHierarchical & ":" & _detailIndex
        End Get
    End Property

    Friend Function ItemPath(itemIndex As Integer) As String
        Dim p As String = ViewPath
        Return If(p = "", CStr(itemIndex), p & "_" & itemIndex)
    End Function

    Friend ReadOnly Property PageCount As Integer
        Get
            Dim o As Object = ViewState("_pc")
            Return If(o Is Nothing, 1, CInt(o))
        End Get
    End Property

    Friend ReadOnly Property TotalItemCount As Integer
        Get
            Dim o As Object = ViewState("_tc")
            Return If(o Is Nothing, 0, CInt(o))
        End Get
    End Property

    Friend ReadOnly Property RenderedPageIndex As Integer
        Get
            Dim o As Object = ViewState("_pi")
            Return If(o Is Nothing, 0, CInt(o))
        End Get
    End Property

    Friend ReadOnly Property HasItemLayout As Boolean
        Get
            Return ViewState("_d") IsNot Nothing
        End Get
    End Property
#End Region

#Region "Items and keys"
    Public ReadOnly Property DataKeyValues As GridDataKeyArray
        Get
            EnsureChildControls()
            Return New GridDataKeyArray(If(_keys, New ArrayList))
        End Get
    End Property

    Friend Function KeysOf(itemIndex As Integer) As Hashtable
        If _keys Is Nothing OrElse itemIndex < 0 OrElse itemIndex >= _keys.Count Then Return Nothing
        Return DirectCast(_keys(itemIndex), Hashtable)
    End Function

    ''' <summary>The data items of this table (the insert item excluded).</summary>
    Public ReadOnly Property Items As GridDataItemCollection
        Get
            EnsureChildControls()
            Dim list As New List(Of GridDataItem)
            For Each c As Control In Controls
                If TypeOf c Is GridDataItem AndAlso Not DirectCast(c, GridDataItem).IsInsertItem Then list.Add(DirectCast(c, GridDataItem))
            Next
            Return New GridDataItemCollection(list)
        End Get
    End Property

    Friend Function AllItems() As List(Of GridItem)
        EnsureChildControls()
        Dim list As New List(Of GridItem)
        For Each c As Control In Controls
            If TypeOf c Is GridItem Then list.Add(DirectCast(c, GridItem))
        Next
        Return list
    End Function

    Public Function FindItemByKeyValue(keyName As String, keyValue As Object) As GridDataItem
        For Each item As GridDataItem In Items
            Dim keys As Hashtable = KeysOf(item.ItemIndex)
            If keys IsNot Nothing AndAlso DataFields.SameValue(keys(keyName), keyValue) Then Return item
        Next
        Return Nothing
    End Function

    ''' <summary>Puts the values of the editors of an edited item into newValues (key: column field).</summary>
    Public Sub ExtractValuesFromItem(newValues As IDictionary, editedItem As GridEditableItem)
        DirectCast(editedItem, GridDataItem).ExtractValues(newValues)
    End Sub

    ''' <summary>Binds the grid again (NeedDataSource) before it renders.</summary>
    Public Sub Rebind()
        OwnerGrid.Rebind()
    End Sub

    Friend Function EditCommandColumn() As GridEditCommandColumn
        For Each c As GridColumn In _columns
            If TypeOf c Is GridEditCommandColumn Then Return DirectCast(c, GridEditCommandColumn)
        Next
        Return Nothing
    End Function

    Friend Function EffectivePagerStyle() As GridPagerStyle
        If _pagerStyle.PositionIsSet OrElse _parentItem IsNot Nothing Then Return _pagerStyle
        Return OwnerGrid.PagerStyle
    End Function

    Friend Function RenderedColumnCount() As Integer
        Dim n As Integer = 0
        For Each c As GridColumn In _columns
            If c.Visible Then n += 1
        Next
        If HasDetailTables Then n += 1
        Return Math.Max(n, 1)
    End Function

    Friend Function SortDirectionOf(field As String) As String
        Dim parts As String() = SortExpression.Split(" "c)
        If parts(0) = "" OrElse Not String.Equals(parts(0), field, StringComparison.OrdinalIgnoreCase) Then Return ""
        Return If(parts.Length > 1 AndAlso parts(1).ToUpperInvariant() = "DESC", "DESC", "ASC")
    End Function

    ''' <summary>Sort command: none → ascending → descending → none.</summary>
    Friend Sub ToggleSort(field As String)
        ' AllowMultiColumnSorting is never read here: the expression holds one field, and sorting
        ' another field replaces it. In Telerik, multi-column sorting adds each sorted column to
        ' the sort expressions.
        Select Case SortDirectionOf(field)
            Case "" : SortExpression = field
            Case "ASC" : SortExpression = field & " DESC"
            Case Else : SortExpression = ""
        End Select
    End Sub
#End Region

#Region "Detail tables"
    ''' <summary>A detail table under a data item, made from the detail table definition (columns and settings shared).</summary>
    Friend Shared Function CreateDetailView(template As GridTableView, parent As GridDataItem, index As Integer) As GridTableView
        Dim v As New GridTableView(template.OwnerGrid)
        v._parentItem = parent
        v._detailIndex = index
        v._columns = template._columns
        v._detailTables = template._detailTables
        v._relations = template._relations
        v._groupBy = template._groupBy
        v._pagerStyle = template._pagerStyle
        v._editFormSettings = template._editFormSettings
        v._batchSettings = template._batchSettings
        v._allowPaging = template._allowPaging
        v._pageSize = template._pageSize
        v.DataMember = template.DataMember
        v.DataKeyNames = template.DataKeyNames
        v.CommandItemDisplay = template.CommandItemDisplay
        v.EditMode = template.EditMode
        v.AutoGenerateColumns = template.AutoGenerateColumns
        v.ShowHeader = template.ShowHeader
        v.AllowSorting = template.AllowSorting
        v.AllowMultiColumnSorting = template.AllowMultiColumnSorting
        v.HierarchyLoadMode = template.HierarchyLoadMode
        v.HierarchyDefaultExpanded = template.HierarchyDefaultExpanded
        v.Width = template.Width
        v.CssClass = template.CssClass
        Return v
    End Function

    ''' <summary>Rows of a detail table's source whose DetailKeyField values equal the parent item's MasterKeyField values.</summary>
    Private Function FilterByRelation(rows As List(Of Object)) As List(Of Object)
        If _parentItem Is Nothing OrElse _relations.Count = 0 Then Return rows
        Dim parentKeys As Hashtable = _parentItem.OwnerTableView.KeysOf(_parentItem.ItemIndex)
        Dim result As New List(Of Object)
        For Each row As Object In rows
            Dim match As Boolean = True
            For Each rel As GridRelationFields In _relations
                Dim masterValue As Object = Nothing
                If parentKeys IsNot Nothing AndAlso parentKeys.ContainsKey(rel.MasterKeyField) Then
                    masterValue = parentKeys(rel.MasterKeyField)
                Else
                    masterValue = DataFields.GetValue(_parentItem.DataItem, rel.MasterKeyField)
                End If
                If Not DataFields.SameValue(DataFields.GetValue(row, rel.DetailKeyField), masterValue) Then
                    match = False
                    Exit For
                End If
            Next
            If match Then result.Add(row)
        Next
        Return result
    End Function
#End Region

#Region "Creating the items"
    Protected Overrides Sub LoadViewState(savedState As Object)
        MyBase.LoadViewState(savedState)
        ' Items asked for before the view state was there (e.g. during Init) are made again from it.
        If ChildControlsCreated AndAlso Controls.Count = 0 Then ChildControlsCreated = False
    End Sub

    ''' <summary>On a postback: the items of the last rendering, made again from view state (no data).</summary>
    Protected Overrides Sub CreateChildControls()
        Controls.Clear()
        _keys = TryCast(ViewState("_k"), ArrayList)
        Dim layout As String = TryCast(ViewState("_d"), String)
        If layout Is Nothing Then Return
        If EditMode = GridEditMode.Batch AndAlso _parentItem Is Nothing AndAlso NeedsDataForEditTemplates() Then OwnerGrid.FetchDataSource()
        RaiseColumnCreated()
        Dim lastData As GridDataItem = Nothing
        For Each entry As String In layout.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim item As GridItem = CreateItem(entry, lastData)
            If TypeOf item Is GridDataItem Then lastData = DirectCast(item, GridDataItem)
            Controls.Add(item)
            item.InitializeCells()
            If TypeOf item Is GridNestedViewItem Then
                For Each v As GridTableView In DirectCast(item, GridNestedViewItem).Views
                    v.EnsureChildControls()
                Next
            End If
            OwnerGrid.RaiseItemCreated(item)
        Next
    End Sub

    Friend Shadows Sub EnsureChildControls()
        MyBase.EnsureChildControls()
    End Sub

    Private Function NeedsDataForEditTemplates() As Boolean
        For Each c As GridColumn In _columns
            If TypeOf c Is GridTemplateColumn AndAlso DirectCast(c, GridTemplateColumn).EditItemTemplate IsNot Nothing Then Return True
        Next
        Return False
    End Function

    Private Sub RaiseColumnCreated()
        OwnerGrid.RaiseColumnCreated(New GridColumnCreatedEventArgs(New GridRowIndicatorColumn(), Me))
        If HasDetailTables Then OwnerGrid.RaiseColumnCreated(New GridColumnCreatedEventArgs(New GridExpandColumn(), Me))
    End Sub

    Private Function CreateItem(entry As String, lastData As GridDataItem) As GridItem
        Dim kind As Char = entry(0)
        Dim rest As String = entry.Substring(1)
        Select Case kind
            Case "C"c : Return New GridCommandItem(Me, rest = "t")
            Case "P"c : Return New GridPagerItem(Me)
            Case "H"c : Return New GridHeaderItem(Me)
            Case "I"c : Return New GridDataInsertItem(Me)
            Case "G"c : Return New GridGroupHeaderItem(Me)
            Case "N"c : Return New GridNestedViewItem(Me, lastData)
            Case "R"c : Return New GridNoRecordsItem(Me)
            Case Else
                Dim inEdit As Boolean = rest.EndsWith("e")
                Return New GridDataItem(Me, CInt(rest.TrimEnd("e"c)), inEdit)
        End Select
    End Function

    ''' <summary>Binds the rows of the data source: makes the items, raises ItemCreated and ItemDataBound, keeps layout and keys.</summary>
    Friend Sub BindData()
        ClearChildViewState()
        Controls.Clear()
        ChildControlsCreated = True
        _keys = New ArrayList
        RaiseColumnCreated()

        Dim rows As List(Of Object) = FilterByRelation(DataFields.GetRows(DataSource, DataMember))
        rows = SortRows(rows)

        Dim paging As Boolean = AllowPaging
        Dim total As Integer = If(paging AndAlso AllowCustomPaging, VirtualItemCount, rows.Count)
        Dim pageIndex As Integer = 0
        Dim pageCount As Integer = 1
        Dim pageRows As List(Of Object) = rows
        If paging Then
            Dim size As Integer = Math.Max(PageSize, 1)
            pageCount = Math.Max(1, CInt(Math.Ceiling(total / size)))
            pageIndex = Math.Min(Math.Max(CurrentPageIndex, 0), pageCount - 1)
            CurrentPageIndex = pageIndex
            If Not AllowCustomPaging Then pageRows = rows.Skip(pageIndex * size).Take(size).ToList()
        End If

        Dim plan As New List(Of KeyValuePair(Of String, Object))
        Dim pagerPos As GridPagerPosition = EffectivePagerStyle().Position
        If CommandItemDisplay = GridCommandItemDisplay.Top OrElse CommandItemDisplay = GridCommandItemDisplay.TopAndBottom Then plan.Add(New KeyValuePair(Of String, Object)("Ct", Nothing))
        If paging AndAlso (pagerPos = GridPagerPosition.Top OrElse pagerPos = GridPagerPosition.TopAndBottom) Then plan.Add(New KeyValuePair(Of String, Object)("P", Nothing))
        If ShowHeader Then plan.Add(New KeyValuePair(Of String, Object)("H", Nothing))
        If IsItemInserted Then plan.Add(New KeyValuePair(Of String, Object)("I", Nothing))
        Dim lastGroup As String = Nothing
        For i As Integer = 0 To pageRows.Count - 1
            Dim row As Object = pageRows(i)
            If _groupBy.Count > 0 Then
                Dim groupRow As DataRowView = GroupRowOf(row)
                Dim groupKey As String = String.Join(ChrW(1), groupRow.Row.ItemArray.Select(Function(v) DataFields.ToText(v)))
                If lastGroup Is Nothing OrElse groupKey <> lastGroup Then plan.Add(New KeyValuePair(Of String, Object)("G", groupRow))
                lastGroup = groupKey
            End If
            Dim keys As New Hashtable
            For Each keyName As String In DataKeyNames
                keys(keyName) = DataFields.ViewStateValue(DataFields.GetValue(row, keyName))
            Next
            _keys.Add(keys)
            Dim inEdit As Boolean = OwnerGrid.EditIndexes.Contains(ItemPath(i))
            plan.Add(New KeyValuePair(Of String, Object)("D" & i & If(inEdit, "e", ""), row))
            If HasDetailTables Then plan.Add(New KeyValuePair(Of String, Object)("N" & i, Nothing))
        Next
        If pageRows.Count = 0 AndAlso Not IsItemInserted Then plan.Add(New KeyValuePair(Of String, Object)("R", Nothing))
        If paging AndAlso (pagerPos = GridPagerPosition.Bottom OrElse pagerPos = GridPagerPosition.TopAndBottom) Then plan.Add(New KeyValuePair(Of String, Object)("P", Nothing))
        If CommandItemDisplay = GridCommandItemDisplay.Bottom OrElse CommandItemDisplay = GridCommandItemDisplay.TopAndBottom Then plan.Add(New KeyValuePair(Of String, Object)("Cb", Nothing))

        ViewState("_k") = _keys
        ViewState("_pc") = pageCount
        ViewState("_tc") = total
        ViewState("_pi") = pageIndex
        ViewState("_d") = String.Join(";", plan.Select(Function(p) p.Key))

        Dim lastData As GridDataItem = Nothing
        For Each p As KeyValuePair(Of String, Object) In plan
            Dim item As GridItem = CreateItem(p.Key, lastData)
            item.DataItem = p.Value
            If TypeOf item Is GridDataItem Then lastData = DirectCast(item, GridDataItem)
            Controls.Add(item)
            If HierarchyDefaultExpanded AndAlso TypeOf item Is GridDataItem Then item.Expanded = True
            item.InitializeCells()
            If TypeOf item Is GridNestedViewItem Then
                For Each v As GridTableView In DirectCast(item, GridNestedViewItem).Views
                    OwnerGrid.RaiseDetailTableDataBind(v)
                    v.BindData()
                Next
            End If
            OwnerGrid.RaiseItemCreated(item)
            item.BindCells()
            OwnerGrid.RaiseItemDataBound(item)
            If TypeOf item Is GridDataItem Then DirectCast(item, GridDataItem).RecordDroppedEditors()
        Next
    End Sub

    ''' <summary>The group-by values of a row as a one-row DataRowView (select fields, or the group-by fields).</summary>
    Private Function GroupRowOf(row As Object) As DataRowView
        ' Only the first group-by expression is used, here and in SortRows, so there is a single
        ' level of group headers. In Telerik, each further expression adds a nested group level.
        Dim expr As GridGroupByExpression = _groupBy(0)
        Dim fields As IList(Of GridGroupByField) = If(expr.SelectFields.Count > 0, expr.SelectFields, expr.GroupByFields)
        Dim t As New DataTable
        Dim values As New List(Of Object)
        For Each f As GridGroupByField In fields
            Dim name As String = f.FieldName
            Dim n As Integer = 1
            While t.Columns.Contains(name)
                n += 1
                name = f.FieldName & n
            End While
            t.Columns.Add(name, GetType(Object))
            values.Add(DataFields.GetValue(row, f.FieldName))
        Next
        t.Rows.Add(values.ToArray())
        Return t.DefaultView(0)
    End Function

    ''' <summary>Sorts by the group-by fields first, then by the sort expression of the header links.</summary>
    Private Function SortRows(rows As List(Of Object)) As List(Of Object)
        Dim keys As New List(Of KeyValuePair(Of String, Boolean))
        If _groupBy.Count > 0 Then
            For Each f As GridGroupByField In _groupBy(0).GroupByFields
                keys.Add(New KeyValuePair(Of String, Boolean)(f.FieldName, f.SortOrder = GridSortOrder.Descending))
            Next
        End If
        If SortExpression > "" Then
            Dim parts As String() = SortExpression.Split(" "c)
            keys.Add(New KeyValuePair(Of String, Boolean)(parts(0), parts.Length > 1 AndAlso parts(1).ToUpperInvariant() = "DESC"))
        End If
        If keys.Count = 0 Then Return rows
        Dim ordered As IOrderedEnumerable(Of Object) = Nothing
        For Each k As KeyValuePair(Of String, Boolean) In keys
            Dim field As String = k.Key
            Dim selector As Func(Of Object, Object) = Function(r) SortValue(DataFields.GetValue(r, field))
            If ordered Is Nothing Then
                ordered = If(k.Value, rows.OrderByDescending(selector, SortComparer.Instance), rows.OrderBy(selector, SortComparer.Instance))
            Else
                ordered = If(k.Value, ordered.ThenByDescending(selector, SortComparer.Instance), ordered.ThenBy(selector, SortComparer.Instance))
            End If
        Next
        Return ordered.ToList()
    End Function

    Private Shared Function SortValue(v As Object) As Object
        Return If(TypeOf v Is DBNull, Nothing, v)
    End Function

    Private Class SortComparer
        Implements IComparer(Of Object)
        Public Shared ReadOnly Instance As New SortComparer
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer(Of Object).Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            If x.GetType() Is y.GetType() AndAlso TypeOf x Is IComparable Then Return DirectCast(x, IComparable).CompareTo(y)
            Return String.Compare(Convert.ToString(x), Convert.ToString(y), StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class
#End Region

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        If CssClass = "" Then writer.AddAttribute(HtmlTextWriterAttribute.Class, If(_parentItem Is Nothing, "rgMasterTable", "rgDetailTable"))
        writer.AddAttribute(HtmlTextWriterAttribute.Cellspacing, "0")
    End Sub
End Class
