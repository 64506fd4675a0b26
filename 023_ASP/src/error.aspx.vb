' Shows an error page: on init it clears the session, then either displays the message carried in
' the query string or emits script that sends the browser elsewhere. A popup makes its opener load
' this page without parameters and then closes, so the opener falls into the redirect-to-login
' branch.
Imports HelpersObnorelPublic
Imports System.Text

Public Class editor_builder_error
    Inherits System.Web.UI.Page


    Protected ReadOnly Property Profile() As Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Session.Clear()

        Dim wait_timeout As Integer = 500   ' in msec
        Dim msg_value As String = Request.QueryString("e")
        ' VB string comparison treats Nothing as empty, so a missing e parameter also takes the
        ' redirect branch.
        If (msg_value > "") Then
            msg_value = Common.Base64Decode(msg_value, Common.Base64Coding.Html5)
            ' Encoding happens before newlines become <br>, so only those tags reach the page as
            ' markup.
            Response.Write(Replace(Server.HtmlEncode(msg_value), Environment.NewLine, "<br>"))
        Else
            Dim sb As New StringBuilder
            If Request.QueryString("is_popup_window") = "true" Then
                sb.AppendFormat("window.opener.location.href = '{0}'; window.close();", "../../editor/builder/error.aspx")
            Else
                ' Targets top so a framed page moves the whole window, after wait_timeout
                ' milliseconds.
                sb.AppendFormat("window.setTimeout(""top.location.href='{0}'"", {1})", "../../editor/builder/login.aspx", wait_timeout)
            End If
            Scripts.RegisterBlockHeader(sb.ToString(), "")
        End If
    End Sub
End Class
