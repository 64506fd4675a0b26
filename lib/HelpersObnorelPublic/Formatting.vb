' The maker's general helper library (HelpersObnorelPublic): dates and numbers as text.
Imports System.Globalization

Namespace HelpersObnorelPublic

    Public Class Formatting

        ''' <summary>
        ''' The date in the language's short form (German 01.02.2024), then as many of hours, minutes and
        ''' seconds as asked for. Without <paramref name="leadingZeros"/> day and month have no leading
        ''' zero (1.2.2024).
        ''' </summary>
        Public Shared Function FormatDate(value As Date, language As LanguageCodes, showHours As Boolean, showMinutes As Boolean,
                                          showSeconds As Boolean, leadingZeros As Boolean) As String
            Dim culture As New CultureInfo(CInt(language))
            Dim pattern As String = culture.DateTimeFormat.ShortDatePattern
            If Not leadingZeros Then pattern = pattern.Replace("dd", "d").Replace("MM", "M")
            If showHours Then
                pattern &= " HH"
                If showMinutes Then
                    pattern &= ":mm"
                    If showSeconds Then pattern &= ":ss"
                End If
            End If
            Return value.ToString(pattern, culture)
        End Function

        ''' <summary>The number with the given count of decimals (no thousands separator).</summary>
        Public Shared Function FormatDouble(value As Double, decimals As Integer) As String
            Return value.ToString("F" & decimals)
        End Function

    End Class

End Namespace
