' The application's helper library (HelpersAutoprov): records of changes the licence service takes over
' on its next sync.
Imports AutoprovConsts
Imports HelpersObnorelPublic

Namespace HelpersAutoprov.Queries

    Public Class Sync

        ''' <summary>Records that the phone ID row phoneIdGUID (licenceKey, phoneId) was deleted.</summary>
        Public Shared Function SetLicensePhoneIdDelete(phoneIdGUID As String, licenseKey As String, phoneId As String) As Boolean
            Dim fields As New List(Of SQL2.FieldValue)
            fields.Add(New SQL2.FieldValue("LicenseKey", licenseKey))
            fields.Add(New SQL2.FieldValue("PhoneId", phoneId))
            fields.Add(New SQL2.FieldValue("CreatedDate", Now))
            Return SQL2.SaveRow(DB.GetTableName(dbTables.syncPhoneIdsDeletes), fields, "GUID", phoneIdGUID, False)
        End Function

    End Class

End Namespace
