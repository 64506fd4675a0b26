' Stand-in for Telerik UI for ASP.NET AJAX: reading fields of the data items the controls are bound to
' (DataRowView, DataRow, dictionaries and plain objects with properties or public fields).
Imports System.Reflection

Friend Module DataFields

    ''' <summary>Value of a field of a data item, or Nothing when the item has no such field.</summary>
    Friend Function GetValue(dataItem As Object, field As String) As Object
        If dataItem Is Nothing OrElse String.IsNullOrEmpty(field) Then Return Nothing
        If TypeOf dataItem Is DataRowView Then
            Dim drv As DataRowView = DirectCast(dataItem, DataRowView)
            If drv.Row.Table.Columns.Contains(field) Then Return drv(field)
            Return Nothing
        End If
        If TypeOf dataItem Is DataRow Then
            Dim dr As DataRow = DirectCast(dataItem, DataRow)
            If dr.Table.Columns.Contains(field) Then Return dr(field)
            Return Nothing
        End If
        If TypeOf dataItem Is IDictionary Then
            Dim d As IDictionary = DirectCast(dataItem, IDictionary)
            If d.Contains(field) Then Return d(field)
            Return Nothing
        End If
        Dim t As Type = dataItem.GetType()
        Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase
        Dim p As PropertyInfo = t.GetProperty(field, flags)
        If p IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 Then Return p.GetValue(dataItem, Nothing)
        Dim f As FieldInfo = t.GetField(field, flags)
        If f IsNot Nothing Then Return f.GetValue(dataItem)
        Return Nothing
    End Function

    ''' <summary>Text of a value as a bound cell shows it; empty for Nothing/DBNull.</summary>
    Friend Function ToText(value As Object) As String
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
        Return Convert.ToString(value)
    End Function

    ''' <summary>The rows of a data source: a DataSet table (by member name), DataTable, DataView, IListSource or any IEnumerable.</summary>
    Friend Function GetRows(source As Object, dataMember As String) As List(Of Object)
        Dim rows As New List(Of Object)
        If source Is Nothing Then Return rows
        Dim view As DataView = ToDataView(source, dataMember)
        If view IsNot Nothing Then
            For Each drv As DataRowView In view
                rows.Add(drv)
            Next
            Return rows
        End If
        If TypeOf source Is ComponentModel.IListSource Then source = DirectCast(source, ComponentModel.IListSource).GetList()
        If TypeOf source Is IEnumerable AndAlso Not TypeOf source Is String Then
            For Each o As Object In DirectCast(source, IEnumerable)
                rows.Add(o)
            Next
        End If
        Return rows
    End Function

    Friend Function ToDataView(source As Object, dataMember As String) As DataView
        If TypeOf source Is DataSet Then
            Dim ds As DataSet = DirectCast(source, DataSet)
            If ds.Tables.Count = 0 Then Return New DataView()
            If Not String.IsNullOrEmpty(dataMember) AndAlso ds.Tables.Contains(dataMember) Then Return New DataView(ds.Tables(dataMember))
            Return New DataView(ds.Tables(0))
        End If
        If TypeOf source Is DataTable Then Return New DataView(DirectCast(source, DataTable))
        If TypeOf source Is DataView Then
            Dim dv As DataView = DirectCast(source, DataView)
            Return New DataView(dv.Table, dv.RowFilter, dv.Sort, dv.RowStateFilter)
        End If
        Return Nothing
    End Function

    ''' <summary>The table named listDataMember of a DataSet source, for list lookups (drop-down columns).</summary>
    Friend Function GetListTable(source As Object, listDataMember As String) As DataTable
        If TypeOf source Is DataSet AndAlso Not String.IsNullOrEmpty(listDataMember) Then
            Dim ds As DataSet = DirectCast(source, DataSet)
            If ds.Tables.Contains(listDataMember) Then Return ds.Tables(listDataMember)
        End If
        Return Nothing
    End Function

    ''' <summary>A data value as kept in view state: DBNull as Nothing, values that cannot be serialized as their text.</summary>
    Friend Function ViewStateValue(value As Object) As Object
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
        If value.GetType().IsSerializable Then Return value
        Return Convert.ToString(value)
    End Function

    ''' <summary>Compares two values the way key and list lookups need it (as text).</summary>
    Friend Function SameValue(a As Object, b As Object) As Boolean
        Return String.Equals(ToText(a), ToText(b), StringComparison.Ordinal)
    End Function

End Module
