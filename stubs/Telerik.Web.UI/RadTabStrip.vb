' Stand-in for Telerik UI for ASP.NET AJAX's RadTabStrip, RadTab, RadMultiPage and RadPageView: tab links that
' show one page view of the multi page (by the tab's PageViewID, else by position) on the client; the
' selected tab index goes back to the server in a hidden field. Tabs can be declared in markup (<Tabs>).
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' RadTab here has no child Tabs collection, so only one level of tabs can be built, unlike
''' Telerik's RadTab.
''' </summary>
Public Class RadTab
    Inherits ControlItem

    Public Sub New()
    End Sub
    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub

    Public Property PageViewID As String = ""
    ''' <summary>The next tab starts a new row.</summary>
    Public Property IsBreak As Boolean
End Class

Public Class RadTabCollection
    Inherits ControlItemCollection(Of RadTab)
End Class

<ParseChildren(True)>
<PersistChildren(False)>
Public Class RadTabStrip
    Inherits RadWebControl

    ''' <summary>
    ''' Tabs are not saved in view state here, because the collection's SaveState and LoadState are
    ''' never called, so tabs added in code on the first request are gone after a postback;
    ''' Telerik's RadTabStrip keeps them in its view state.
    ''' </summary>
    Private ReadOnly _tabs As New RadTabCollection

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    <PersistenceMode(PersistenceMode.InnerProperty)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Tabs As RadTabCollection
        Get
            Return _tabs
        End Get
    End Property

    Public Property MultiPageID As String = ""
    ''' <summary>
    ''' Orientation is stored but ignored: tabs always render as one horizontal row of list items,
    ''' while Telerik's RadTabStrip lays them out vertically or below the content according to this
    ''' value.
    ''' </summary>
    Public Property Orientation As TabStripOrientation = TabStripOrientation.HorizontalTop
    Public Property OnClientTabSelected As String = ""
    Public Property Skin As String = "Default"

    Public Property SelectedIndex As Integer
        Get
            Return _tabs.SelectedIndex
        End Get
        Set(value As Integer)
            _tabs.SelectedIndex = value
        End Set
    End Property

    Private Function FindMultiPage() As RadMultiPage
        If MultiPageID = "" Then Return Nothing
        Dim c As Control = Nothing
        If NamingContainer IsNot Nothing Then c = NamingContainer.FindControl(MultiPageID)
        If c Is Nothing AndAlso Page IsNot Nothing Then c = Page.FindControl(MultiPageID)
        Return TryCast(c, RadMultiPage)
    End Function

    ''' <summary>The page view each tab shows (by PageViewID, else the page view at the tab's position).</summary>
    Private Function ViewOf(multiPage As RadMultiPage, index As Integer) As RadPageView
        If multiPage Is Nothing Then Return Nothing
        Dim tab As RadTab = _tabs(index)
        If tab.PageViewID > "" Then Return TryCast(multiPage.FindControl(tab.PageViewID), RadPageView)
        If index < multiPage.PageViews.Count Then Return multiPage.PageViews(index)
        Return Nothing
    End Function

    Protected Overrides Function LoadPostedValue(posted As String) As Boolean
        Dim n As Integer
        If Integer.TryParse(posted, n) AndAlso n >= 0 AndAlso n < _tabs.Count Then SelectedIndex = n
        Return False
    End Function

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If Page Is Nothing Then Return
        If SelectedIndex < 0 AndAlso _tabs.Count > 0 Then SelectedIndex = 0
        Dim multiPage As RadMultiPage = FindMultiPage()
        Dim views As New List(Of String)
        For i As Integer = 0 To _tabs.Count - 1
            Dim v As RadPageView = ViewOf(multiPage, i)
            views.Add(If(v Is Nothing, "", v.ClientID))
            If v IsNot Nothing AndAlso i = SelectedIndex Then multiPage.SelectedIndex = multiPage.PageViews.IndexOf(v)
        Next
        Dim cfg As New Dictionary(Of String, Object) From {
            {"id", ClientID}, {"hiddenId", ClientID & "_ClientState"}, {"views", views}, {"onSelected", OnClientTabSelected}}
        ClientScripts.RegisterComponent(Me, "TelerikStandIn.tabStrip(" & ClientScripts.Js(cfg) & ");")
    End Sub

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, ("RadTabStrip RadTabStrip_" & Skin & " " & CssClass).Trim())
        If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString())
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtsUL")
        writer.AddStyleAttribute("list-style", "none")
        writer.AddStyleAttribute(HtmlTextWriterStyle.Margin, "0")
        writer.AddStyleAttribute(HtmlTextWriterStyle.Padding, "0")
        writer.RenderBeginTag(HtmlTextWriterTag.Ul)
        Dim selected As Integer = SelectedIndex
        For i As Integer = 0 To _tabs.Count - 1
            Dim tab As RadTab = _tabs(i)
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtsLI" & If(i = selected, " rtsSelected", ""))
            writer.AddStyleAttribute("display", "inline-block")
            writer.RenderBeginTag(HtmlTextWriterTag.Li)
            writer.AddAttribute(HtmlTextWriterAttribute.Href, "#")
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtsLink")
            writer.AddAttribute("data-value", tab.Value)
            writer.RenderBeginTag(HtmlTextWriterTag.A)
            writer.Write(tab.Text)
            writer.RenderEndTag()
            writer.RenderEndTag()
            If tab.IsBreak Then
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "rtsBreak")
                writer.AddStyleAttribute("display", "block")
                writer.RenderBeginTag(HtmlTextWriterTag.Li)
                writer.RenderEndTag()
            End If
        Next
        writer.RenderEndTag()
        writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_ClientState")
        writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        writer.AddAttribute(HtmlTextWriterAttribute.Value, CStr(selected))
        writer.RenderBeginTag(HtmlTextWriterTag.Input)
        writer.RenderEndTag()
    End Sub
