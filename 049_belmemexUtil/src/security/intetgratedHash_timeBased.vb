Namespace belmemex.util

    ''' <summary>
    ''' The Windows log-in token (authentication mode 1): the log-in dialog puts it in the password
    ''' field for the signed-in Windows user, and the server checks it. It is
    ''' "&lt;issued&gt;;&lt;nonce&gt;;&lt;signature&gt;": the time it was made (Unix seconds), a random
    ''' nonce, and the HMAC of the lower-case user name, the time and the nonce with the
    ''' installation's log-in token key (LoginTokenKey). It holds for TOKEN_WINDOW_SECONDS.
    ''' </summary>
    Public Class intetgratedHash_timeBased

        Public Const TOKEN_WINDOW_SECONDS As Integer = 120

        Private Shared Function Signature(ByVal user_name As String, ByVal issued As String, ByVal nonce As String) As String
            Return LoginTokenKey.Sign("windows|" & If(user_name, "").Trim.ToLowerInvariant & "|" & issued & "|" & nonce)
        End Function

        ''' <summary>The token for the user, made now (or at issued_at); "" when no key is set.</summary>
        Public Shared Function generateWindowsLoginToken(ByVal user_name As String, Optional ByVal issued_at As Object = Nothing) As String
            If Not LoginTokenKey.IsSet OrElse String.IsNullOrEmpty(user_name) Then Return ""
            Dim moment As DateTime = If(issued_at Is Nothing, DateTime.UtcNow, CDate(issued_at))
            Dim issued = LoginTokenKey.UnixSeconds(moment).ToString
            Dim nonce = Guid.NewGuid.ToString("N")
            Return issued & ";" & nonce & ";" & Signature(user_name, issued, nonce)
        End Function

        ''' <summary>True when the three parts of a token are the user's and it is within its window now.</summary>
        Public Shared Function verifypassword(ByVal user_name As String, ByVal issued As String, ByVal nonce As String, ByVal signature_text As String) As Boolean
            Try
                If Not LoginTokenKey.IsSet OrElse String.IsNullOrEmpty(user_name) Then Return False
                Dim issued_seconds As Long
                If Not Long.TryParse(issued, issued_seconds) Then Return False
                If Math.Abs(LoginTokenKey.UnixSeconds(DateTime.UtcNow) - issued_seconds) > TOKEN_WINDOW_SECONDS Then Return False
                Return LoginTokenKey.SameText(If(signature_text, "").ToLowerInvariant, Signature(user_name, issued, nonce))
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
