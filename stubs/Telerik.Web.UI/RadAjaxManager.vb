' Stand-in for Telerik UI for ASP.NET AJAX's RadAjaxManager: no AJAX here, the page posts back in full.
' $find(id).ajaxRequest(argument) posts back to the manager, which raises AjaxRequest with the argument;
' ResponseScripts run when the page has loaded. Ajax settings and client events are kept as values only.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class AjaxRequestEventArgs
    Inherits EventArgs
    Public Sub New(argument As String)
        Me.Argument = argument
    End Sub
    Public ReadOnly Property Argument As String
End Class

Public Class AjaxClientEvents
    Public Property OnRequestStart As String = ""
    Public Property OnResponseEnd As String = ""
End Class

''' <summary>Which control updates which (kept; with full postbacks everything is updated).</summary>
Public Class AjaxSetting
    Friend Sub New(ajaxControl As Control, updatedControl As Control, loadingPanel As RadAjaxLoadingPanel)
        Me.AjaxControl = ajaxControl
        Me.UpdatedControl = updatedControl
        Me.LoadingPanel = loadingPanel
    End Sub
    Public ReadOnly Property AjaxControl As Control
    Public ReadOnly Property UpdatedControl As Control
    Public ReadOnly Property LoadingPanel As RadAjaxLoadingPanel
End Class

Public Class AjaxSettingsCollection
    Inherits Collections.ObjectModel.Collection(Of AjaxSetting)

    Public Sub AddAjaxSetting(ajaxifiedControl As Control, updatedControl As Control)
        AddAjaxSetting(ajaxifiedControl, updatedControl, Nothing)
    End Sub

    Public Sub AddAjaxSetting(ajaxifiedControl As Control, updatedControl As Control, loadingPanel As RadAjaxLoadingPanel)
        Add(New AjaxSetting(ajaxifiedControl, updatedControl, loadingPanel))
    End Sub
End Class

Public Class RadAjaxManager
    Inherits WebControl
    Implements IPostBackEventHandler

    Private ReadOnly _settings As New AjaxSettingsCollection
    Private ReadOnly _clientEvents As New AjaxClientEvents
    Private ReadOnly _responseScripts As New List(Of String)

    Public Event AjaxRequest As EventHandler(Of AjaxRequestEventArgs)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Span)
    End Sub

    Public ReadOnly Property AjaxSettings As AjaxSettingsCollection
        Get
            Return _settings
        End Get
    End Property

    Public ReadOnly Property ClientEvents As AjaxClientEvents
        Get
            Return _clientEvents
        End Get
    End Property

    ''' <summary>Scripts run on the client once the page (after this request) has loaded.</summary>
    Public ReadOnly Property ResponseScripts As List(Of String)
        Get
            Return _responseScripts
        End Get
    End Property

    Public Property EnableEmbeddedScripts As Boolean = True

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent AjaxRequest(Me, New AjaxRequestEventArgs(eventArgument))
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        ClientScripts.RegisterComponent(Me, "TelerikStandIn.ajaxManager(" & ClientScripts.Js(ClientID) & ", " & ClientScripts.Js(UniqueID) & ");")
    End Sub

    Protected Overrides Sub Render(writer As HtmlTextWriter)
        ' Response scripts added up to now (also by controls rendered before) run after the page has loaded.
        If Page IsNot Nothing Then
            For i As Integer = 0 To _responseScripts.Count - 1
                Page.ClientScript.RegisterStartupScript(GetType(RadAjaxManager), ClientID & "_rs" & i, _responseScripts(i).TrimEnd() & If(_responseScripts(i).TrimEnd().EndsWith(";"), "", ";") & vbLf, True)
            Next
        End If
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
        writer.RenderBeginTag(HtmlTextWriterTag.Span)
        writer.RenderEndTag()
    End Sub
End Class
