' The maker's general helper library (HelpersObnorelPublic): queries whose values are passed as parameters.
Namespace HelpersObnorelPublic

    Partial Public Class SQL2

        ''' <summary>The rows of the SQL text, whose @p0, @p1 … stand for the values in their order.</summary>
        Public Shared Function SELECT_WITH_PARAMS(sql As String, ParamArray values As Object()) As DataTable
            Return Query(sql, New List(Of Object)(values))
        End Function

    End Class

End Namespace
