Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Web.Script.Serialization
Imports Telerik.Web.UI

Public Class editor_builder_autoReloader
    Inherits System.Web.UI.Page


#Region "Declaration"

    ''' <summary>
    ''' Controllo per il caricamento dell'immagine del captcha
    ''' </summary>
    ''' <remarks></remarks>
    Protected WithEvents img_reload As Image

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Minutes between captcha reloads. The script multiplies it by 1000*60, so 1 gives a timeout
    ''' of 60000 ms. The comma is replaced by a dot because CStr follows the server culture and
    ''' JavaScript needs a dot decimal.
    ''' </summary>
    Private Const _reloadTimeout As Double = 1


#End Region


#Region "Page Event"

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        LoadJS()
    End Sub

#End Region

#Region "Method - Common"
    ''' <summary>
    ''' Caricamento dello script Javascript
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadJS()
        Dim sb As New StringBuilder()


        '--Chiaro cache
        sb.Append("var cReload=0;")

        sb.Append("function keepAlive() {")
        sb.Append("     cReload++;")
        ' The growing tmp counter makes every URL different, so the browser requests the image
        ' again instead of using its cache.
        sb.AppendFormat("$('#{0}').attr('src', '{1}&tmp='+ cReload);", img_reload.ClientID, String.Format("../../editor/builder/captcha.aspx?w={0}&h={1}", 1, 1))
        'imposto timeout su refresh del img_reload secondo il paramentro self
        sb.AppendFormat("setTimeout(keepAlive, {0}*1000*60);", Replace(CStr(_reloadTimeout), ",", "."))
        sb.Append("}")

        sb.Append("$(document).ready(function(){")
        '--imposto la prima richiesta
        sb.Append(" keepAlive();")
        sb.Append("});")

        ' The generated script uses $, so jQuery must be on the page.
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.js", False)

        HelpersObnorelPublic.Scripts.RegisterBlockHeader(sb.ToString, "")

    End Sub


#End Region

End Class
