' The application's helper library (HelpersAutoprov): why a phone ID was registered or unregistered on a
' licence key (column Reason of the licence key logs).
Namespace HelpersAutoprov

    Partial Public Class Enums

        Public Enum RegUnregReason
            Unknown = 0
            PhoneRequest = 1
            Editor = 2
            Expired = 3
        End Enum

    End Class

End Namespace
