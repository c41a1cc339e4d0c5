Imports System.Security.Cryptography
Imports System.Text
Imports SelviRex.Modules.Logging

''' <summary>
''' Encrypts the stored mail passwords: AES with a key derived from the key string (SHA-256), a
''' fresh IV in front of the cipher text, Base64 as text.
''' </summary>
Public Class clsEncryption
    Private ReadOnly _logger As Logger
    Private ReadOnly _key As Byte()

    Public Sub New(key As String, LogConfig As LogConfig)
        _logger = LogConfig.GetLogger()
        Using sha As SHA256 = SHA256.Create()
            _key = sha.ComputeHash(Encoding.UTF8.GetBytes(key))
        End Using
    End Sub

    Public Function EncryptData(plaintext As String) As String
        Using aes As Aes = Aes.Create()
            aes.Key = _key
            aes.GenerateIV()
            Dim data As Byte() = Encoding.UTF8.GetBytes(If(plaintext, ""))
            Dim cipher As Byte() = aes.CreateEncryptor().TransformFinalBlock(data, 0, data.Length)
            Return Convert.ToBase64String(aes.IV.Concat(cipher).ToArray())
        End Using
    End Function

    ''' <summary>
    ''' The plain text, or String.Empty (and a log line) when the text can't be decrypted.
    ''' </summary>
    Public Function DecryptData(encryptedtext As String) As String
        Try
            Dim data As Byte() = Convert.FromBase64String(encryptedtext)
            Using aes As Aes = Aes.Create()
                aes.Key = _key
                aes.IV = data.Take(16).ToArray()
                Return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 16, data.Length - 16))
            End Using
        Catch ex As Exception
            _logger.Error(ex, "Could not decrypt the text:")
            Return String.Empty
        End Try
    End Function
End Class
