Imports System.Security.Cryptography
Imports System.Text

Namespace Global.eTimeTrackLiteLibrary.Utilities
    ''' <summary>
    ''' Encrypts text that is stored (the settings file's password, the parallel database's
    ''' password, face templates) and decrypts it again: AES with the SHA-256 hash of the key text
    ''' as its key, a random IV before the cipher text, all as Base64. Empty text stays empty.
    ''' </summary>
    Public Class Encryption64

#Region "Public Functions"
        Public Shared Function Encrypt(ByVal stringToEncrypt As String, ByVal SEncryptionKey As String) As String
            If String.IsNullOrEmpty(stringToEncrypt) Then Return ""
            Dim PlainBytes As Byte() = Encoding.UTF8.GetBytes(stringToEncrypt)
            Using objAes As Aes = NewAes(SEncryptionKey)
                Using objEncryptor As ICryptoTransform = objAes.CreateEncryptor()
                    Dim CipherBytes As Byte() = objEncryptor.TransformFinalBlock(PlainBytes, 0, PlainBytes.Length)
                    Dim AllBytes(objAes.IV.Length + CipherBytes.Length - 1) As Byte
                    objAes.IV.CopyTo(AllBytes, 0)
                    CipherBytes.CopyTo(AllBytes, objAes.IV.Length)
                    Return Convert.ToBase64String(AllBytes)
                End Using
            End Using
        End Function

        Public Shared Function Decrypt(ByVal stringToDecrypt As String, ByVal sEncryptionKey As String) As String
            If String.IsNullOrEmpty(stringToDecrypt) Then Return ""
            Dim AllBytes As Byte() = Convert.FromBase64String(stringToDecrypt)
            Using objAes As Aes = NewAes(sEncryptionKey)
                Dim IV(objAes.IV.Length - 1) As Byte
                Array.Copy(AllBytes, IV, IV.Length)
                objAes.IV = IV
                Using objDecryptor As ICryptoTransform = objAes.CreateDecryptor()
                    Return Encoding.UTF8.GetString(objDecryptor.TransformFinalBlock(AllBytes, IV.Length, AllBytes.Length - IV.Length))
                End Using
            End Using
        End Function
#End Region

#Region "Private Functions"
        Private Shared Function NewAes(ByVal Key As String) As Aes
            Dim objAes As Aes = Aes.Create()
            Using objSha As SHA256 = SHA256.Create()
                objAes.Key = objSha.ComputeHash(Encoding.UTF8.GetBytes(If(Key, "")))
            End Using
            Return objAes
        End Function
#End Region
    End Class
End Namespace
