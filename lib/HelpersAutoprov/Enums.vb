' The application's helper library (HelpersAutoprov): shared enums.
Namespace HelpersAutoprov

    Public Class Enums

        ''' <summary>The mode of a param in a params text's skip list.</summary>
        Public Enum SkipListValue
            NotSet = 0
            AlwaysValue = 1
            DefaultValue = 2
            NotIfExists = 3
            OnlyIfExists = 4
        End Enum

    End Class

End Namespace
