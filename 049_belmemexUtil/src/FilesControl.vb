Namespace belmemex.util

    ''' <summary>File and folder housekeeping the parts share.</summary>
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
    End Class
End Namespace
