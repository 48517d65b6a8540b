Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Text

Public Class Encryption
    Private MyTripleDES As New TripleDESCryptoServiceProvider

    Private Function TruncatedHash(key As String, numBytes As Integer) As Byte()
        Using sha1 As New SHA1CryptoServiceProvider
            Dim originalBytes As Byte() = Encoding.Unicode.GetBytes(key)
            Dim hash As Byte() = sha1.ComputeHash(originalBytes)
            ReDim Preserve hash(numBytes - 1)
            Return hash
        End Using
    End Function

    Public Sub New(key As String)
        MyTripleDES.Key = TruncatedHash(key, MyTripleDES.KeySize >> 3)
        MyTripleDES.IV = TruncatedHash("", MyTripleDES.BlockSize >> 3)
    End Sub

    ' Encrypt Using TripleDES.
    Public Function EncryptData(plaintext As String) As String
        ' Convert the plaintext To a Byte array.
        Dim plaintextBytes As Byte() = Encoding.Unicode.GetBytes(plaintext)

        ' Create the stream.
        Using ms As New MemoryStream
            ' Create the encoder to write To the stream.
            Using encStream As New CryptoStream(ms,
                MyTripleDES.CreateEncryptor(),
                CryptoStreamMode.Write)

                ' Use the crypto stream To write the Byte array To the stream.
                encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
                encStream.FlushFinalBlock()

                ' Take the data from the memory stream And convert it
                ' To a Base64 string for easy display. (It could
                ' be used directly as the encrypted result.)

                ' Return the result.
                Return Convert.ToBase64String(ms.ToArray)
            End Using
        End Using
    End Function

    ' Decrypt Using TripleDES.
    Public Function DecryptData(encryptedtext As String) As String
        ' Convert the ciphertext from Base64 To a Byte array.
        Dim encryptedBytes As Byte() = Convert.FromBase64String(encryptedtext)

        ' Create the stream.
        Using ms As New MemoryStream
            ' Create the decoder to write To the stream.
            Using decStream As New CryptoStream(ms,
                MyTripleDES.CreateDecryptor(),
                CryptoStreamMode.Write)

                ' Use the crypto stream To write the Byte array To the stream.
                decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
                decStream.FlushFinalBlock()

                ' Take the data from the memory stream.
                ' Convert it from a Byte array To a string.
                Return Encoding.Unicode.GetString(ms.ToArray)
            End Using
        End Using
    End Function

End Class
