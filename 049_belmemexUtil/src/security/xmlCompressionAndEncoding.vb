Imports System.IO.Compression

Namespace belmemex.util

    ''' <summary>
    ''' The encodings a web-services payload goes through: GZip compression and AES encryption,
    ''' each as Base64 text so the result travels inside a SOAP string.
    ''' </summary>
    Public Class xmlCompressionAndEncoding

        Public Shared Function compressString(ByVal text As String) As String
            Dim data = Encoding.UTF8.GetBytes(If(text, ""))
            Using output As New MemoryStream
                Using zip As New GZipStream(output, CompressionMode.Compress, True)
                    zip.Write(data, 0, data.Length)
                End Using
                Return Convert.ToBase64String(output.ToArray)
            End Using
        End Function

        Public Shared Function decompressString(ByVal compressed_text As String) As String
            Using input As New MemoryStream(Convert.FromBase64String(If(compressed_text, "")))
                Using zip As New GZipStream(input, CompressionMode.Decompress)
                    Using reader As New StreamReader(zip, Encoding.UTF8)
                        Return reader.ReadToEnd
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Encrypts text in place with the AES key when the security mode requires encryption;
        ''' otherwise leaves it as it is. False, with the reason in error_message, on failure.
        ''' </summary>
        Public Shared Function encryptWithAES(ByRef text As String, ByVal key() As Byte, ByVal mode As ConnectionToken.security_mode, Optional ByRef error_message As String = "") As Boolean
            error_message = ""
            If mode <> ConnectionToken.security_mode.Require_Encryption Then Return True
            If key Is Nothing Then
                error_message = "No AES key."
                Return False
            End If
            Dim result = AES_Encryption.AES_Encrypt(text, key, error_message)
            If error_message <> "" Then Return False
            text = result
            Return True
        End Function

        ''' <summary>
        ''' Decrypts text in place with the AES key when the security mode requires encryption;
        ''' otherwise leaves it as it is. A text that does not decrypt throws, so no encrypted
        ''' value is taken for a plain one.
        ''' </summary>
        Public Shared Function decryptWithAES(ByRef text As String, ByVal key() As Byte, ByVal mode As ConnectionToken.security_mode, Optional ByRef error_message As String = "") As Boolean
            error_message = ""
            If mode <> ConnectionToken.security_mode.Require_Encryption Then Return True
            If key Is Nothing Then Throw New Security.Cryptography.CryptographicException("No AES key.")
            Dim result = AES_Encryption.AES_Decrypt(text, key, error_message)
            If error_message <> "" Then Throw New Security.Cryptography.CryptographicException(error_message)
            text = result
            Return True
        End Function

    End Class

End Namespace
