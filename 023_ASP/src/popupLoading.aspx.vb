' During Init, sets the loading image's URL from a constant, before the page renders.
Partial Public Class editor_builder_popupLoading
    Inherits System.Web.UI.Page

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        img_loading.ImageUrl = Consts.URLs.Images.Others.loading48
    End Sub

End Class
