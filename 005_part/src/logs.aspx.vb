Partial Public Class editor_logs_logs
    Inherits System.Web.UI.Page
End Class
