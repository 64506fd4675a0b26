' The maker's general helper library (HelpersObnorelPublic): the message box and the loading box of the
' editor's pages (jQuery UI dialogs; a page without jQuery UI gets a plain alert).
Imports System.Text.RegularExpressions
Imports System.Web.UI

Namespace HelpersObnorelPublic

    Public Module Notification

        Friend Const DialogBoxID As String = "obn_dialogBox"
        Friend Const LoadingBoxID As String = "obn_loadingBox"

        ''' <summary>Seconds after which a dialog box closes by itself (0 = it stays open).</summary>
        Public Enum DialogBoxType
            None = 0
            Success = 3
        End Enum

        Public Class DialogBox

            ''' <summary>Seconds after which the box closes by itself (0 = it stays open).</summary>
            Public Enum MessageStatus
                Warning = 0
                Success = 3
            End Enum

            ''' <summary>Seconds after which the box closes by itself (0 = it stays open).</summary>
            Public Enum Notification
                Exclamation = 0
                Info = 3
            End Enum

            ''' <summary>Adds the (hidden) element of the message box to the page's form.</summary>
            Public Shared Sub InitDialogBox()
                AddHiddenDiv(DialogBoxID, "")
            End Sub

            ''' <summary>
            ''' Shows the message (HTML) in a dialog when the page has loaded: green for a success, red
            ''' otherwise. With <paramref name="closeAfterSeconds"/> above 0 it closes by itself.
            ''' </summary>
            Public Shared Sub ShowDialogBox(message As String, success As Boolean, closeAfterSeconds As Integer)
                Dim plain As String = Regex.Replace(Regex.Replace(If(message, ""), "<br\s*/?>", vbLf, RegexOptions.IgnoreCase), "<[^>]*>", "")
                Dim js As New Text.StringBuilder
                js.Append("(function(){")
                js.AppendFormat("var msg='{0}', seconds={1};", HttpUtility.JavaScriptStringEncode(If(message, "")), Math.Max(closeAfterSeconds, 0))
                js.AppendFormat("if (!(window.jQuery && jQuery.fn.dialog)) {{ alert('{0}'); return; }}", HttpUtility.JavaScriptStringEncode(HttpUtility.HtmlDecode(plain)))
                js.Append("jQuery(function($){")
                js.AppendFormat("var box=$('#{0}'); if (box.length==0) box=$('<div id=""{0}""></div>').appendTo('body');", DialogBoxID)
                js.AppendFormat("box.html(msg).css('color','{0}').dialog({{ modal:true, width:400, buttons:{{ 'OK': function(){{ $(this).dialog('close'); }} }} }});",
                                If(success, "green", "#c00000"))
                js.Append("if (seconds>0) setTimeout(function(){ if (box.dialog('isOpen')) box.dialog('close'); }, seconds*1000);")
                js.Append("});")
                js.Append("})();")
                Scripts.RegStartupScript(js.ToString, "")
            End Sub

        End Class

        Public Class LoadingBox

            ''' <summary>Adds the (hidden) element of the loading box to the page's form.</summary>
            Public Shared Sub InitLoadingBox()
                AddHiddenDiv(LoadingBoxID, "Loading...")
            End Sub

        End Class

        Private Sub AddHiddenDiv(id As String, text As String)
            Dim page As Page = Scripts.CurrentPage()
            If page Is Nothing OrElse page.Form Is Nothing OrElse Not Scripts.FirstTime("div:" & id) Then Exit Sub
            page.Form.Controls.Add(New LiteralControl(String.Format("<div id=""{0}"" style=""display:none"">{1}</div>", id, text)))
        End Sub

    End Module

End Namespace
