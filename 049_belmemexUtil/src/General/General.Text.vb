Namespace belmemex.util

    Partial Public Class General

        ''' <summary>True when the text is an e-mail address (StringUtil.RegEx_EmailAddress).</summary>
        Public Shared Function isEmailSyntaxValid(ByVal email_address As String) As Boolean
            Return StringUtil.testexpression_noOptions(If(email_address, "").Trim(), StringUtil.RegEx_EmailAddress)
        End Function

    End Class

End Namespace
