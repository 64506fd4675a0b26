' The maker's general helper library (HelpersObnorelPublic): date conversions.
Namespace HelpersObnorelPublic

    Partial Public Class Converts

        Public Class [Date]
            ''' <summary>The date in the text (as Common.StringToDate reads it); 1899-12-31 when there is none.</summary>
            Public Shared Function StringToDate(text As String) As System.DateTime
                Return Common.StringToDate(text)
            End Function
        End Class

    End Class

End Namespace
