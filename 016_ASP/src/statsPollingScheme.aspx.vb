Partial Public Class editor_stats_statsPollingScheme
    Inherits System.Web.UI.Page

End Class
