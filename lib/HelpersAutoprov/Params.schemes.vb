' The application's helper library (HelpersAutoprov): changing a param text (the params editor's save).
Namespace HelpersAutoprov

    Partial Public Class Params

        ''' <summary>
        ''' Sets the mode of a param in a skip list "\SkipList=\Name=MODE::\Name=MODE…": an entry of the param is
        ''' replaced; a missing one is added only when addIfMissing is set (in the list's own style, with or without
        ''' the trailing "::").
        ''' </summary>
        Public Shared Sub SetSkipValue(ByRef skipList As String, paramName As String, value As String, addIfMissing As Boolean)
            Const prefix As String = "\SkipList="
            Dim head As String = ""
            Dim body As String = If(skipList, "")
            If body.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
                head = body.Substring(0, prefix.Length)
                body = body.Substring(prefix.Length)
            End If
            Dim entries As String() = body.Split(New String() {"::"}, StringSplitOptions.None)
            For i As Integer = 0 To entries.Length - 1
                If entries(i).StartsWith(paramName & "=", StringComparison.OrdinalIgnoreCase) Then
                    entries(i) = paramName & "=" & value
                    skipList = head & String.Join("::", entries)
                    Exit Sub
                End If
            Next
            If Not addIfMissing Then Exit Sub
            If body = "" OrElse body.EndsWith("::") Then
                skipList = head & body & paramName & "=" & value & "::"
            Else
                skipList = head & body & "::" & paramName & "=" & value
            End If
        End Sub

        ''' <summary>
        ''' Sets the value of a param in a params text: the param's line is replaced; a missing param is added as a
        ''' line of its own only when addIfMissing is set. Lines are separated by delimiter (CrLf/NewLine: either).
        ''' </summary>
        Public Shared Sub SetParamValue(params As Text.StringBuilder, paramName As String, value As Object, addIfMissing As Boolean, delimiter As String)
            Dim text As String = params.ToString
            Dim lineBreak As String = delimiter
            If delimiter = vbCrLf OrElse delimiter = vbLf Then lineBreak = If(text.Contains(vbCrLf), vbCrLf, vbLf)
            Dim line As String = paramName & "=" & Convert.ToString(value)
            Dim start As Integer = 0
            Do While start <= text.Length
                Dim [end] As Integer = text.IndexOf(lineBreak, start, StringComparison.Ordinal)
                If [end] < 0 Then [end] = text.Length
                If text.Substring(start, [end] - start).StartsWith(paramName & "=", StringComparison.OrdinalIgnoreCase) Then
                    params.Remove(start, [end] - start).Insert(start, line)
                    Exit Sub
                End If
                start = [end] + lineBreak.Length
            Loop
            If Not addIfMissing Then Exit Sub
            If text.Length > 0 AndAlso Not text.EndsWith(lineBreak) Then params.Append(lineBreak)
            params.Append(line).Append(lineBreak)
        End Sub

    End Class

End Namespace
