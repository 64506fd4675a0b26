' Stand-in for Telerik UI for ASP.NET AJAX's RadComboBox and RadDropDownList: a select element with items
' (added or bound from DataSource), the selected item read back on postback, SelectedIndexChanged raised
' when it changed, and an optional postback on change. The client object ($find) offers get_value,
' get_text, findItemByValue and the OnClientSelectedIndexChanging/Changed handlers.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class RadComboBoxItem
    Public Sub New()
    End Sub
    Public Sub New(text As String)
        Me.Text = text
        Me.Value = text
    End Sub
    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub
    Public Property Text As String = ""
    Public Property Value As String = ""
    Public Property Selected As Boolean
    Public Property Enabled As Boolean = True
End Class

Public Class RadComboBoxItemCollection
    Inherits Collection(Of RadComboBoxItem)
End Class

Public Class RadComboBoxSelectedIndexChangedEventArgs
    Inherits EventArgs
    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub
    Public ReadOnly Property Text As String
    Public ReadOnly Property Value As String
End Class

Public Class RadComboBox
    Inherits WebControl
    Implements IPostBackDataHandler

    Private ReadOnly _items As New RadComboBoxItemCollection

    Public Event SelectedIndexChanged As EventHandler(Of RadComboBoxSelectedIndexChangedEventArgs)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public ReadOnly Property Items As RadComboBoxItemCollection
        Get
            Return _items
        End Get
    End Property

    Public Property DataSource As Object
    Public Property DataTextField As String = ""
    Public Property DataValueField As String = ""
    Public Property AutoPostBack As Boolean
    Public Property Label As String = ""
    Public Property Filter As RadComboBoxFilter = RadComboBoxFilter.None
    Public Property AllowCustomText As Boolean
    Public Property Skin As String = "Default"
    Public Property OnClientSelectedIndexChanged As String = ""
    Public Property OnClientSelectedIndexChanging As String = ""

    ''' <summary>Index of the selected item; the first item when none was selected (as the browser posts it).</summary>
    Public Property SelectedIndex As Integer
        Get
            For i As Integer = 0 To _items.Count - 1
                If _items(i).Selected Then Return i
            Next
            Return If(_items.Count > 0, 0, -1)
        End Get
        Set(value As Integer)
            For i As Integer = 0 To _items.Count - 1
                _items(i).Selected = (i = value)
            Next
        End Set
    End Property

    Public ReadOnly Property SelectedItem As RadComboBoxItem
        Get
            Dim i As Integer = SelectedIndex
            Return If(i >= 0, _items(i), Nothing)
        End Get
    End Property

    Public Property SelectedValue As String
        Get
            Dim item As RadComboBoxItem = SelectedItem
            Return If(item Is Nothing, "", item.Value)
        End Get
        Set(value As String)
            Dim item As RadComboBoxItem = FindItemByValue(value)
            If item IsNot Nothing Then SelectedIndex = _items.IndexOf(item)
        End Set
    End Property

    Public ReadOnly Property Text As String
        Get
            Dim item As RadComboBoxItem = SelectedItem
            Return If(item Is Nothing, "", item.Text)
        End Get
    End Property

    Public Function FindItemByValue(value As String) As RadComboBoxItem
        Return _items.FirstOrDefault(Function(i) i.Value = value)
    End Function

    ''' <summary>Replaces the items with the rows of DataSource (DataTextField/DataValueField).</summary>
    Public Overrides Sub DataBind()
        OnDataBinding(EventArgs.Empty)
        _items.Clear()
        For Each row As Object In DataFields.GetRows(DataSource, "")
            Dim text As String = If(DataTextField > "", DataFields.ToText(DataFields.GetValue(row, DataTextField)), Convert.ToString(row))
            Dim value As String = If(DataValueField > "", DataFields.ToText(DataFields.GetValue(row, DataValueField)), text)
            _items.Add(New RadComboBoxItem(text, value))
        Next
    End Sub

    Protected Overrides Function SaveViewState() As Object
        Dim list As New ArrayList
        For Each item As RadComboBoxItem In _items
            list.Add(New Triplet(item.Text, item.Value, item.Selected))
        Next
        Return New Pair(MyBase.SaveViewState(), list)
    End Function

    Protected Overrides Sub LoadViewState(savedState As Object)
        Dim p As Pair = TryCast(savedState, Pair)
        If p Is Nothing Then
            MyBase.LoadViewState(savedState)
            Return
        End If
        MyBase.LoadViewState(p.First)
        _items.Clear()
        For Each t As Triplet In DirectCast(p.Second, ArrayList)
            _items.Add(New RadComboBoxItem(CStr(t.First), CStr(t.Second)) With {.Selected = CBool(t.Third)})
        Next
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim posted As String = postCollection(postDataKey)
        If posted Is Nothing Then Return False
        Dim index As Integer = -1
        For i As Integer = 0 To _items.Count - 1
            If _items(i).Value = posted Then
                index = i
                Exit For
            End If
        Next
        If index < 0 OrElse index = SelectedIndex Then Return False
        SelectedIndex = index
        Return True
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs(Text, SelectedValue))
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If Page Is Nothing Then Return
        Page.RegisterRequiresPostBack(Me)
        Dim cfg As New Dictionary(Of String, Object) From {
            {"id", ClientID}, {"selectId", ClientID & "_Input"}, {"uniqueId", UniqueID}, {"autoPostBack", AutoPostBack},
            {"changing", OnClientSelectedIndexChanging}, {"changed", OnClientSelectedIndexChanged}}
        ClientScripts.RegisterComponent(Me, "TelerikStandIn.combo(" & ClientScripts.Js(cfg) & ");")
    End Sub

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, ("RadComboBox RadComboBox_" & Skin & " " & CssClass).Trim())
        If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString())
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "inline-block")
    End Sub

    Friend Shared Sub WriteOption(writer As HtmlTextWriter, value As String, text As String, selected As Boolean)
        writer.WriteBeginTag("option")
        writer.WriteAttribute("value", value, True)
        If selected Then writer.WriteAttribute("selected", "selected")
        writer.Write(HtmlTextWriter.TagRightChar)
        writer.WriteEncodedText(text)
        writer.WriteEndTag("option")
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        If Label > "" Then
            writer.AddAttribute(HtmlTextWriterAttribute.For, ClientID & "_Input")
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rcbLabel")
            writer.RenderBeginTag(HtmlTextWriterTag.Label)
            writer.WriteEncodedText(Label)
            writer.RenderEndTag()
            writer.Write(" ")
        End If
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_Input")
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "rcbInput")
        If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, "100%")
        If Not IsEnabled Then writer.AddAttribute(HtmlTextWriterAttribute.Disabled, "disabled")
        writer.RenderBeginTag(HtmlTextWriterTag.Select)
        Dim selected As Integer = SelectedIndex
        For i As Integer = 0 To _items.Count - 1
            WriteOption(writer, _items(i).Value, _items(i).Text, i = selected)
        Next
        writer.RenderEndTag()
    End Sub
