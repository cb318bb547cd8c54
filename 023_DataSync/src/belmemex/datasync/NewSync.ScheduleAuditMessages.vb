' Copies an asset's schedule and schedule-audit rows, spa alarm registrations, messages and
' message blobs from a source data-access object to a destination one, for one asset given by org
' site and UUID. Each sync reads both sides, finds source rows whose key is missing on the
' destination, and hands them to a destination transfer method. Up-sync paths first pass 0 for
' lc_ispending to General.setPending. An optional progress form is updated as rows are queued, and
' Application.DoEvents keeps the UI responsive during the loops. In the message up-sync, messages
' are transferred before the destination lists are re-read, so blobs follow only messages already
' present there.
Imports Util
Imports It 
Imports System.IO
Imports System.IO.Ports
Imports System.Management

Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.InteropServices

Imports DataSync.belmemex.datasync


Namespace belmemex.datasync
Partial Public Class NewSync

    ''' <summary>
    ''' Source rows whose key is not found on the destination are gathered into insert_dataset and
    ''' sent in one transfer; rows already on the destination are never updated. Errors are shown
    ''' and logged here, not rethrown, so the caller carries on after a failure.
    ''' </summary>
    Public Sub syncScheduleAndAuditMessagesTables2(ByRef src_pdo As Object, ByRef dest_pdo As Object, _
                                              asset_org_site As String, asset_uuid As String, _
                                              Optional ByVal form_datasync_progress As FormDataSyncProgress = Nothing, _
                                              Optional ByVal is_upSync As Boolean = False)
        ' This sub syncs the records of the DB tables as_schedule and as_schedule_audit
        Dim src_dataset As DataSet = New DataSet()
        Dim dest_dataset As DataSet = New DataSet()
        Dim insert_dataset As DataSet = New DataSet()
        Dim update_dataset As DataTable = New DataTable()
        Dim newRow As DataRow
        Dim srcRows_schedule() As DataRow
        Dim srcRows_audit() As DataRow
        Try
            ' The source read passes True as a third argument that the destination read omits.
            ' Both results must hold tables named as_schedule and as_schedule_audit, because those
            ' tables are looked up by name below.
            src_dataset = src_pdo.getAsScheduleAndAuditDataset(asset_org_site, asset_uuid, True)
            dest_dataset = dest_pdo.getAsScheduleAndAuditDataset(asset_org_site, asset_uuid)
            ' Clone copies only the schema, so insert_dataset starts empty with the source's
            ' columns and table order.
            insert_dataset = src_dataset.Clone()

            If form_datasync_progress IsNot Nothing Then
                form_datasync_progress.LabelTask.Text = "Synchronizing Schedules"
                ' The maximum counts every source row in both tables, but the bar advances only
                ' for rows queued for insert, so it may stop short of full.
                form_datasync_progress.TaskProgressBar.Maximum = src_dataset.Tables("as_schedule").Rows.Count + src_dataset.Tables("as_schedule_audit").Rows.Count
                form_datasync_progress.TaskProgressBar.Value = 0
                Application.DoEvents()
            End If

            ' Synchronizing the as_schedule table
            For Each row As DataRow In src_dataset.Tables("as_schedule").Rows
                ' recordFound True means the row is absent from the destination and should be
                ' inserted. It becomes False when a destination row has the same as_schedule_id.
                ' If the destination table is empty, the lookup is skipped and every source row is
                ' queued.
                Dim recordFound = True
                If dest_dataset.Tables("as_schedule").Rows.Count > 0 Then
                    ' The id is concatenated unquoted, so id 42 gives the filter "as_schedule_id =
                    ' 42".
                    srcRows_schedule = dest_dataset.Tables("as_schedule").Select("as_schedule_id = " & row("as_schedule_id"))
                    If srcRows_schedule.Length > 0 Then
                        recordFound = False
                    End If
                End If

                If recordFound Then
                    Dim col_name As String
                    newRow = insert_dataset.Tables("as_schedule").NewRow()
                    For i = 0 To insert_dataset.Tables("as_schedule").Columns.Count - 1
                        col_name = insert_dataset.Tables("as_schedule").Columns(i).ColumnName

                        ' Only columns that also exist on the destination's first table are
                        ' copied. Any other columns stay unset in the new row.
                        If dest_dataset.Tables(0).Columns.Contains(col_name) Then
                            newRow(col_name) = row(col_name)
                        End If
                        Application.DoEvents()
                    Next
                    insert_dataset.Tables("as_schedule").Rows.Add(newRow)
                    ' The Value < Maximum guard stops the increment from pushing the bar past its
                    ' maximum, which a ProgressBar rejects with an exception.
                    If form_datasync_progress IsNot Nothing AndAlso form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then
                        form_datasync_progress.TaskProgressBar.Value += 1
                    End If
                    Application.DoEvents()
                End If
            Next

            ' Synchronizing the as_schedule_audit table
            For Each row As DataRow In src_dataset.Tables("as_schedule_audit").Rows
                Dim recordFound = True
                If dest_dataset.Tables("as_schedule_audit").Rows.Count > 0 Then
                    ' Audit rows are matched on msg_UUID as a quoted string, unlike the unquoted
                    ' numeric schedule id.
                    srcRows_audit = dest_dataset.Tables("as_schedule_audit").Select("msg_UUID = '" & row("msg_UUID").ToString & "'")
                    If srcRows_audit.Length > 0 Then
                        recordFound = False
                    End If
                End If

                If recordFound Then
                    Dim col_name As String
                    newRow = insert_dataset.Tables("as_schedule_audit").NewRow()

                    For i = 0 To insert_dataset.Tables("as_schedule_audit").Columns.Count - 1
                        col_name = insert_dataset.Tables("as_schedule_audit").Columns(i).ColumnName
                        If dest_dataset.Tables("as_schedule_audit").Columns.Contains(col_name) Then
                            newRow(col_name) = row(col_name)
                        End If
                        Application.DoEvents()
                    Next

                    insert_dataset.Tables("as_schedule_audit").Rows.Add(newRow)
                    If form_datasync_progress IsNot Nothing AndAlso form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then
                        form_datasync_progress.TaskProgressBar.Value += 1
                    End If
                    Application.DoEvents()
                End If
            Next
            ' Synchronize scheduleAudits
            If insert_dataset.Tables(0).Rows.Count > 0 Or insert_dataset.Tables(1).Rows.Count > 0 Then

                If is_upSync = True Then
                    ' On up-sync, the queued rows pass 0 for lc_ispending through
                    ' General.setPending before they are sent.
                    Global.belmemex.util.General.setPending(insert_dataset, 0, "lc_ispending")
                End If

                ' The Boolean result is ignored. The up-sync cleanup below re-reads the
                ' destination instead of relying on it.
                transferScheduleAndAuditMessages(insert_dataset, dest_pdo)
            End If

            If is_upSync = True Then
                dest_dataset = dest_pdo.getAsScheduleAndAuditDataset(asset_org_site, asset_uuid)
                ' Remove the schedules that are no longer pending and not found on the destination.
                For Each row As DataRow In src_dataset.Tables("as_schedule").Rows
                    ' Rows with a null lc_IsPending are skipped. Only source schedules whose
                    ' lc_IsPending is 0 can be removed.
                    If Not (row("lc_IsPending") Is System.DBNull.Value) Then
                        If (row("lc_IsPending") = 0) Then

                            ' dest_dataset is read again after the transfer, so rows inserted by
                            ' this call count as present here.
                            srcRows_schedule = dest_dataset.Tables("as_schedule").Select("as_schedule_id = " & row("as_schedule_id"))
                            If srcRows_schedule.Length = 0 Then
                                ' A source schedule marked 0 that is still absent from the
                                ' destination after the transfer is deleted from the source by its
                                ' id.
                                src_pdo.removeAsScheduleBySchedID(row("as_schedule_id"))

                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ' The failure is logged for the asset under "schedule" with the exception message, and
            ' control returns normally to the caller.
            writeAssetToLog(asset_uuid, asset_org_site, "down", True, "schedule", ex.Message)
        End Try

    End Sub

    ' Insert into DB the schedule table
    Private Function transferScheduleAndAuditMessages(ByRef insert_schedule_dataset As DataSet, ByRef dest_pdo As Object) As Boolean
        ' Returns False without calling the destination when there is nothing to insert. The
        ' second table is read only if the dataset has one, but the first table must exist.
        Dim success = False
        If insert_schedule_dataset.Tables(0).Rows.Count > 0 OrElse (insert_schedule_dataset.Tables.Count > 1 AndAlso insert_schedule_dataset.Tables(1).Rows.Count > 0) Then
            ' The dataset name is set immediately before the destination's transfer call, which
            ' receives the whole dataset.
            insert_schedule_dataset.DataSetName = "insert_schedule_and_audit_msgs"
            success = dest_pdo.transferAsScheduleAndAuditMsg(insert_schedule_dataset)
        End If
        Return success
    End Function


    Public Sub upSyncSpaAlarmReg(ByRef src_pdo As Object, ByRef dest_pdo As Object, _
                                              asset_org_site As String, asset_uuid As String)
        ' This sub up-syncs the spa alarm registration table of the asset
        Dim update_dataset As DataSet = New DataSet()
        ' found_uuid starts as "-1". Unless the lookup below changes it, the comparison with 0
        ' converts the string to -1, and the down-sync path is taken.
        Dim found_uuid = "-1"
        ' The returned table is discarded; only found_uuid decides the branch below.
        dest_pdo.getSpaAlarmRegTableByAssetID(asset_org_site, asset_uuid, , True, found_uuid)

        If found_uuid = 0 Then
            update_dataset = src_pdo.getSpaAlarmRegTableByAssetID(asset_org_site, asset_uuid)
            ' The source registrations pass 0 for lc_ispending through setPending and are then
            ' sent to the destination.
            Global.belmemex.util.General.setPending(update_dataset, 0, "lc_ispending")
            transferSpaAlarmReg(dest_pdo, update_dataset)
        Else
            ' Otherwise the down-sync routine is called with dest_pdo and src_pdo in swapped
            ' positions and True as its last argument.
            downSyncSpaAlarmReg(dest_pdo, src_pdo, asset_org_site, asset_uuid, True)
        End If

        Application.DoEvents()
    End Sub
    Public Sub upSyncAssetMessages(ByRef src_pdo As Object, ByRef dest_pdo As Object, _
                                              asset_org_site As String, asset_uuid As String, _
                                              Optional ByVal form_datasync_progress As FormDataSyncProgress = Nothing)
        ' This sub up-syncs assed messages from DB-file to SCS-Data server.

        Dim dest_dataset As New DataSet
        Dim src_dataset As New DataSet
        Dim src_asset_messages_dataset As New DataSet
        Dim msg_blob_data_dataset As New DataSet
        Try

            ' A one-column Message table of msg_UUIDs serves as the id list that the source uses
            ' to return the full pending messages.
            src_asset_messages_dataset.Tables.Add("Message")
            src_asset_messages_dataset.Tables("Message").Columns.Add("msg_UUID")

            src_dataset = src_pdo.getAssetDataSyncMessageIDList(asset_org_site, , asset_uuid)
            dest_dataset = dest_pdo.getAssetDataSyncMessageIDList(asset_org_site, , asset_uuid)

            msg_blob_data_dataset = src_pdo.getMsgBlobDataListbyAsset(asset_org_site, asset_uuid)

            ' Source message ids are split by lc_IsPending. Rows with 1 are uploaded, while rows
            ' with 2 only add to the progress maximum. Blobs with lc_IsPending = 1 are the
            ' candidates for the blob upload below.
            Dim lc_pending_rows() As DataRow = src_dataset.Tables(0).Select("lc_IsPending = 1")
            Dim lc_skip_rows() As DataRow = src_dataset.Tables(0).Select("lc_IsPending = 2")
            Dim not_insync_msg_blobs As DataRow() = msg_blob_data_dataset.Tables(0).Select("lc_IsPending = 1")

            If form_datasync_progress IsNot Nothing Then
                form_datasync_progress.LabelTask.Text = "Uploading Message"
                form_datasync_progress.TaskProgressBar.Maximum = lc_pending_rows.Length + lc_skip_rows.Length + not_insync_msg_blobs.Length
                form_datasync_progress.TaskProgressBar.Value = 0
                Application.DoEvents()
            End If

            For Each row As DataRow In lc_pending_rows
                Dim newMsgRow As DataRow = src_asset_messages_dataset.Tables(0).NewRow
                newMsgRow("msg_UUID") = row("msg_UUID").ToString
                src_asset_messages_dataset.Tables(0).Rows.Add(newMsgRow)
                If form_datasync_progress IsNot Nothing AndAlso form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then
                    form_datasync_progress.TaskProgressBar.Value += 1
                End If
                Application.DoEvents()
            Next

            Dim mesage_dataset As DataSet

            Dim srcRows() As DataRow
            ' Messages are fetched and sent only when at least one is pending, which avoids an
            ' empty query against the source.
            If src_asset_messages_dataset.Tables(0).Rows.Count > 0 Then
                ' Get the messages of the pending message list
                mesage_dataset = New DataSet

                mesage_dataset = src_pdo.getMessageDatasetByMsgList(src_asset_messages_dataset)
                ' The fetched messages pass 0 for lc_ispending on their first table before the
                ' transfer.
                Global.belmemex.util.General.setPending(mesage_dataset, 0, "lc_ispending")

                ' Transfer
                transferMessage(mesage_dataset, dest_pdo, True, src_pdo)
            End If

            ' Re-read the blob list and the message list from the destination after the transfer
            Dim blob_data_dataset As New DataSet
            ' Reading the destination after transferMessage lets blobs of the messages just
            ' uploaded pass the existence check below.
            blob_data_dataset = dest_pdo.getMsgBlobDataListbyAsset(asset_org_site, asset_uuid)

            Dim blob_id_dataset As New DataSet
            blob_id_dataset = dest_pdo.getAssetDataSyncMessageIDList(asset_org_site, , asset_uuid)

            Dim srcID_Row() As DataRow
            For Each row As DataRow In not_insync_msg_blobs
                ' Cancellation is read from the class field _formSyncprogress, not from the
                ' form_datasync_progress parameter.
                If _formSyncprogress.isCancelled Then
                    Exit For
                End If
                ' A blob is sent only if its message exists on the destination and the destination
                ' has no blob with the same msg_UUID and msg_blob_data_id. A blob whose message is
                ' missing there is skipped in this pass.
                srcRows = blob_id_dataset.Tables(0).Select("msg_UUID = '" & row("msg_UUID").ToString() & "'")
                If srcRows.Length > 0 Then
                    srcID_Row = blob_data_dataset.Tables(0).Select("msg_UUID = '" & row("msg_UUID").ToString() & "' AND msg_blob_data_id = '" & row("msg_blob_data_id") & "'")
                    If srcID_Row.Length = 0 Then
                        transferMessageBlob(src_pdo, dest_pdo, CStr(row("msg_blob_data_id")))
                    End If
                End If

                If form_datasync_progress IsNot Nothing AndAlso form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then
                    form_datasync_progress.TaskProgressBar.Value += 1
                End If
                Application.DoEvents()
            Next
            If form_datasync_progress IsNot Nothing Then
                ' The bar is forced to full at the end, because skipped blobs and rows with
                ' lc_IsPending = 2 never advance it to the maximum.
                form_datasync_progress.TaskProgressBar.Value = form_datasync_progress.TaskProgressBar.Maximum
            End If
            Application.DoEvents()

        Catch ex As Exception
            ' Errors propagate to the caller, unlike the schedule sync, which logs them and
            ' continues.
            Throw ex
        End Try

    End Sub


End Class

End Namespace
