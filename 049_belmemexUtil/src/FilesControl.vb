Namespace belmemex.util

    ''' <summary>File and folder housekeeping the parts share (work folders, temporary attachment files and the like).</summary>
    Partial Public Class FilesControl

        ''' <summary>
        ''' Keeps at most limit files in folder, deleting the oldest (by last write time) first. A folder that is not
        ''' there is left alone.
        ''' </summary>
        Public Shared Sub limitFolder(ByVal folder As String, ByVal limit As Integer)
            If Not IO.Directory.Exists(folder) Then Return
            Dim files = New IO.DirectoryInfo(folder).GetFiles().OrderByDescending(Function(f) f.LastWriteTimeUtc).ToList()
            For Each file In files.Skip(Math.Max(limit, 0))
                file.Delete()
            Next
        End Sub

        ''' <summary>
        ''' Empties the folder (its files and subfolders), making it when it is missing; delete_folder
        ''' removes the folder itself as well. Files in use are left behind.
        ''' </summary>
        Public Shared Sub ClearFolder(ByVal folder_path As String, ByVal delete_folder As Boolean)
            Dim folder As New DirectoryInfo(folder_path)
            If Not folder.Exists Then
                If Not delete_folder Then folder.Create()
                Exit Sub
            End If
            For Each file In folder.GetFiles
                Try
                    file.Delete()
                Catch ex As IOException
                Catch ex As UnauthorizedAccessException
                End Try
            Next
            For Each subfolder In folder.GetDirectories
                Try
                    subfolder.Delete(True)
                Catch ex As IOException
                Catch ex As UnauthorizedAccessException
                End Try
            Next
            If delete_folder Then folder.Delete(True)
        End Sub
    End Class
End Namespace
