Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts one settings value with a key text (an Ownership text or a GUID). The key text gives
''' an AES-256 key and an HMAC-SHA256 key through Rfc2898DeriveBytes; the result is Base64 of a
''' random IV, the AES-CBC cipher text of the UTF-8 value and the HMAC of both. Decrypting with
''' another key text, or a changed value, fails the HMAC check and throws.
''' </summary>
Public Class clEncryption

    Private Shared ReadOnly Salt As Byte() = Encoding.UTF8.GetBytes("PallComLibSt.clEncryption")
    Private Const Iterations As Integer = 1000

    Private Shared Sub DeriveKeys(ByVal Key As String, ByRef AesKey As Byte(), ByRef MacKey As Byte())
        Using kd As New Rfc2898DeriveBytes(Key, Salt, Iterations)
            AesKey = kd.GetBytes(32)
            MacKey = kd.GetBytes(32)
        End Using
    End Sub

    Public Function uEncryptString(ByVal Text As String, ByVal Key As String) As String
        Dim AesKey As Byte() = Nothing, MacKey As Byte() = Nothing
        DeriveKeys(Key, AesKey, MacKey)
        Dim plain As Byte() = Encoding.UTF8.GetBytes(Text)
        Using alg As Aes = Aes.Create()
            alg.Key = AesKey
            alg.GenerateIV()
            Dim cipher As Byte()
            Using enc As ICryptoTransform = alg.CreateEncryptor()
                cipher = enc.TransformFinalBlock(plain, 0, plain.Length)
            End Using
            Dim body As Byte() = alg.IV.Concat(cipher).ToArray()
            Using mac As New HMACSHA256(MacKey)
                Return Convert.ToBase64String(body.Concat(mac.ComputeHash(body)).ToArray())
            End Using
        End Using
    End Function

    Public Function uDecryptString(ByVal Text As String, ByVal Key As String) As String
        Dim AesKey As Byte() = Nothing, MacKey As Byte() = Nothing
        DeriveKeys(Key, AesKey, MacKey)
        Dim data As Byte() = Convert.FromBase64String(Text)
        ' IV (16) + at least one cipher block (16) + HMAC (32).
        If data.Length < 64 Then Throw New CryptographicException("The value is not an encrypted settings value.")
        Dim body As Byte() = data.Take(data.Length - 32).ToArray()
        Using mac As New HMACSHA256(MacKey)
            If Not mac.ComputeHash(body).SequenceEqual(data.Skip(body.Length)) Then
                Throw New CryptographicException("The value was not encrypted with this key.")
            End If
        End Using
        Using alg As Aes = Aes.Create()
            alg.Key = AesKey
            alg.IV = body.Take(16).ToArray()
            Using dec As ICryptoTransform = alg.CreateDecryptor()
                Return Encoding.UTF8.GetString(dec.TransformFinalBlock(body, 16, body.Length - 16))
            End Using
        End Using
    End Function

End Class
