' Stand-in for Telerik UI for ASP.NET AJAX's RadComboBox and RadDropDownList: a select element with items
' (added or bound from DataSource), the selected item read back on postback, SelectedIndexChanged raised
' when it changed, and an optional postback on change. The client object ($find) offers get_value,
' get_text, findItemByValue and the OnClientSelectedIndexChanging/Changed handlers.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class RadComboBoxItem
    Inherits ControlItem
    Public Sub New()
    End Sub
    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub
End Class

Public Class RadComboBoxItemCollection
    Inherits ControlItemCollection(Of RadComboBoxItem)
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

''' <summary>Common part of the combo box and the drop-down list: the items, kept in the view state, and the one the posted value selects.</summary>
Public MustInherit Class RadListControl(Of T As {ControlItem, New}, TCollection As {ControlItemCollection(Of T), New})
    Inherits RadWebControl

    Private ReadOnly _itemList As New TCollection

    Protected Sub New(tag As HtmlTextWriterTag)
        MyBase.New(tag)
    End Sub

    Public ReadOnly Property Items As TCollection
        Get
            Return _itemList
        End Get
    End Property

    ''' <summary>Index of the selected item; the first item when none was selected (as the browser posts it).</summary>
    Public Property SelectedIndex As Integer
        Get
            Dim i As Integer = _itemList.SelectedIndex
            Return If(i < 0 AndAlso _itemList.Count > 0, 0, i)
        End Get
        Set(value As Integer)
            _itemList.SelectedIndex = value
        End Set
    End Property

    Public ReadOnly Property SelectedItem As T
        Get
            Dim i As Integer = SelectedIndex
            Return If(i >= 0, _itemList(i), Nothing)
        End Get
    End Property

    Public Property SelectedValue As String
        Get
            Dim item As T = SelectedItem
            Return If(item Is Nothing, "", item.Value)
        End Get
        Set(value As String)
            Dim item As T = FindItemByValue(value)
            If item IsNot Nothing Then SelectedIndex = _itemList.IndexOf(item)
        End Set
    End Property

    Public Function FindItemByValue(value As String) As T
        Return _itemList.FirstOrDefault(Function(i) i.Value = value)
    End Function

    Protected Overrides Function SaveViewState() As Object
        Return New Pair(MyBase.SaveViewState(), _itemList.SaveState())
    End Function

    Protected Overrides Sub LoadViewState(savedState As Object)
        Dim p As Pair = TryCast(savedState, Pair)
        If p Is Nothing Then
            MyBase.LoadViewState(savedState)
            Return
        End If
        MyBase.LoadViewState(p.First)
        LoadItems(DirectCast(p.Second, ArrayList))
    End Sub

    ''' <summary>Takes the items of the view state in place of those made before it was loaded.</summary>
    Protected Overridable Sub LoadItems(state As ArrayList)
        _itemList.LoadState(state)
    End Sub

    ''' <summary>Selects the item of the posted value; True when that changed the selection.</summary>
    Protected Overrides Function LoadPostedValue(posted As String) As Boolean
        Dim item As T = FindItemByValue(posted)
        If item Is Nothing OrElse item Is SelectedItem Then Return False
        SelectedIndex = _itemList.IndexOf(item)
        Return True
    End Function
End Class

Public Class RadComboBox
    Inherits RadListControl(Of RadComboBoxItem, RadComboBoxItemCollection)

    Public Event SelectedIndexChanged As EventHandler(Of RadComboBoxSelectedIndexChangedEventArgs)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public Property DataSource As Object
    Public Property DataTextField As String = ""
    Public Property DataValueField As String = ""
    Public Property AutoPostBack As Boolean
    Public Property Label As String = ""
    ''' <summary>
    ''' Filter and AllowCustomText are only stored in this stub. Nothing filters the items or
    ''' accepts typed text, and the posted value must match an item. In Telerik's combo box, Filter
    ''' narrows the list as the user types and AllowCustomText lets typed text through.
    ''' </summary>
    Public Property Filter As RadComboBoxFilter = RadComboBoxFilter.None
    Public Property AllowCustomText As Boolean
    Public Property Skin As String = "Default"
    Public Property OnClientSelectedIndexChanged As String = ""
    Public Property OnClientSelectedIndexChanging As String = ""

    ''' <summary>
    ''' Text is read-only here and is always the selected item's text, or "" when there are no
    ''' items. Telerik's RadComboBox.Text can also be set, and with AllowCustomText it holds
    ''' whatever the user typed.
    ''' </summary>
    Public ReadOnly Property Text As String
        Get
            Dim item As RadComboBoxItem = SelectedItem
            Return If(item Is Nothing, "", item.Text)
        End Get
    End Property

    ''' <summary>Replaces the items with the rows of DataSource (DataTextField/DataValueField).</summary>
    Public Overrides Sub DataBind()
        OnDataBinding(EventArgs.Empty)
        Items.Clear()
        For Each row As Object In DataFields.GetRows(DataSource, "")
            Dim text As String = If(DataTextField > "", DataFields.ToText(DataFields.GetValue(row, DataTextField)), Convert.ToString(row))
            Dim value As String = If(DataValueField > "", DataFields.ToText(DataFields.GetValue(row, DataValueField)), text)
            Items.Add(New RadComboBoxItem(text, value))
        Next
    End Sub

    Public Overrides Sub RaisePostDataChangedEvent()
        RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs(Text, SelectedValue))
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If Page Is Nothing Then Return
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
        For i As Integer = 0 To Items.Count - 1
            WriteOption(writer, Items(i).Value, Items(i).Text, i = selected)
        Next
        writer.RenderEndTag()
    End Sub
End Class

Public Class DropDownListItem
    Inherits ControlItem
    Public Sub New()
    End Sub
    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub
End Class

Public Class DropDownListItemCollection
    Inherits ControlItemCollection(Of DropDownListItem)
End Class

''' <summary>Stand-in for Telerik's RadDropDownList: a select element whose selected value is read back on postback.</summary>
Public Class RadDropDownList
    Inherits RadListControl(Of DropDownListItem, DropDownListItemCollection)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Select)
    End Sub

    ''' <summary>Items made before the view state is loaded (by an edit template, from the data) stay.</summary>
    Protected Overrides Sub LoadItems(state As ArrayList)
        If Items.Count = 0 Then MyBase.LoadItems(state)
    End Sub

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        MyBase.AddAttributesToRender(writer)
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        Dim selected As String = SelectedValue
        For Each item As DropDownListItem In Items
            RadComboBox.WriteOption(writer, item.Value, item.Text, item.Value = selected)
        Next
    End Sub
End Class
