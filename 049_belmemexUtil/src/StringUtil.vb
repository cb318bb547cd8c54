Imports System.Text.RegularExpressions

Namespace belmemex.util

    ''' <summary>Text helpers of the forms: line breaks for messages and the checks of logon ids and e-mail addresses.</summary>
    Public Class StringUtil

        ''' <summary>An e-mail address: name@domain.tld.</summary>
        Public Const RegEx_EmailAddress As String = "^[A-Za-z0-9._%+\-']+@[A-Za-z0-9.\-]+\.[A-Za-z]{2,}$"

        ''' <summary>count line breaks.</summary>
        Public Shared Function NewLine(ByVal count As Integer) As String
            Return String.Concat(Enumerable.Repeat(Environment.NewLine, Math.Max(0, count)))
        End Function

        ''' <summary>True when the whole text matches the pattern (no regular-expression options).</summary>
        Public Shared Function testexpression_noOptions(ByVal text As String, ByVal pattern As String) As Boolean
            If text Is Nothing Then Return False
            Return Regex.IsMatch(text, pattern)
        End Function

        ''' <summary>
        ''' True when the text holds only letters, digits, '.', '_', '-' and '@', and has at least min_length characters
        ''' (and at most max_length, where max_length is above 0). Else messages holds two lines: what is wrong and the rule.
        ''' </summary>
        Public Shared Function text_NoSpecialChars(ByVal text As String, ByVal min_length As Integer, ByVal max_length As Integer, ByRef messages() As String) As Boolean
            If text Is Nothing Then text = ""
            Dim rule As String = MultiLang.TranslateFormat("Use at least {0} characters: letters, numbers, '.', '_', '-' or '@'.", min_length)
            If text.Length < min_length OrElse (max_length > 0 AndAlso text.Length > max_length) Then
                messages = {MultiLang.Translate("The length is not allowed."), rule}
                Return False
            End If
            If Not Regex.IsMatch(text, "^[A-Za-z0-9._@\-]*$") Then
                messages = {MultiLang.Translate("It holds characters that are not allowed."), rule}
                Return False
            End If
            messages = {"", ""}
            Return True
        End Function

    End Class

End Namespace
