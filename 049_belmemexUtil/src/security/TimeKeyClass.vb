Namespace belmemex.util

    ''' <summary>
    ''' Pass codes for a user that hold for a limited time: the off-line log-in after an OAuth
    ''' log-in (authentication mode 3). A code is "&lt;expiry&gt;-&lt;signature&gt;": the expiry in Unix
    ''' seconds and 12 hex digits of the HMAC of the lower-case user name and the expiry, with
    ''' the installation's log-in token key (LoginTokenKey). It passes for that user only, until
    ''' it expires, and only when it was not made to last longer than the checker allows.
    ''' </summary>
    Public Class TimeKeyClass

        Private Const SIGNATURE_LENGTH As Integer = 12

        Private Shared Function Signature(ByVal user_name As String, ByVal expiry As Long) As String
            Return LoginTokenKey.Sign("timekey|" & If(user_name, "").Trim.ToLowerInvariant & "|" & expiry).Substring(0, SIGNATURE_LENGTH)
        End Function

        ''' <summary>A code for the user that holds for the seconds; "" when no key is set.</summary>
        Public Shared Function TimeKeyGenerate(ByVal user_name As String, ByVal time_span_seconds As Integer) As String
            Return TimeKeyGenerate(user_name, time_span_seconds, DateTime.UtcNow)
        End Function

        Public Shared Function TimeKeyGenerate(ByVal user_name As String, ByVal time_span_seconds As Integer, ByVal now As DateTime) As String
            If Not LoginTokenKey.IsSet OrElse String.IsNullOrEmpty(user_name) OrElse time_span_seconds <= 0 Then Return ""
            Dim expiry = LoginTokenKey.UnixSeconds(now) + time_span_seconds
            Return expiry & "-" & Signature(user_name, expiry)
        End Function

        ''' <summary>
        ''' True when the code was made for the user, has not expired, and was not made to hold
        ''' longer than time_span_seconds from now.
        ''' </summary>
        Public Shared Function TimeKeyValidate(ByVal time_key As String, ByVal user_name As String, ByVal time_span_seconds As Integer) As Boolean
            Return TimeKeyValidate(time_key, user_name, time_span_seconds, DateTime.UtcNow)
        End Function

        Public Shared Function TimeKeyValidate(ByVal time_key As String, ByVal user_name As String, ByVal time_span_seconds As Integer, ByVal now As DateTime) As Boolean
            Try
                If Not LoginTokenKey.IsSet OrElse String.IsNullOrEmpty(time_key) OrElse String.IsNullOrEmpty(user_name) Then Return False
                Dim parts = time_key.Trim.Split("-"c)
                If parts.Length <> 2 Then Return False
                Dim expiry As Long
                If Not Long.TryParse(parts(0), expiry) Then Return False
                Dim current = LoginTokenKey.UnixSeconds(now)
                If current > expiry OrElse expiry - current > time_span_seconds Then Return False
                Return LoginTokenKey.SameText(parts(1).ToLowerInvariant, Signature(user_name, expiry))
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
