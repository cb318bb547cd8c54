Namespace belmemex.util

    ''' <summary>File-name helpers for the files the screens save (chart images, bitmaps).</summary>
    Partial Public Class General

        ''' <summary>The characters a Windows file name may not hold.</summary>
        Private Shared ReadOnly _illegalFileNameChars As Char() = "\/:*?""<>|".ToCharArray

        ''' <summary>The name without the characters a file name may not hold (path separators, :*?"&lt;&gt;| and control characters).</summary>
        Public Shared Function RemoveIllegalFilePaths(ByVal name As String) As String
            If name Is Nothing Then Return Nothing
            Dim result As New StringBuilder(name.Length)
            For Each c As Char In name
                If Array.IndexOf(_illegalFileNameChars, c) < 0 AndAlso Not Char.IsControl(c) Then result.Append(c)
            Next
            Return result.ToString
        End Function

    End Class

End Namespace
