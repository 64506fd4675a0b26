' The application's helper library (HelpersAutoprov): agent rights named symbolically by the billing pages.
Namespace HelpersAutoprov

    Partial Public Class Enums

        Public Enum PageRights
            SHOW_LICENSE_CALCULATION = 131
            EDIT_LICENSE_CALCULATION = 132
        End Enum

    End Class

End Namespace
