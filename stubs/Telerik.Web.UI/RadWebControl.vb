' Stand-in for Telerik UI for ASP.NET AJAX's RadWebControl and ControlItem, the bases of its controls and of
' their items: a control whose field (named after its UniqueID) is read back on every postback, and items
' with a text, a value and a selection that the control keeps in its view state.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public MustInherit Class RadWebControl
    Inherits WebControl
    Implements IPostBackDataHandler

    Protected Sub New(tag As HtmlTextWriterTag)
        MyBase.New(tag)
    End Sub

    ''' <summary>Takes the value posted for the control; True when the change is to be raised (RaisePostDataChangedEvent).</summary>
    Protected MustOverride Function LoadPostedValue(posted As String) As Boolean

    Public Function LoadPostData(postDataKey As String, postCollection As NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim posted As String = postCollection(postDataKey)
        Return posted IsNot Nothing AndAlso LoadPostedValue(posted)
    End Function

    Public Overridable Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If Page IsNot Nothing Then Page.RegisterRequiresPostBack(Me)
    End Sub
End Class

''' <summary>Base of the items of Telerik's navigation and list controls.</summary>
Public MustInherit Class ControlItem
    Inherits Control
    Public Property Text As String = ""
    Public Property Value As String = ""
    Public Property Selected As Boolean
End Class

''' <summary>The items of a control that selects one of them.</summary>
Public Class ControlItemCollection(Of T As {ControlItem, New})
    Inherits Collection(Of T)

    ''' <summary>Index of the first selected item, or -1; setting it selects that item alone.</summary>
    Friend Property SelectedIndex As Integer
        Get
            For i As Integer = 0 To Count - 1
                If Me(i).Selected Then Return i
            Next
            Return -1
        End Get
        Set(value As Integer)
            For i As Integer = 0 To Count - 1
                Me(i).Selected = (i = value)
            Next
        End Set
    End Property

    ''' <summary>Text, value and selection of each item, for the control's view state.</summary>
    Friend Function SaveState() As ArrayList
        Dim list As New ArrayList
        For Each item As T In Me
            list.Add(New Triplet(item.Text, item.Value, item.Selected))
        Next
        Return list
    End Function

    ''' <summary>Replaces the items with those of SaveState.</summary>
    Friend Sub LoadState(state As ArrayList)
        Clear()
        For Each entry As Triplet In state
            Add(New T With {.Text = CStr(entry.First), .Value = CStr(entry.Second), .Selected = CBool(entry.Third)})
        Next
    End Sub
End Class
