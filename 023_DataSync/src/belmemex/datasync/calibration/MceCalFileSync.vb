' Brings each tester's calibration into line between the local file and the database, letting the
' side with the later time win. SyncAndSaveCalFiles gathers tester IDs from both sides and takes
' the latest readable date_calibrated from the database summary for each. It then pushes local
' rows up when the local time is later, or swaps the tester's local rows for the database copy
' when the database is later. Equal times change nothing, and the local file is rewritten only if
' some tester came down from the database.
Imports belmemex.util

Namespace belmemex.datasync.calibraton

    ''' <summary>
    ''' Brings the local MCE calibration file and the database's together: a tester whose local calibration is newer than
    ''' the database's (or missing there) is written to the database; one whose database calibration is newer is written
    ''' into the local file.
    ''' </summary>
    Public Class MceCalFileSync

        Private ReadOnly _ui As Object
        Private ReadOnly _local As LocalCalibrationFile
        Private ReadOnly _database As MceDatabaseCalibrationFile

        Public Sub New(ByVal ui As Object, ByVal local_cal_file As LocalCalibrationFile, ByVal database_cal_file As MceDatabaseCalibrationFile)
            _ui = ui
            _local = local_cal_file
            _database = database_cal_file
        End Sub

        Public Sub SyncAndSaveCalFiles()
            Dim local_file As DataSet = _local.GetCalFile()
            Dim summary As DataSet = _database.GetCalFileSummaryList()
            Dim changed As Boolean = False
            Dim testers As New List(Of String)
            ' A local file with no table yields no testers here, so the testers come only from the
            ' database summary.
            If local_file.Tables.Count > 0 Then
                For Each row As DataRow In local_file.Tables(0).Rows
                    testers.Add(CStr(row("TesterID")))
                Next
            End If
            If summary.Tables.Count > 0 Then
                For Each row As DataRow In summary.Tables(0).Rows
                    ' Adding only unseen IDs means a tester found on both sides is compared once.
                    If Not testers.Contains(CStr(row("tester_id"))) Then testers.Add(CStr(row("tester_id")))
                Next
            End If
            For Each tester_id In testers
                Dim local_time As Date = _local.GetLastUpdateTime(tester_id)
                ' Date.MinValue stands for no database calibration, so any real local time beats
                ' it and leads to a push.
                Dim database_time As Date = Date.MinValue
                If summary.Tables.Count > 0 Then
                    ' Quotes are doubled so an ID containing an apostrophe stays a literal in the
                    ' filter expression.
                    For Each row As DataRow In summary.Tables(0).Select(String.Format("tester_id = '{0}'", tester_id.Replace("'", "''")))
                        Dim t As Date
                        ' Rows whose date cannot be parsed are skipped, not treated as errors.
                        If Date.TryParse(CStr(row("date_calibrated")), t) AndAlso t > database_time Then database_time = t
                    Next
                End If
                If local_time > database_time Then
                    _database.PushCalFileToDatabase(local_file, tester_id)
                ElseIf database_time > local_time Then
                    Dim database_file As DataSet = _database.GetCalFile(tester_id)
                    ' With no stored calibration the tester is skipped and its local rows stay as
                    ' they are.
                    If database_file Is Nothing Then Continue For
                    If local_file.Tables.Count = 0 Then
                        ' Clone copies only the schema, giving Merge a table to add the database
                        ' rows into.
                        local_file = database_file.Clone()
                    Else
                        For Each row As DataRow In local_file.Tables(0).Select(String.Format("TesterID = '{0}'", tester_id.Replace("'", "''")))
                            ' Delete only marks the rows; AcceptChanges below removes them before
                            ' the file is written.
                            row.Delete()
                        Next
                    End If
                    local_file.Merge(database_file.Tables(0))
                    changed = True
                End If
            Next
            If changed Then
                local_file.AcceptChanges()
                local_file.WriteXml(_local.FilePath)
            End If
        End Sub

    End Class

End Namespace
