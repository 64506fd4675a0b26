' The application's licensing library, version 1 (AutoprovLibs.v1): the written form of a softphone licence
' key (20 characters, shown in groups of five joined by dashes).
Namespace AutoprovLibs.v1

    Public Class JugglerLicenser

        ''' <summary>The key without dashes and blanks, in capitals.</summary>
        Public Shared Function GetClearCode(code As String) As String
            Return If(code, "").Replace("-", "").Replace(" ", "").Trim.ToUpperInvariant
        End Function

        Public Class Formating

            ''' <summary>The key in groups of five characters: XXXXX-XXXXX-XXXXX-XXXXX.</summary>
            Public Shared Function FormatCode(code As String) As String
                Dim clear As String = GetClearCode(code)
                Dim groups As New List(Of String)
                For i As Integer = 0 To clear.Length - 1 Step 5
                    groups.Add(clear.Substring(i, Math.Min(5, clear.Length - i)))
                Next
                Return String.Join("-", groups)
            End Function

        End Class

    End Class

End Namespace
