Imports System.Security.Cryptography
Imports System.Text

Namespace Global.eTimeTrackLiteLibrary.Utilities
    ''' <summary>
    ''' Encrypts text that is stored (the settings file's password, the parallel database's
    ''' password, face templates) and decrypts it again. The key text is hashed with SHA-512:
    ''' the first half is the AES-256 key, the second half the HMAC-SHA256 key. The stored form
    ''' is Base64 of a random IV, the AES-CBC cipher text and the HMAC of both, so a text
    ''' decrypts only with the key it was encrypted with. Empty text stays empty both ways.
    ''' </summary>
    Public Class Encryption64

#Region "Public Functions"
        Public Shared Function Encrypt(ByVal stringToEncrypt As String, ByVal SEncryptionKey As String) As String
            If String.IsNullOrEmpty(stringToEncrypt) Then Return ""
            Dim Keys As Byte() = DeriveKeys(SEncryptionKey)
            Dim PlainBytes As Byte() = Encoding.UTF8.GetBytes(stringToEncrypt)
            Using objAes As Aes = Aes.Create()
                objAes.Key = SubArray(Keys, 0, 32)
                objAes.GenerateIV()
                Dim CipherBytes As Byte()
                Using objEncryptor As ICryptoTransform = objAes.CreateEncryptor()
                    CipherBytes = objEncryptor.TransformFinalBlock(PlainBytes, 0, PlainBytes.Length)
                End Using
                Dim Body As Byte() = Concat(objAes.IV, CipherBytes)
                Return Convert.ToBase64String(Concat(Body, Sign(Keys, Body)))
            End Using
        End Function

        ''' <summary>
        ''' Throws a CryptographicException when the text was not made by Encrypt with this key,
        ''' and a FormatException when it is not Base64.
        ''' </summary>
        Public Shared Function Decrypt(ByVal stringToDecrypt As String, ByVal sEncryptionKey As String) As String
            If String.IsNullOrEmpty(stringToDecrypt) Then Return ""
            Dim Keys As Byte() = DeriveKeys(sEncryptionKey)
            Dim AllBytes As Byte() = Convert.FromBase64String(stringToDecrypt)
            If AllBytes.Length < IVLength + BlockLength + MacLength Then
                Throw New CryptographicException("The text is not an encrypted text.")
            End If
            Dim Body As Byte() = SubArray(AllBytes, 0, AllBytes.Length - MacLength)
            Dim Mac As Byte() = SubArray(AllBytes, Body.Length, MacLength)
            Dim Expected As Byte() = Sign(Keys, Body)
            Dim Difference As Integer = 0
            For i As Integer = 0 To MacLength - 1
                Difference = Difference Or (CInt(Mac(i)) Xor CInt(Expected(i)))
            Next
            If Difference <> 0 Then
                Throw New CryptographicException("The text was not encrypted with this key.")
            End If
            Using objAes As Aes = Aes.Create()
                objAes.Key = SubArray(Keys, 0, 32)
                objAes.IV = SubArray(Body, 0, IVLength)
                Using objDecryptor As ICryptoTransform = objAes.CreateDecryptor()
                    Dim PlainBytes As Byte() = objDecryptor.TransformFinalBlock(Body, IVLength, Body.Length - IVLength)
                    Return Encoding.UTF8.GetString(PlainBytes)
                End Using
            End Using
        End Function
#End Region

#Region "Private Functions"
        Private Const IVLength As Integer = 16
        Private Const BlockLength As Integer = 16
        Private Const MacLength As Integer = 32

        Private Shared Function DeriveKeys(ByVal Key As String) As Byte()
            Using objSha As SHA512 = SHA512.Create()
                Return objSha.ComputeHash(Encoding.UTF8.GetBytes(If(Key, "")))
            End Using
        End Function

        Private Shared Function Sign(ByVal Keys As Byte(), ByVal Body As Byte()) As Byte()
            Using objHmac As New HMACSHA256(SubArray(Keys, 32, 32))
                Return objHmac.ComputeHash(Body)
            End Using
        End Function

        Private Shared Function SubArray(ByVal Source As Byte(), ByVal Start As Integer, ByVal Length As Integer) As Byte()
            Dim Result(Length - 1) As Byte
            Buffer.BlockCopy(Source, Start, Result, 0, Length)
            Return Result
        End Function

        Private Shared Function Concat(ByVal First As Byte(), ByVal Second As Byte()) As Byte()
            Dim Result(First.Length + Second.Length - 1) As Byte
            Buffer.BlockCopy(First, 0, Result, 0, First.Length)
            Buffer.BlockCopy(Second, 0, Result, First.Length, Second.Length)
            Return Result
        End Function
#End Region
    End Class
End Namespace
