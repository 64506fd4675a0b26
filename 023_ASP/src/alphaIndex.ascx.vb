' Renders a clickable alphabet filter inside div_alpha: an "all" item, a "0-9" item and one item
' per letter a through z. At Init it reads alphaIndex, sid and desc from the query string, builds
' the list, then registers a jQuery startup script and a CSS block. The script highlights the item
' whose title equals the current alphaIndex and swaps hover classes on the others. A click reloads
' the page with the clicked item's title as alphaIndex, carrying sid and desc forward. Titles, not
' the visible texts, are the values the script matches and sends.
Imports System.Text
Imports System.Web
Imports System.Web.UI.HtmlControls
Imports HelpersObnorelPublic

Public Class editor_builder_alphaIndex
    Inherits System.Web.UI.UserControl

#Region "Declarations"
    Protected WithEvents div_alpha As HtmlGenericControl

    Private _req_selectedIndex As String
    Private _req_sid As String
    Private _req_desc As String

    ''' <summary>
    ''' These class names are shared by the div's class, the CSS rules and the jQuery selectors and
    ''' toggles, so all three must agree.
    ''' </summary>
    Private Const _css_div_alphaindex As String = "alphaindex"
    Private Const _css_div_alphaindex_hout As String = "alphaindex_hout"
    Private Const _css_div_alphaindex_hover As String = "alphaindex_hover"
#End Region

