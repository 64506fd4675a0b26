' Stand-in for Telerik UI for ASP.NET AJAX's RadAjaxLoadingPanel: a plain container, hidden (pages post back in full).
Imports System.Web.UI

Public Class RadAjaxLoadingPanel
    Inherits System.Web.UI.WebControls.Panel

    Public Property Skin As String = "Default"
    Public Property EnableEmbeddedSkins As Boolean = True

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none")
    End Sub
End Class
