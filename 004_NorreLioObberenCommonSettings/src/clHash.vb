' Hashes a string with the algorithm chosen by GenOp and returns the digest as Base64. The text is
' encoded to UTF-16 bytes, passed through the matching hash class, and the resulting bytes are
' converted to text.
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The basic class for hash computation and solving
''' </summary>
Public Class clHash

    Public Enum GenOp As Integer
        ghdoMD5              'SP1-MD5(128 bits)
        ghdoSHA160           'SP2-SHA - 1 (160 bits)
        ghdoSHA384           'SP2-SHA - 384 (384 bits)
        ghdoSHA512           'SP2-SHA - 512 (512bits)
    End Enum

    Public Function Compute _
                    (ByVal strSource As String, _
                     ByVal cryMethod As GenOp) _
                     As String

        Dim byteSource() As Byte
        Dim byteHash() As Byte

        Dim UE As New UnicodeEncoding

        ' UnicodeEncoding produces UTF-16 little-endian at two bytes per character, so "ab" is
        ' hashed as four bytes. The result therefore differs from a hash of the same text encoded
        ' as UTF-8.
        byteSource = UE.GetBytes(strSource)

        Select Case cryMethod

            Case GenOp.ghdoMD5
                Dim MD5 As New MD5CryptoServiceProvider
                byteHash = MD5.ComputeHash(byteSource)

            Case GenOp.ghdoSHA160
                Dim SHA As New SHA1CryptoServiceProvider
                byteHash = SHA.ComputeHash(byteSource)

            Case GenOp.ghdoSHA384
                Dim SHA As New SHA384Managed
                byteHash = SHA.ComputeHash(byteSource)

            Case GenOp.ghdoSHA512
                Dim SHA As New SHA512Managed
                byteHash = SHA.ComputeHash(byteSource)

            Case Else
                byteHash = Nothing

        End Select

        ' The output length follows the digest size. MD5's 16 bytes give 24 characters, SHA-1's 20
        ' give 28, SHA-384's 48 give 64, and SHA-512's 64 give 88.
        Return Convert.ToBase64String(byteHash)

    End Function


End Class
