' Stand-in for Telerik UI for ASP.NET AJAX's RadAjaxLoadingPanel: a plain container (pages post back in full).
Public Class RadAjaxLoadingPanel
    Inherits System.Web.UI.WebControls.Panel
End Class