#Region "Page events"
    ''' <summary>
    ''' Query values are read before the builders run, because LoadJS embeds them in the script;
    ''' LoadAlphaIndex uses div_alpha, which must be set by Init.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        _req_selectedIndex = Request.QueryString("alphaIndex")
        _req_sid = Request.QueryString("sid")
        _req_desc = Request.QueryString("desc")

        LoadAlphaIndex()
        LoadJS()
        LoadCss()
    End Sub
#End Region

#Region "Other methods"

    Private Sub LoadJS()
        Dim sbJs As New StringBuilder
        Dim nl As String = Environment.NewLine
        Dim _strSid As New System.Text.StringBuilder

        ' VB compares Nothing as equal to "", so a missing parameter is skipped; sid=5 and desc=x
        ' give "&sid=5&desc=x".
        If _req_sid <> "" Then
            _strSid.AppendFormat("&sid={0}", _req_sid)
        End If

        If _req_desc <> "" Then
            _strSid.AppendFormat("&desc={0}", _req_desc)
        End If


        sbJs.Append(nl & "$(document).ready(function(){")
        ' Lowercased so that ?alphaIndex=B still matches the item titled "b"; encoding keeps the
        ' query value inside the JavaScript string literal.
        sbJs.AppendFormat(nl & "  var alphaIndex='{0}'.toLowerCase();", HttpUtility.JavaScriptStringEncode(_req_selectedIndex))
        sbJs.AppendFormat(nl & "  $('.{0} li')", _css_div_alphaindex)
        sbJs.Append(nl & "        .addClass(function(){")
        ' The current item starts with the hover class and every other item with the hout class.
        sbJs.AppendFormat(nl & "      return ($(this).attr('title')==alphaIndex) ? '{0}' : '{1}';",
                          _css_div_alphaindex_hover, _css_div_alphaindex_hout)
        sbJs.Append(nl & "        })")
        sbJs.AppendFormat(nl & "  .hover(", _css_div_alphaindex, _css_div_alphaindex_hout)
        sbJs.Append(nl & "            function(){")
        ' The selected item keeps its highlight; both hover handlers return early for it.
        sbJs.Append(nl & "                if ($(this).attr('title')==alphaIndex) return;")
        sbJs.AppendFormat(nl & "          $(this).removeClass('{0}');", _css_div_alphaindex_hout)
        sbJs.AppendFormat(nl & "          $(this).addClass('{0}');", _css_div_alphaindex_hover)
        sbJs.Append(nl & "            },")
        sbJs.Append(nl & "            function(){")
        sbJs.Append(nl & "                if ($(this).attr('title')==alphaIndex) return;")
        sbJs.AppendFormat(nl & "          $(this).removeClass('{0}');", _css_div_alphaindex_hover)
        sbJs.AppendFormat(nl & "          $(this).addClass('{0}');", _css_div_alphaindex_hout)
        sbJs.Append(nl & "            }")
        sbJs.Append(nl & "        )")
        sbJs.Append(nl & "        .click(function(){")
        ' Clicking "c" with sid=5 navigates to ?alphaIndex=c&sid=5 on the same page; "all" has an
        ' empty title and sends an empty alphaIndex.
        sbJs.Append(nl & "            alphaIndex = $(this).attr('title');")
        sbJs.AppendFormat(nl & "      window.location.href = '?alphaIndex='+ alphaIndex + '{0}';", HttpUtility.JavaScriptStringEncode(_strSid.ToString()))
        sbJs.Append(nl & "        });")
        sbJs.Append(nl & "});")

        Scripts.RegStartupScript(sbJs.ToString(), "")
    End Sub

    Private Sub LoadCss()
        Dim sbCss As New StringBuilder

        ' Hover and hout only swap background and text colours, so the selected item appears as an
        ' inverted tile.
        sbCss.AppendFormat(".{0} {{", _css_div_alphaindex_hout)
        sbCss.Append("    background-color:lavender;")
        sbCss.Append("    color:slategray;")
        sbCss.Append("}")

        sbCss.AppendFormat(".{0} {{", _css_div_alphaindex_hover)
        sbCss.Append("    background-color:slategray;")
        sbCss.Append("    color:lavender;")
        sbCss.Append("}")

        sbCss.AppendFormat(".{0} ul {{", _css_div_alphaindex)
        sbCss.Append("    margin:0;")
        sbCss.Append("    padding:0;")
        sbCss.Append("}")

        ' text-transform shows the lower-case letter texts as capitals without changing the titles
        ' the script compares.
        sbCss.AppendFormat(".{0} ul li {{", _css_div_alphaindex)
        sbCss.Append("    list-style:none;")
        sbCss.Append("    display: inline-block;")
        sbCss.Append("    float:left;")
        sbCss.Append("    text-align:center;")
        sbCss.Append("    margin:0px 1px;")
        sbCss.Append("    padding:4px 1px;")
        sbCss.Append("    border: solid 1px gray;;")
        sbCss.Append("    -webkit-border-radius: 3px;")
        sbCss.Append("    -moz-border-radius: 3px;")
        sbCss.Append("    border-radius: 3px;")
        sbCss.Append("    width:20px;")
        sbCss.Append("    cursor:pointer;")
        sbCss.Append("    font-size:11px;")
        sbCss.Append("    font-weight:bold;")
        sbCss.Append("    text-decoration:none;")
        sbCss.Append("    text-transform:uppercase;")
        sbCss.Append("}")

        Styles.RegisterStyleBlock(sbCss, "css_alphaindex")
    End Sub

    ''' <summary>
    ''' Produces 28 items in order: all, 0-9, then a to z.
    ''' </summary>
    Private Sub LoadAlphaIndex()
        Dim ulAlpha As New HtmlGenericControl("ul")

        div_alpha.Controls.Add(ulAlpha)
        div_alpha.Attributes.Add("class", _css_div_alphaindex)

        ulAlpha.Controls.Add(AddLi("all", ""))
        ' The "0-9" item sends "0" as its alphaIndex value.
        ulAlpha.Controls.Add(AddLi("0-9", "0"))


        ' Asc("a") to Asc("z") runs from 97 to 122, giving 26 items whose text and title are the
        ' same letter.
        For ch As Integer = Asc("a") To Asc("z")
            ulAlpha.Controls.Add(AddLi(Chr(ch), Chr(ch)))
        Next


    End Sub

    ''' <summary>
    ''' The title attribute carries the value the script compares against alphaIndex and puts into
    ''' the URL.
    ''' </summary>
    Private Function AddLi(ByVal text As String, ByVal alphaIndex As String) As HtmlGenericControl
        Dim liT As New HtmlGenericControl("li")
        liT.InnerHtml = text
        liT.Attributes.Add("title", alphaIndex)
        Return liT
    End Function

#End Region

End Class
