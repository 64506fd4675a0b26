' The maker's general helper library (HelpersObnorelPublic): JSON responses.
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization

Namespace HelpersObnorelPublic

    Public Module json

        ''' <summary>
        ''' Sends the object as JSON as the whole response and ends it. Dates are written as
        ''' "\/Date(ms)\/", or as text in <paramref name="dateFormat"/> when one is given.
        ''' </summary>
        Public Sub ResponseJSonObject(value As Object, Optional dateFormat As String = "")
            Dim serializer As New JavaScriptSerializer With {.MaxJsonLength = Integer.MaxValue}
            Dim text As String = serializer.Serialize(value)
            If dateFormat <> "" Then
                text = Regex.Replace(text, """\\/Date\((-?\d+)\)\\/""",
                    Function(m) """" & New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddMilliseconds(CLng(m.Groups(1).Value)).ToLocalTime.ToString(dateFormat) & """")
            End If
            Dim response As HttpResponse = HttpContext.Current.Response
            response.Clear()
            response.ContentType = "application/json"
            response.Charset = "utf-8"
            response.Write(text)
            response.End()
        End Sub

    End Module

End Namespace
