Imports System.Security.Cryptography

Namespace belmemex.util

    ''' <summary>
    ''' Keeps a short secret (the last log-in password in the user settings) unreadable at rest.
    ''' The key is made at random the first time and kept in the user's own application-data
    ''' folder (belmemex\simpleaes.key), so a settings file copied to another account or machine
    ''' does not open. Texts are AES_Encryption's Base64 form (IV + cipher text).
    ''' </summary>
    Public Class SimpleAES

        Private Const KEY_FILE_NAME As String = "simpleaes.key"
        Private ReadOnly _key As Byte()

        Public Sub New()
            _key = LoadOrCreateKey(KeyFilePath())
        End Sub

        ''' <summary>For a key kept elsewhere.</summary>
        Public Sub New(ByVal key_file_path As String)
            _key = LoadOrCreateKey(key_file_path)
        End Sub

        Private Shared Function KeyFilePath() As String
            Dim folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "belmemex")
            Return IO.Path.Combine(folder, KEY_FILE_NAME)
        End Function

        Private Shared Function LoadOrCreateKey(ByVal path As String) As Byte()
            If IO.File.Exists(path) Then
                Dim stored = IO.File.ReadAllBytes(path)
                If stored.Length = 32 Then Return stored
            End If
            Dim key = AES_Encryption.GenerateEncryptionKey(3)
            Dim folder = IO.Path.GetDirectoryName(path)
            If folder <> "" Then IO.Directory.CreateDirectory(folder)
            IO.File.WriteAllBytes(path, key)
            Return key
        End Function

        Public Function EncryptToString(ByVal text As String) As String
            Return AES_Encryption.AES_Encrypt(text, _key)
        End Function

        ''' <summary>The plain text; "" when the text was not made with this key.</summary>
        Public Function DecryptString(ByVal encrypted_text As String) As String
            Return AES_Encryption.AES_Decrypt(encrypted_text, _key)
        End Function

    End Class

End Namespace
