' The maker's general helper library (HelpersObnorelPublic): jQuery requests and jQuery UI dialogs.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace HelpersObnorelPublic

    Public Class jQuery

        ''' <summary>
        ''' A $.ajax call: <paramref name="params"/> is the body of the data object ("name:value, …"); the
        ''' success code sees "data", the error code "xhr", "textStatus" and "errorThrown", the complete code "xhr".
        ''' </summary>
        Public Shared Function jQueryAjax(url As String, type As Scripts.Ajax.reqType, params As String, onSuccess As String,
                                          onError As String, onComplete As String) As String
            Dim js As New Text.StringBuilder
            js.Append("$.ajax({")
            js.AppendFormat("type: '{0}', ", If(type = Scripts.Ajax.reqType.post, "POST", "GET"))
            js.AppendFormat("url: '{0}', ", HttpUtility.JavaScriptStringEncode(url))
            js.AppendFormat("data: {{ {0} }}, ", params)
            js.AppendFormat("success: function(data, textStatus, xhr) {{ {0} }}", onSuccess)
            If Not String.IsNullOrEmpty(onError) Then js.AppendFormat(", error: function(xhr, textStatus, errorThrown) {{ {0} }}", onError)
            If Not String.IsNullOrEmpty(onComplete) Then js.AppendFormat(", complete: function(xhr, textStatus) {{ {0} }}", onComplete)
            js.Append("});")
            Return js.ToString
        End Function

    End Class

    Public Class jQueryUI

        ''' <summary>
        ''' Makes the element a jQuery UI dialog that opens on $('#id').dialog('open'); it is moved into the
        ''' form so that its buttons post back. A width of 0 lets the dialog size itself.
        ''' </summary>
        Public Shared Sub RegisterDialogControl(elementClientID As String, formClientID As String, title As String, width As Integer, dialogClass As String)
            Dim js As New Text.StringBuilder
            js.Append("$(function(){")
            js.AppendFormat("$('#{0}').dialog({{ autoOpen: false, modal: true, title: '{1}', width: {2}, dialogClass: '{3}' }})",
                            elementClientID, HttpUtility.JavaScriptStringEncode(title), If(width > 0, CStr(width), "'auto'"), HttpUtility.JavaScriptStringEncode(dialogClass))
            js.AppendFormat(".parent().appendTo($('#{0}'));", formClientID)
            js.Append("});")
            Scripts.RegStartupScript(js.ToString, "obn_dialog_" & elementClientID)
        End Sub

        ''' <summary>
        ''' Asks for confirmation when the control is clicked. On OK: with <paramref name="postBack"/> the
        ''' click goes on (the control posts back), otherwise the browser goes to <paramref name="url"/>.
        ''' </summary>
        Public Shared Sub RegisterDialogConfirm(ctrl As WebControl, message As String, okText As String, cancelText As String,
                                                postBack As Boolean, title As String, url As String, modal As Boolean)
            Dim onOk As String
            If postBack Then
                onOk = "$(btn).data('obnConfirmed', true); btn.click();"
            ElseIf url <> "" Then
                onOk = String.Format("window.location.href = '{0}';", HttpUtility.JavaScriptStringEncode(url))
            Else
                onOk = ""
            End If
            Dim js As New Text.StringBuilder
            js.Append("$(function(){")
            js.AppendFormat("$('#{0}').click(function(e){{", ctrl.ClientID)
            js.Append("var btn = this;")
            js.Append("if ($(btn).data('obnConfirmed')) { $(btn).data('obnConfirmed', false); return true; }")
            js.Append("e.preventDefault(); e.stopImmediatePropagation();")
            js.Append("var buttons = {};")
            js.AppendFormat("buttons['{0}'] = function(){{ $(this).dialog('close'); {1} }};", HttpUtility.JavaScriptStringEncode(okText), onOk)
            js.AppendFormat("buttons['{0}'] = function(){{ $(this).dialog('close'); }};", HttpUtility.JavaScriptStringEncode(cancelText))
            js.AppendFormat("$('<div></div>').html('{0}').dialog({{ modal: {1}, title: '{2}', width: 400, buttons: buttons, close: function(){{ $(this).dialog('destroy').remove(); }} }});",
                            HttpUtility.JavaScriptStringEncode(message), modal.ToString.ToLower, HttpUtility.JavaScriptStringEncode(title))
            js.Append("return false;")
            js.Append("});")
            js.Append("});")
            Scripts.RegStartupScript(js.ToString, "obn_confirm_" & ctrl.ClientID)
        End Sub

        ''' <summary>Shows the message in a dialog when the page has loaded; its button (and closing it) goes to <paramref name="url"/>.</summary>
        Public Shared Sub RegisterDialogAlert(message As String, buttonText As String, url As String, width As Integer, resizable As Boolean, modal As Boolean)
            Dim go As String = If(url = "", "", String.Format("window.location.href = '{0}';", HttpUtility.JavaScriptStringEncode(url)))
            Dim js As New Text.StringBuilder
            js.Append("$(function(){")
            js.Append("var buttons = {};")
            js.AppendFormat("buttons['{0}'] = function(){{ $(this).dialog('close'); }};", HttpUtility.JavaScriptStringEncode(buttonText))
            js.AppendFormat("$('<div></div>').html('{0}').dialog({{ modal: {1}, resizable: {2}, width: {3}, buttons: buttons, close: function(){{ {4} }} }});",
                            HttpUtility.JavaScriptStringEncode(message), modal.ToString.ToLower, resizable.ToString.ToLower, width, go)
            js.Append("});")
            Scripts.RegStartupScript(js.ToString, "")
        End Sub

    End Class

End Namespace
