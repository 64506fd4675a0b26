' The application's helper library (HelpersAutoprov): the query of a phone's fetch URL.
Namespace HelpersAutoprov

    Public Class Software

        ''' <summary>Appends "name=value" to a fetch URL's query, after "?" when it is the first pair, else after "&amp;".</summary>
        Public Shared Sub BuildFetchUrlQS(query As Text.StringBuilder, name As String, value As String)
            query.Append(If(query.Length = 0, "?", "&")).Append(name).Append("="c).Append(value)
        End Sub

    End Class

End Namespace
