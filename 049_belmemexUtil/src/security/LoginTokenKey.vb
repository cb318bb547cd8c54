Imports System.Security.Cryptography

Namespace belmemex.util

    ''' <summary>
    ''' The installation's secret behind the time-limited log-in tokens (TimeKeyClass pass codes
    ''' and intetgratedHash_timeBased Windows log-in tokens): the app setting
    ''' belmemexLoginTokenKey of the program that makes the token and of the one that checks it
    ''' (the same program in local mode, the web service otherwise). No setting, no tokens: then
    ''' none is made and none passes.
    ''' </summary>
    Public Class LoginTokenKey

        Public Const SETTING_NAME As String = "belmemexLoginTokenKey"

        Private Shared _override As String

        ''' <summary>The key text; the setting unless set here (by a host that keeps it elsewhere).</summary>
        Public Shared Property Value As String
            Get
                If _override IsNot Nothing Then Return _override
                Try
                    Return If(Configuration.ConfigurationManager.AppSettings(SETTING_NAME), "")
                Catch ex As Exception
                    Return ""
                End Try
            End Get
            Set(ByVal value As String)
                _override = value
            End Set
        End Property

        Public Shared ReadOnly Property IsSet As Boolean
            Get
                Return Value <> ""
            End Get
        End Property

        ''' <summary>HMAC-SHA256 of the text with the key, as lower-case hex.</summary>
        Public Shared Function Sign(ByVal text As String) As String
            If Not IsSet Then Throw New CryptographicException("No log-in token key (app setting " & SETTING_NAME & ") is set.")
            Using hmac As New HMACSHA256(Encoding.UTF8.GetBytes(Value))
                Dim hash = hmac.ComputeHash(Encoding.UTF8.GetBytes(text))
                Return BitConverter.ToString(hash).Replace("-", "").ToLowerInvariant
            End Using
        End Function

        ''' <summary>Compares two texts in time independent of where they differ.</summary>
        Public Shared Function SameText(ByVal a As String, ByVal b As String) As Boolean
            If a Is Nothing OrElse b Is Nothing OrElse a.Length <> b.Length Then Return False
            Dim difference As Integer = 0
            For i = 0 To a.Length - 1
                difference = difference Or (AscW(a(i)) Xor AscW(b(i)))
            Next
            Return difference = 0
        End Function

        Public Shared Function UnixSeconds(ByVal moment As DateTime) As Long
            Return CLng(Math.Floor((moment.ToUniversalTime - New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds))
        End Function

    End Class

End Namespace
