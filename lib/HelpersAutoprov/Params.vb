' The application's helper library (HelpersAutoprov): reading and writing param texts, lines of
' "\Path\Name=value" separated by a delimiter, with an optional first line "\SkipList=\Name=MODE::…".
Namespace HelpersAutoprov

    Public Class Params

        Public Class paramsListDelimiter
            Public Const CrLf As String = vbCrLf
            Public Const NewLine As String = vbLf
            ''' <summary>Lines separated by the two characters backslash and n.</summary>
            Public Const Backslash As String = "\n"
            Public Const doubleQuote As String = """"
        End Class

        Private Shared Function Lines(params As String, delimiter As String) As String()
            If delimiter = vbCrLf OrElse delimiter = vbLf Then Return params.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Return params.Split(New String() {delimiter}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        ''' <summary>The value of the named param, or "" when the text does not hold it.</summary>
        Public Shared Function GetParamValue(params As String, paramName As String, delimiter As String) As String
            If String.IsNullOrEmpty(params) Then Return ""
            For Each line In Lines(params, delimiter)
                If line.StartsWith(paramName & "=", StringComparison.OrdinalIgnoreCase) Then Return line.Substring(paramName.Length + 1)
            Next
            Return ""
        End Function

    End Class

End Namespace
