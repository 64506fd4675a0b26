' Stand-in for Telerik UI for ASP.NET AJAX's RadWindowManager and RadWindow: the manager hands its windows
' to the client part, where GetRadWindowManager().open(url) shows a window as a positioned
' box with an iframe; window.frameElement.radWindow inside the iframe is the window object (close(arg),
' setUrl, set_width/set_height, center, get_contentFrame, BrowserWindow). OnClientBeforeClose is called
' with an argument whose get_argument() returns the value given to close().
Imports System.Collections.ObjectModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class RadWindow
    Inherits WebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub

    ''' <summary>
    ''' Animation, ReloadOnShow, ShowContentDuringLoad, VisibleStatusbar, Skin and
    ''' EnableEmbeddedSkins are stored but never passed to the client by ClientConfig, so they
    ''' change nothing here, while Telerik's RadWindow applies them.
    ''' </summary>
    Public Property Animation As WindowAnimation = WindowAnimation.None
    Public Property Behaviors As WindowBehaviors = WindowBehaviors.Default
    Public Property DestroyOnClose As Boolean
    Public Property EnableEmbeddedSkins As Boolean = True
    Public Property Modal As Boolean
    Public Property OnClientBeforeClose As String = ""
    Public Property ReloadOnShow As Boolean
    Public Property ShowContentDuringLoad As Boolean = True
    Public Property Skin As String = "Default"
    Public Property VisibleOnPageLoad As Boolean
    Public Property VisibleStatusbar As Boolean = True
    Public Property NavigateUrl As String = ""
    Public Property Title As String = ""

    ''' <summary>The settings the client part needs.</summary>
    Friend Function ClientConfig() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"id", ClientID}, {"name", If(ID, "")}, {"modal", Modal}, {"title", Title},
            {"close", (Behaviors And WindowBehaviors.Close) = WindowBehaviors.Close},
            {"reload", (Behaviors And WindowBehaviors.Reload) = WindowBehaviors.Reload},
            {"destroyOnClose", DestroyOnClose},
            {"width", If(Width.IsEmpty OrElse Width.Type <> UnitType.Pixel, 0, CInt(Width.Value))},
            {"height", If(Height.IsEmpty OrElse Height.Type <> UnitType.Pixel, 0, CInt(Height.Value))},
            {"onBeforeClose", OnClientBeforeClose},
            {"url", NavigateUrl}, {"visibleOnPageLoad", VisibleOnPageLoad}}
    End Function

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        ' Drawn on the client.
    End Sub
End Class

Public Class RadWindowCollection
    Inherits Collection(Of RadWindow)

    Private ReadOnly _owner As RadWindowManager
    Friend Sub New(owner As RadWindowManager)
        _owner = owner
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As RadWindow)
        MyBase.InsertItem(index, item)
        _owner.Controls.Add(item)
    End Sub
End Class

Public Class RadWindowManager
    Inherits WebControl

    Private ReadOnly _windows As RadWindowCollection

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
        _windows = New RadWindowCollection(Me)
    End Sub

    Public ReadOnly Property Windows As RadWindowCollection
        Get
            Return _windows
        End Get
    End Property

    Public Property Skin As String = "Default"
    Public Property EnableEmbeddedSkins As Boolean = True

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Dim windows As New List(Of Object)
        For Each w As RadWindow In _windows
            windows.Add(w.ClientConfig())
        Next
        Dim cfg As New Dictionary(Of String, Object) From {{"id", ClientID}, {"windows", windows}}
        Dim script As String = "var __m = TelerikStandIn.windowManager(" & ClientScripts.Js(cfg) & ");"
        For Each w As RadWindow In _windows
            If w.VisibleOnPageLoad AndAlso w.NavigateUrl > "" Then script &= " __m.open(" & ClientScripts.Js(ResolveUrl(w.NavigateUrl)) & ", " & ClientScripts.Js(w.ID) & ");"
        Next
        ClientScripts.RegisterComponent(Me, "(function(){" & script & "})();")
    End Sub

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
        writer.RenderBeginTag(HtmlTextWriterTag.Div)
        writer.RenderEndTag()
    End Sub
End Class
