Imports System.Security.Cryptography

Namespace belmemex.util

    ''' <summary>
    ''' AES for the web-services payloads. A key is either random (the session key a client makes
    ''' at log-in) or derived from a text both sides know (the request time of the auto-configuration
    ''' service). An encrypted text is Base64 of the random 16-byte IV followed by the CBC/PKCS7
    ''' cipher text, so the IV travels with the data.
    ''' Key size: 1 = 128 bits, 2 = 192 bits, 3 = 256 bits (the payload_size the server names);
    ''' 128, 192 or 256 are taken as bits.
    ''' </summary>
    Public Class AES_Encryption

        Private Shared Function KeyBytes(ByVal key_size As Integer) As Integer
            Select Case key_size
                Case 2, 192 : Return 24
                Case 3, 256 : Return 32
                Case Else : Return 16
            End Select
        End Function

        ''' <summary>A new random key of the size.</summary>
        Public Shared Function GenerateEncryptionKey(ByVal key_size As Integer) As Byte()
            Dim key(KeyBytes(key_size) - 1) As Byte
            Using rng = RandomNumberGenerator.Create()
                rng.GetBytes(key)
            End Using
            Return key
        End Function

        ''' <summary>The key both sides derive from the same text (SHA-256 of it, cut to the size).</summary>
        Public Shared Function GenerateEncryptionKey(ByVal seed As String, ByVal key_size As Integer) As Byte()
            Dim hash As Byte()
            Using sha = SHA256.Create()
                hash = sha.ComputeHash(Encoding.UTF8.GetBytes(If(seed, "")))
            End Using
            Dim key(KeyBytes(key_size) - 1) As Byte
            Array.Copy(hash, key, key.Length)
            Return key
        End Function

        Public Shared Function AES_EncryptBytes(ByVal plain() As Byte, ByVal key() As Byte) As Byte()
            Using aes As Aes = Aes.Create()
                aes.Key = key
                aes.Mode = CipherMode.CBC
                aes.Padding = PaddingMode.PKCS7
                aes.GenerateIV()
                Using encryptor = aes.CreateEncryptor()
                    Dim cipher = encryptor.TransformFinalBlock(plain, 0, plain.Length)
                    Dim result(aes.IV.Length + cipher.Length - 1) As Byte
                    Array.Copy(aes.IV, result, aes.IV.Length)
                    Array.Copy(cipher, 0, result, aes.IV.Length, cipher.Length)
                    Return result
                End Using
            End Using
        End Function

        Public Shared Function AES_DecryptBytes(ByVal data() As Byte, ByVal key() As Byte) As Byte()
            Using aes As Aes = Aes.Create()
                aes.Key = key
                aes.Mode = CipherMode.CBC
                aes.Padding = PaddingMode.PKCS7
                Dim iv(15) As Byte
                If data.Length < iv.Length Then Throw New CryptographicException("The encrypted data is too short.")
                Array.Copy(data, iv, iv.Length)
                aes.IV = iv
                Using decryptor = aes.CreateDecryptor()
                    Return decryptor.TransformFinalBlock(data, iv.Length, data.Length - iv.Length)
                End Using
            End Using
        End Function

        ''' <summary>The text encrypted with the key, as Base64; "" with the reason in error_message on failure.</summary>
        Public Shared Function AES_Encrypt(ByVal plain_text As String, ByVal key() As Byte, Optional ByRef error_message As String = "") As String
            Try
                error_message = ""
                Return Convert.ToBase64String(AES_EncryptBytes(Encoding.UTF8.GetBytes(If(plain_text, "")), key))
            Catch ex As Exception
                error_message = ex.Message
                Return ""
            End Try
        End Function

        ''' <summary>The text AES_Encrypt made, decrypted with the key; "" with the reason in error_message on failure.</summary>
        Public Shared Function AES_Decrypt(ByVal cipher_text As String, ByVal key() As Byte, Optional ByRef error_message As String = "") As String
            Try
                error_message = ""
                Return Encoding.UTF8.GetString(AES_DecryptBytes(Convert.FromBase64String(If(cipher_text, "")), key))
            Catch ex As Exception
                error_message = ex.Message
                Return ""
            End Try
        End Function

    End Class

End Namespace