End Class

Public Class DropDownListItem
    Public Sub New()
    End Sub
    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub
    Public Property Text As String = ""
    Public Property Value As String = ""
    Public Property Selected As Boolean
End Class

Public Class DropDownListItemCollection
    Inherits Collection(Of DropDownListItem)
End Class

''' <summary>Stand-in for Telerik's RadDropDownList: a select element whose selected value is read back on postback.</summary>
Public Class RadDropDownList
    Inherits WebControl
    Implements IPostBackDataHandler

    Private ReadOnly _items As New DropDownListItemCollection

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Select)
    End Sub

    Public ReadOnly Property Items As DropDownListItemCollection
        Get
            Return _items
        End Get
    End Property

    Public Property SelectedValue As String
        Get
            Dim item As DropDownListItem = _items.FirstOrDefault(Function(i) i.Selected)
            If item Is Nothing AndAlso _items.Count > 0 Then item = _items(0)
            Return If(item Is Nothing, "", item.Value)
        End Get
        Set(value As String)
            For Each i As DropDownListItem In _items
                i.Selected = (i.Value = value)
            Next
        End Set
    End Property

    Protected Overrides Function SaveViewState() As Object
        Dim list As New ArrayList
        For Each item As DropDownListItem In _items
            list.Add(New Triplet(item.Text, item.Value, item.Selected))
        Next
        Return New Pair(MyBase.SaveViewState(), list)
    End Function

    Protected Overrides Sub LoadViewState(savedState As Object)
        Dim p As Pair = TryCast(savedState, Pair)
        If p Is Nothing Then
            MyBase.LoadViewState(savedState)
            Return
        End If
        MyBase.LoadViewState(p.First)
        If _items.Count = 0 Then
            For Each t As Triplet In DirectCast(p.Second, ArrayList)
                _items.Add(New DropDownListItem(CStr(t.First), CStr(t.Second)) With {.Selected = CBool(t.Third)})
            Next
        End If
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim posted As String = postCollection(postDataKey)
        If posted Is Nothing OrElse posted = SelectedValue Then Return False
        If _items.Any(Function(i) i.Value = posted) Then SelectedValue = posted
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If Page IsNot Nothing Then Page.RegisterRequiresPostBack(Me)
    End Sub

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        MyBase.AddAttributesToRender(writer)
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        Dim selected As String = SelectedValue
        For Each item As DropDownListItem In _items
            RadComboBox.WriteOption(writer, item.Value, item.Text, item.Value = selected)
        Next
    End Sub
End Class
