' Backs a command page. Init loads the session variables and the application license, and clears
' the form unless both exist, the agent GUID is non-empty and AgentType is at most 1. The button
' handler matches the posted command text exactly. The one known command fetches a token, then a
' list of buffered incoming requests, from the licensed service, decrypting each reply with AES,
' and renders the list newest first into div_results. On postbacks Init also adds a script that
' disables the button for a while and colors result rows by keyword.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text

Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports AutoprovLibs.v2.Structures.Application

Partial Public Class editor_builder_cmd
    Inherits System.Web.UI.Page

    Protected pVars As SessionVars
    Private pLicense As HelpersAutoprov.XLicense.Lic

    Private Sub editor_builder_cmd_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' A missing session value gives Nothing, and a wrongly typed one throws and is caught;
        ' either way the check below treats pVars as Nothing.
        Try
            pVars = CType(Session("SessionVariables"), SessionVars)
        Catch exSV As Exception

        End Try

        pLicense = CType(Application("AppVarName_License"), HelpersAutoprov.XLicense.Lic)
        If pLicense Is Nothing OrElse
           pVars Is Nothing OrElse
           pVars.agent.GUID = "" OrElse
           pVars.agent.AgentType > 1 Then
            ' Exit Sub also skips the script registration and the button and textbox setup.
            Me.Page.Form.Controls.Clear()
            Exit Sub
        End If

        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.js", False)

        tbox_cmd.Width = Unit.Pixel(200)
        btn_cmd.Text = "execute"

        ' Only on postback, after a command has been submitted, is the throttling and highlighting
        ' script added.
        If IsPostBack Then
            Dim sbJs = New StringBuilder
            Dim BrNl As String = Environment.NewLine

            sbJs.AppendLine("$(function(){")

            sbJs.AppendLine(" let $thisBtn = $('#" & btn_cmd.ClientID & "');")
            ' The button is disabled as soon as the page loads and re-enabled after 5000 ms, five
            ' seconds.
            sbJs.AppendLine(" $thisBtn.attr('disabled', true);")
            sbJs.AppendLine(" window.setTimeout(function(){")
            sbJs.AppendLine("     $thisBtn.removeAttr('disabled');")
            sbJs.AppendLine(" }, 5000);")

            ' jQuery's :contains is case-sensitive, so only spans holding lowercase 'license',
            ' 'yoda' or 'poll' are colored.
            sbJs.AppendLine(" $('#div_results div span:contains(\'license\')').css({'background':'PowderBlue'});")
            sbJs.AppendLine(" $('#div_results div span:contains(\'yoda\')').css({'background':'MediumSpringGreen'});")
            sbJs.AppendLine(" $('#div_results div span:contains(\'poll\')').css({'background':'LemonChiffon'});")

            sbJs.AppendLine("});")


            HelpersObnorelPublic.Scripts.RegisterBlockHeader(sbJs.ToString(), "js_editor_builder_cmd")
        End If

    End Sub

    Private Sub btn_cmd_Click(sender As Object, e As EventArgs) Handles btn_cmd.Click
        ' The raw posted value is read by UniqueID; any value not listed in the Select Case does
        ' nothing.
        Dim inCmd As String = Request.Form(Me.tbox_cmd.UniqueID)

        Select Case inCmd
            Case "ShowBufferHttpIncomingRequests"
                Manage_ShowBufferHttpIncomingRequests()
        End Select

    End Sub

    Private Sub Manage_ShowBufferHttpIncomingRequests()
        ' Because "svc.aspx" is appended directly, autoprovURL must end with a slash.
        Dim url As String = pLicense.autoprovURL & "svc.aspx?cmd=ShowBufferHttpIncomingRequests"

        Dim wbclient As New WebClient()
        ' This first call carries no token, and its reply is decrypted to get one; an empty reply
        ' ends the command silently.
        Dim data As Byte() = wbclient.DownloadData(url)
        If data Is Nothing OrElse data.Length <= 0 Then Exit Sub

        data = DecryptData(data, "")
        If data Is Nothing OrElse data.Length <= 0 Then Exit Sub

        Dim token As String = Encoding.UTF8.GetString(data)
        ' Only a decoded token of exactly 33 characters continues; anything else aborts with no
        ' output.
        If String.IsNullOrEmpty(token) OrElse token.Length <> 33 Then Exit Sub
        url &= "&token=" & token

        data = wbclient.DownloadData(url)
        If data Is Nothing OrElse data.Length <= 0 Then Exit Sub

        ' The key for the list reply is the fixed prefix plus this token, so it differs from the
        ' key used for the token reply.
        data = DecryptData(data, "SHARED_KEY_PREFIX_PLACEHOLDER" & token)
        Dim items As List(Of HttpIncomingRequest) = HelpersObnorelPublic.Data.DeserializeList(Of HttpIncomingRequest)(data, False, "")
        ' y is compared against x, so the list sorts descending and the largest timestamp, the
        ' newest request, comes first.
        items.Sort(Function(x, y) y.timestamp.CompareTo(x.timestamp))
        items.ForEach(Sub(x)
                          Dim div As New HtmlControls.HtmlGenericControl("div")
                          div_results.Controls.Add(div)
                          Using span As New HtmlControls.HtmlGenericControl("span")
                              ' timestamp is multiplied by 10,000,000 to turn seconds into 100-ns
                              ' ticks counted from year 1, e.g. 1 becomes 0001-01-01 00:00:01.
                              span.InnerHtml = Format(New Date(x.timestamp * 10000000L), "yyyy-MM-dd HH:mm:ss")
                              div.Controls.Add(span)
                          End Using
                          Using span As New HtmlControls.HtmlGenericControl("span")
                              ' InnerText HTML-encodes the path, while the date above goes through
                              ' InnerHtml as a formatted date string.
                              span.InnerText = x.pathAndQuery
                              div.Controls.Add(span)
                          End Using
                      End Sub)
    End Sub

    Private Function DecryptData(inData As Byte(), decyptKey As String) As Byte()
        ' Key and IV come from one hash string: characters 0–31 form the key and 31–46 the IV, so
        ' character 31 is in both and the string needs at least 47 characters.
        Dim sKey As String = HelpersObnorelPublic.Crypt.SHA.GenerateSHAString(decyptKey, HelpersObnorelPublic.Crypt.SHA.SHALength.SHA256)
        Dim tsKey As String = sKey.Substring(0, 32)
        Dim IV As String = sKey.Substring(31, 16)
        Dim oAES As New HelpersObnorelPublic.Crypt.AES(tsKey, IV, 256, CipherMode.CBC, Encoding.UTF8)
        Dim decyptedData As Byte() = Nothing

        ' Any decryption exception is swallowed, so callers get Nothing back and check for it.
        Try
            decyptedData = oAES.DecryptData(inData)
        Catch ex As Exception
        End Try

        Return decyptedData
    End Function

End Class
