' Declares an ASP.NET Web Forms page class that inherits standard Page behavior.
Imports System.Web.UI

Public Class editor_builder_editor
    Inherits System.Web.UI.Page

    Private Sub AddItem()

    End Sub

End Class
