' The application's helper library (HelpersAutoprov): the kinds of licence requests in the request history
' (column RequestType), by every name the billing pages give them.
Namespace HelpersAutoprov

    Partial Public Class Enums

        Public Enum ServiceRequestType
            [New] = 1
            LicenseAdd = [New]
            MoveWorkplace = [New]
            Cancel = 2
            CancelLicense = Cancel
            LicenseCancel = Cancel
            Update = 3
            UpdateLicense = Update
            LicenseUpdate = Update
        End Enum

    End Class

End Namespace
