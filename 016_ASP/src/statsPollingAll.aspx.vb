Partial Public Class editor_stats_statsPollingAll
    Inherits System.Web.UI.Page

End Class
