' The maker's general helper library (HelpersObnorelPublic): hashes and AES decryption (.NET crypto).
Imports System.Security.Cryptography

Namespace HelpersObnorelPublic

    Public Class Crypt

        ''' <summary>Hex text of the bytes, upper case.</summary>
        Private Shared Function ToHex(bytes As Byte()) As String
            Return BitConverter.ToString(bytes).Replace("-", "")
        End Function

        Public Class MD5

            Public Enum MD5Format
                Hex = 0
            End Enum

            ''' <summary>The MD5 hash of the value's UTF-8 bytes, as upper-case hex.</summary>
            Public Shared Function MD5Hash(value As String, format As MD5Format) As String
                Using hasher As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                    Return ToHex(hasher.ComputeHash(Text.Encoding.UTF8.GetBytes(If(value, ""))))
                End Using
            End Function

        End Class

        Public Class SHA

            Public Enum SHALength
                SHA256 = 256
            End Enum

            ''' <summary>The SHA hash of the value's UTF-8 bytes, as upper-case hex (64 characters for SHA256).</summary>
            Public Shared Function GenerateSHAString(value As String, length As SHALength) As String
                Using hasher As SHA256 = SHA256.Create()
                    Return ToHex(hasher.ComputeHash(Text.Encoding.UTF8.GetBytes(If(value, ""))))
                End Using
            End Function

        End Class

        ''' <summary>AES with a key and IV given as text (their bytes in the given encoding); PKCS7 padding.</summary>
        Public Class AES

            Private ReadOnly _key As Byte()
            Private ReadOnly _iv As Byte()
            Private ReadOnly _keySize As Integer
            Private ReadOnly _mode As CipherMode

            Public Sub New(key As String, iv As String, keySize As Integer, mode As CipherMode, encoding As Text.Encoding)
                _key = encoding.GetBytes(key)
                _iv = encoding.GetBytes(iv)
                _keySize = keySize
                _mode = mode
            End Sub

            Public Function DecryptData(data As Byte()) As Byte()
                Using cipher As Security.Cryptography.Aes = Security.Cryptography.Aes.Create()
                    cipher.KeySize = _keySize
                    cipher.Mode = _mode
                    cipher.Padding = PaddingMode.PKCS7
                    cipher.Key = _key
                    cipher.IV = _iv
                    Using decryptor As ICryptoTransform = cipher.CreateDecryptor()
                        Return decryptor.TransformFinalBlock(data, 0, data.Length)
                    End Using
                End Using
            End Function

        End Class

    End Class

End Namespace
