Namespace belmemex.util

    ''' <summary>Checks names typed by the user (template names) before they become file names.</summary>
    Public Class stringSanitizer
        Public Shared Function IsValidString(ByVal value As String) As Boolean
            If String.IsNullOrWhiteSpace(value) Then Return False
            Return value.IndexOfAny(IO.Path.GetInvalidFileNameChars()) < 0
        End Function
    End Class

End Namespace
