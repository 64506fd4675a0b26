Imports System.Drawing

Public Class editor_builder_captcha
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Se il parametro è numerico uso la larghezza mandata in QueryString, altrimenti il default
        Dim captchaWidth As Integer = IIf(IsNumeric(Request.QueryString("w")), Request.QueryString("w"), 64)
        ' Se il parametro è numerico uso l'altezza mandata in QueryString, altrimenti il default
        Dim captchaHeight As Integer = IIf(IsNumeric(Request.QueryString("h")), Request.QueryString("h"), 24)
        ' Genera il codice captcha ed imposta il colore dello sfondo e del testo
        HelpersObnorelPublic.Common.Captcha(Session("SessionLoginCaptcha"), captchaWidth, captchaHeight, 96, ColorTranslator.FromHtml("#ddd"), ColorTranslator.FromHtml("#ddd"), ColorTranslator.FromHtml("#ddd"), Drawing.Color.LightSteelBlue)
    End Sub

End Class
