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

        ''' <summary>Copies the file over any file of that name and gives the copy the source's access rights (where the file system keeps them).</summary>
        Public Shared Function CopyFileAndRights(ByVal original_file_path As String, ByVal destination_file_path As String) As Boolean
            File.Copy(original_file_path, destination_file_path, True)
            Try
                Dim file_rights = New FileInfo(original_file_path).GetAccessControl()
                file_rights.SetAccessRuleProtection(True, True)
                Dim copied_file_info As New FileInfo(destination_file_path)
                copied_file_info.SetAccessControl(file_rights)
            Catch ex As PlatformNotSupportedException
                ' No access-control lists on this file system: the copy keeps the folder's rights.
            End Try
            Return True
        End Function

    End Class

End Namespace
