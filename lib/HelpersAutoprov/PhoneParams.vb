' The application's helper library (HelpersAutoprov): a scheme's params as the setup's params (APR) carry them.
Namespace HelpersAutoprov

    Partial Public Class PhoneParams

        Public Class AprParam
            Public Name As String = ""
            Public Value As String = ""
        End Class

        ''' <summary>
        ''' The params of the scheme's texts ("\Path\Name=value" lines, ended by a line break or a double quote; the skip list line
        ''' left out), those of behaviors replacing those of schemeParams of the same name; only names starting with prefix ("" = all).
        ''' </summary>
        Public Shared Function GetDbAprParams(schemeParams As String, behaviors As String, prefix As String) As List(Of AprParam)
            Dim list As New List(Of AprParam)
            For Each line As String In (If(schemeParams, "") & vbLf & If(behaviors, "")).Split(New String() {vbCrLf, vbLf, """"}, StringSplitOptions.RemoveEmptyEntries)
                Dim pos As Integer = line.IndexOf("="c)
                If pos < 2 OrElse Not line.StartsWith("\") Then Continue For
                Dim name As String = line.Substring(0, pos)
                If name.Equals("\SkipList", StringComparison.OrdinalIgnoreCase) OrElse Not name.StartsWith(If(prefix, ""), StringComparison.OrdinalIgnoreCase) Then Continue For
                list.RemoveAll(Function(p) p.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
                list.Add(New AprParam With {.Name = name, .Value = line.Substring(pos + 1)})
            Next
            Return list
        End Function

    End Class

End Namespace
