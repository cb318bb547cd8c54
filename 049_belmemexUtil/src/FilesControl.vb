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
        Public Shared Sub ClearFolder(ByVal folder_path As String, Optional ByVal delete_folder As Boolean = False)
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

        ''' <summary>Extracts a zip archive (an asset package .pdp) into the folder, overwriting files of the same name.</summary>
        Public Shared Sub Unzip(ByVal zip_file_path As String, ByVal destination_folder As String)
            Directory.CreateDirectory(destination_folder)
            Using archive = Compression.ZipFile.OpenRead(zip_file_path)
                For Each entry In archive.Entries
                    If entry.Name = "" Then Continue For
                    Dim target = Path.GetFullPath(Path.Combine(destination_folder, entry.FullName))
                    Directory.CreateDirectory(Path.GetDirectoryName(target))
                    Compression.ZipFileExtensions.ExtractToFile(entry, target, True)
                Next
            End Using
        End Sub

        ''' <summary>Makes a name usable as a file name: each character a file name cannot hold becomes "_".</summary>
        Public Shared Sub FileNameCheck(ByRef file_name As String)
            For Each c In Path.GetInvalidFileNameChars()
                file_name = file_name.Replace(c, "_"c)
            Next
        End Sub
    End Class
End Namespace
