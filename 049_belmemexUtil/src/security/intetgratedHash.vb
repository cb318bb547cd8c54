Imports System.Security.Cryptography

Namespace belmemex.util

    ''' <summary>
    ''' The salted hash of a Windows account id that an agent record keeps (data_value table
    ''' windows_user_info: index_s the salt, index_h the hash). The hash parameters come from the
    ''' agent_uuid (getHashVariables): salt size uuid mod 100, iterations uuid mod 3000, hash
    ''' length (uuid mod 10000) / 100, each raised to a safe minimum here, so the writer and the
    ''' checker get the same values. The hash is PBKDF2 (HMAC-SHA1) in Base64.
    ''' </summary>
    Public Class intetgratedHash

        Private Const MIN_SALT_SIZE As Integer = 16
        Private Const MIN_ITERATIONS As Integer = 1000
        Private Const MIN_HASH_LENGTH As Integer = 20

        Public Shared Sub getHashVariables(ByVal agent_uuid As String, ByRef salt_size As Integer, ByRef iterations As Integer, ByRef hash_length As Integer)
            Dim uuid = CLng(agent_uuid)
            salt_size = CInt(uuid Mod 100)
            iterations = CInt(uuid Mod 3000)
            hash_length = CInt((uuid Mod 10000) / 100)
        End Sub

        ''' <summary>A random salt of at least the size, in Base64.</summary>
        Public Shared Function GenerateSalt(ByVal salt_size As Integer) As String
            Dim salt(Math.Max(salt_size, MIN_SALT_SIZE) - 1) As Byte
            Using rng = RandomNumberGenerator.Create()
                rng.GetBytes(salt)
            End Using
            Return Convert.ToBase64String(salt)
        End Function

        Public Shared Function HashPassword(ByVal password As String, ByVal salt As String, ByVal iterations As Integer, ByVal hash_length As Integer) As String
            Using pbkdf2 As New Rfc2898DeriveBytes(Encoding.UTF8.GetBytes(If(password, "")), Convert.FromBase64String(salt), Math.Max(iterations, MIN_ITERATIONS))
                Return Convert.ToBase64String(pbkdf2.GetBytes(Math.Max(hash_length, MIN_HASH_LENGTH)))
            End Using
        End Function

        ''' <summary>True when the password hashes to the stored hash with the salt and parameters.</summary>
        Public Shared Function verifypassword(ByVal password As String, ByVal stored_hash As String, ByVal salt As String, ByVal iterations As Integer, ByVal hash_length As Integer) As Boolean
            Try
                If String.IsNullOrEmpty(stored_hash) OrElse String.IsNullOrEmpty(salt) Then Return False
                Return LoginTokenKey.SameText(HashPassword(password, salt, iterations, hash_length), stored_hash)
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
