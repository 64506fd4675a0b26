' The application's helper library (HelpersAutoprov): the editor's languages as the editor frame's help links name them.
Namespace HelpersAutoprov

    Partial Public Class Enums

        ''' <summary>The editor's languages by LCID (the help icon's file is named after the number).</summary>
        Public Enum Language
            English = 1033
            German = 1031
        End Enum

    End Class

End Namespace
