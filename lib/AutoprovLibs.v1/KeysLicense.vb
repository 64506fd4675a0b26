' The application's licensing library, version 1 (AutoprovLibs.v1): makes new softphone licence keys,
' unique in the licence records table it is handed.
Imports HelpersObnorelPublic

Namespace AutoprovLibs.v1

    Public Class KeysLicense

        Private ReadOnly _trialDays As Integer
        Private ReadOnly _merchantCode As String
        Private ReadOnly _recordsTable As String

        ''' <summary>logsTable and merchantsTable are not read when making a key.</summary>
        Public Sub New(trialDays As Integer, merchantCode As String, recordsTable As String, logsTable As String, merchantsTable As String)
            _trialDays = trialDays
            _merchantCode = merchantCode
            _recordsTable = recordsTable
        End Sub

        ''' <summary>A new key of 20 hexadecimal capitals that no row of the records table holds yet, made from
        ''' the merchant code, the demo flag, the licence date, the trial days and a random part.
        ''' (The callers pass False for the last argument; it changes nothing here.)</summary>
        Public Function GenerateLicenseKey(isDemo As Boolean, licenseDate As Date, unused As Boolean) As String
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                Do
                    Dim seed As String = String.Join("|", _merchantCode, isDemo, licenseDate.ToString("yyyyMMdd"), _trialDays, Guid.NewGuid().ToString("N"))
                    Dim hash As Byte() = md5.ComputeHash(Text.Encoding.UTF8.GetBytes(seed))
                    Dim key As String = BitConverter.ToString(hash).Replace("-", "").Substring(0, 20)
                    If SQL2.SELECT_ROW_FROM_TABLE(_recordsTable, key, "LicenseKey", "GUID") Is Nothing Then Return key
                Loop
            End Using
        End Function

    End Class

End Namespace
