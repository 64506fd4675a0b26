''' <summary>The site root page (~/index.aspx): an empty form, as its markup and generated class hold.</summary>
Public Class index
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
