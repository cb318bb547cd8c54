Imports System.IO

Namespace belmemex.util

    ''' <summary>Work folders of the program (temporary attachment files and the like).</summary>
    Public Class FilesControl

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
