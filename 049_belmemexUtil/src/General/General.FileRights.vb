Imports System.IO

Namespace belmemex.util

    Partial Public Class General

        ''' <summary>
        ''' Copies the file (over an older copy) and gives the Users group full control of the copy where the file system
        ''' keeps Windows rights; message gathers what was done and any failure. False when the copy failed.
        ''' </summary>
        Public Shared Function CopyFileAndSetUsersGroupToFileAndFullControl(ByVal source_path As String, ByVal destination_path As String, ByRef message As String) As Boolean
            Try
                File.Copy(source_path, destination_path, True)
                message &= "Copied " & source_path & " to " & destination_path & Environment.NewLine
            Catch ex As Exception
                message &= "Copy failed: " & ex.Message & Environment.NewLine
                Return False
            End Try
            Try
                Dim rights = File.GetAccessControl(destination_path)
                rights.AddAccessRule(New Security.AccessControl.FileSystemAccessRule("Users", Security.AccessControl.FileSystemRights.FullControl, Security.AccessControl.AccessControlType.Allow))
                File.SetAccessControl(destination_path, rights)
            Catch ex As Exception
                ' No Windows rights on this file system: the copy stands as it is.
                message &= "Rights not set: " & ex.Message & Environment.NewLine
            End Try
            Return True
        End Function

    End Class

End Namespace
