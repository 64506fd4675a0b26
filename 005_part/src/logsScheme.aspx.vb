' Copies the "sid" query-string value into a hidden field during page initialization.
Partial Public Class editor_logs_logsScheme
    Inherits System.Web.UI.Page

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        hid_SchemeGUID.Value = Request.QueryString("sid")
    End Sub

End Class
