' Keeps three synchronisation times in a small XML file with a single row. The setter reads the
' stored values through getSyncHistory first and replaces only the arguments that are not "-". It
' then rewrites the whole file, so one call can change one time and keep the other two. The reader
' leaves its ByRef arguments unchanged when the file, table, row or column is absent.
Namespace belmemex.util

    ''' <summary>
    ''' The synchronisation record (DataSync\Req\sync_record.xml): the last upload, download and clearing times of the
    ''' local database. setSyncHistory writes them ("-" keeps a time as it is); getSyncHistory reads them.
    ''' </summary>
    Public Class synchHistory

        Public Shared Sub setSyncHistory(ByVal file_path As String, ByVal last_up_time As String, ByVal last_down_time As String, ByVal last_cleared_time As String)
            Dim up As String = "", down As String = "", cleared As String = ""
            ' The values start empty, so with no file the kept times are written as empty. For
            ' example, setSyncHistory(path, "-", t, "-") keeps the old upload and clearing times
            ' and stores t.
            getSyncHistory(file_path, up, down, cleared)
            If last_up_time <> "-" Then up = last_up_time
            If last_down_time <> "-" Then down = last_down_time
            If last_cleared_time <> "-" Then cleared = last_cleared_time
            Dim record As New DataSet("sync_record")
            Dim table = record.Tables.Add("sync_history")
            table.Columns.Add("last_up_time")
            table.Columns.Add("last_down_time")
            table.Columns.Add("last_cleared_time")
            table.Rows.Add(up, down, cleared)
            Dim folder = IO.Path.GetDirectoryName(file_path)
            ' A bare file name gives an empty folder, which is skipped. Otherwise the folder must
            ' exist before WriteXml.
            If folder <> "" AndAlso Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
            record.WriteXml(file_path)
        End Sub

        Public Shared Sub getSyncHistory(ByVal file_path As String, ByRef last_up_time As String, ByRef last_down_time As String, ByRef last_cleared_time As String)
            If Not IO.File.Exists(file_path) Then Return
            Dim record As New DataSet
            record.ReadXml(file_path)
            If Not record.Tables.Contains("sync_history") OrElse record.Tables("sync_history").Rows.Count = 0 Then Return
            Dim row = record.Tables("sync_history").Rows(0)
            If row.Table.Columns.Contains("last_up_time") Then last_up_time = Convert.ToString(row("last_up_time"))
            If row.Table.Columns.Contains("last_down_time") Then last_down_time = Convert.ToString(row("last_down_time"))
            If row.Table.Columns.Contains("last_cleared_time") Then last_cleared_time = Convert.ToString(row("last_cleared_time"))
        End Sub

    End Class

End Namespace
