' The application's helper library (HelpersAutoprov): the string encryption the autoprovisioning
' system shares between the editor and the service (AES, key derived from the salt key; Base64 text).
Imports System.Security.Cryptography

Namespace HelpersAutoprov

    Public Class HelpersNinjaTools

        Private Const DefaultKey As String = "HelpersNinjaTools"
        Private Shared ReadOnly _salt As Byte() = System.Text.Encoding.ASCII.GetBytes("NinjaTools.Salt")

        ''' <summary>
        ''' Key and IV both come from the key text through Rfc2898DeriveBytes with 1000 iterations:
        ''' the first 32 bytes become the key and the next 16 the IV. So the same text with the same
        ''' key always encrypts to the same Base64.
        ''' </summary>
        Private Shared Function CreateAes(key As String) As Aes
            Dim aes As Aes = Aes.Create()
            ' An empty or missing key falls back to DefaultKey, so encrypting and decrypting must
            ' use the same key argument, or both omit it.
            Using kdf As New Rfc2898DeriveBytes(If(String.IsNullOrEmpty(key), DefaultKey, key), _salt, 1000)
                aes.Key = kdf.GetBytes(32)
                aes.IV = kdf.GetBytes(16)
            End Using
            Return aes
        End Function

        Public Shared Function EncryptString(text As String, Optional key As String = "") As String
            Using aes = CreateAes(key)
                Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(If(text, ""))
                Return Convert.ToBase64String(aes.CreateEncryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

        Public Shared Function DecryptString(text As String, Optional key As String = "") As String
            Using aes = CreateAes(key)
                ' Text that is not Base64 throws a FormatException.
                Dim data As Byte() = Convert.FromBase64String(If(text, ""))
                Return System.Text.Encoding.UTF8.GetString(aes.CreateDecryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Function

    End Class

End Namespace
