Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts short secrets, such as login and VPN passwords, for storage in a database, and
''' decrypts them again. AES with a key derived from the application's own passphrase, so every
''' workstation and user of the program reads what another stored (a per-user key could not).
''' The text is Base64 of a random IV followed by the cipher text.
''' </summary>
Public Class DataProtectionService

    Private Const _passphrase As String = "Obtaza.Security.DataProtectionService"
    Private Shared ReadOnly _salt As Byte() = Encoding.UTF8.GetBytes("Obtaza.Security")
    Private Const _ivLength As Integer = 16

    Public Function Encrypt(ByVal plainText As String) As String
        Using cipher As Aes = CreateCipher()
            cipher.GenerateIV()
            Dim data As Byte() = Encoding.UTF8.GetBytes(plainText)
            Using encryptor As ICryptoTransform = cipher.CreateEncryptor()
                Return Convert.ToBase64String(cipher.IV.Concat(encryptor.TransformFinalBlock(data, 0, data.Length)).ToArray())
            End Using
        End Using
    End Function

    Public Function Decrypt(ByVal cipherText As String) As String
        Dim data As Byte() = Convert.FromBase64String(cipherText)
        Using cipher As Aes = CreateCipher()
            cipher.IV = data.Take(_ivLength).ToArray()
            Using decryptor As ICryptoTransform = cipher.CreateDecryptor()
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, _ivLength, data.Length - _ivLength))
            End Using
        End Using
    End Function

    Private Shared Function CreateCipher() As Aes
        Dim cipher As Aes = Aes.Create()
        Using keyBytes As New Rfc2898DeriveBytes(_passphrase, _salt, 1000)
            cipher.Key = keyBytes.GetBytes(32)
        End Using
        Return cipher
    End Function

End Class