End Class

<ParseChildren(False)>
<PersistChildren(True)>
Public Class RadPageView
    Inherits WebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    Public Property Selected As Boolean
        Get
            Dim mp As RadMultiPage = TryCast(Parent, RadMultiPage)
            Return mp IsNot Nothing AndAlso mp.SelectedIndex >= 0 AndAlso mp.SelectedIndex < mp.PageViews.Count AndAlso mp.PageViews(mp.SelectedIndex) Is Me
        End Get
        Set(value As Boolean)
            Dim mp As RadMultiPage = TryCast(Parent, RadMultiPage)
            If mp Is Nothing Then Return
            If value Then
                mp.SelectedIndex = mp.PageViews.IndexOf(Me)
            ElseIf Selected Then
                mp.SelectedIndex = -1
            End If
        End Set
    End Property

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, ("rmpView " & CssClass).Trim())
        If Not Selected Then writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
    End Sub
End Class

''' <summary>The page views (RadPageView children) of a multi page.</summary>
Public Class RadPageViewCollection
    Implements IEnumerable(Of RadPageView)

    Private ReadOnly _owner As RadMultiPage
    Friend Sub New(owner As RadMultiPage)
        _owner = owner
    End Sub

    Private Function Views() As List(Of RadPageView)
        Return _owner.Controls.OfType(Of RadPageView)().ToList()
    End Function

    Default Public ReadOnly Property Item(index As Integer) As RadPageView
        Get
            Return Views()(index)
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Views().Count
        End Get
    End Property

    Public Function IndexOf(view As RadPageView) As Integer
        Return Views().IndexOf(view)
    End Function

    Public Sub Add(view As RadPageView)
        _owner.Controls.Add(view)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of RadPageView) Implements IEnumerable(Of RadPageView).GetEnumerator
        Return Views().GetEnumerator()
    End Function

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class

<ParseChildren(False)>
<PersistChildren(True)>
Public Class RadMultiPage
    Inherits WebControl

    Private ReadOnly _views As RadPageViewCollection
    Private _selectedIndex As Integer = -1

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
        _views = New RadPageViewCollection(Me)
    End Sub

    Public ReadOnly Property PageViews As RadPageViewCollection
        Get
            Return _views
        End Get
    End Property

    Public Property SelectedIndex As Integer
        Get
            Return _selectedIndex
        End Get
        Set(value As Integer)
            _selectedIndex = value
        End Set
    End Property

    Protected Overrides Function SaveViewState() As Object
        Return New Pair(MyBase.SaveViewState(), _selectedIndex)
    End Function

    Protected Overrides Sub LoadViewState(savedState As Object)
        Dim p As Pair = TryCast(savedState, Pair)
        If p Is Nothing Then
            MyBase.LoadViewState(savedState)
            Return
        End If
        MyBase.LoadViewState(p.First)
        _selectedIndex = CInt(p.Second)
    End Sub

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, ("RadMultiPage " & CssClass).Trim())
        If Not Width.IsEmpty Then writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Width.ToString())
    End Sub
End Class
