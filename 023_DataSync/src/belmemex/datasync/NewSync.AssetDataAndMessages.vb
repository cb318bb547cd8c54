' Copies one asset's data between two data layers, either source to destination or network to
' local. The data covers raw test events, messages with their blobs, and, on a download, the asset
' record, its alarm settings and its tests. downSyncAssetData is the main path: it writes the
' asset, then the alarm registrations, then asks buildTestListsToDownload which section and
' test-type pairs the local side lacks. It copies each matching test through
' syncAssetTestEventData. Message transfer compares the two sides' msg_UUID lists and copies only
' the missing messages. Option Strict Off is needed because every data layer is typed Object and
' called late-bound.
Option Strict Off
Imports belmemex.util

Namespace belmemex.datasync
Partial Public Class NewSync

    Private Sub displayError(ByVal ex As Exception, ByVal message As String)
        Debug.DisplayError(ex, message)
    End Sub

    ''' <summary>The agents' preferences (table agent_profile) go up with each upload, newer rows only.</summary>
    Private Sub upSyncAgentProfile()
        transferTableData(_localPDO, _networkPDO, "agent_profile")
    End Sub

    ''' <summary>
    ''' Copies one test of an asset (section, test type, time) from the source to the destination database as it is
    ''' stored (getRawTestDataSet), written there whole (createTest, forced); the source's pending flag is cleared on an
    ''' upload.
    ''' </summary>
    Public Sub syncAssetTestEventData(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String,
                                      ByVal belmemex_as_sect_id As String, ByVal test_type_id As String, ByVal gmt_event As String,
                                      Optional ByVal pending_only As Boolean = False, Optional ByVal gmt_last_updated As String = "",
                                      Optional ByVal is_upload As Boolean = False)
        ' The test is fetched by its full key. An invalid result means there is nothing to copy,
        ' and the method returns without writing.
        Dim test_dataset As DataSet = src_pdo.getRawTestDataSet(asset_org_site, asset_uuid, belmemex_as_sect_id, test_type_id, gmt_event)
        If Not General.isValidDataset(test_dataset) Then Exit Sub
        ' Either flag sets lc_ispending on the dataset before it is written to the destination. A
        ' download made with pending_only therefore arrives with the flag set as well. Both
        ' operands are evaluated because this is Or, not OrElse.
        If pending_only Or is_upload Then General.setPending(test_dataset, 0, "lc_ispending")
        dest_pdo.createTest(test_dataset, Nothing, True, False, 1, _updateLastGMTUpdated, asset_org_site)
    End Sub

    ''' <summary>
    ''' The messages of an asset that the destination does not hold yet (all types, or only msg_type_id), copied with
    ''' their attachments (blobs) when with_blobs.
    ''' </summary>
    Private Sub transferMissingAssetMessages(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String,
                                             ByVal msg_type_id As String, ByVal with_blobs As Boolean, ByVal form_datasync_progress As FormDataSyncProgress)
        ' Both ID lists use the same filter, so the comparison below matches like with like. An
        ' empty msg_type_id, as downSyncAssetMessages passes, takes every type.
        Dim src_list As DataSet = src_pdo.getAssetDataSyncMessageIDList(asset_org_site, , asset_uuid, msg_type_id)
        Dim dest_list As DataSet = dest_pdo.getAssetDataSyncMessageIDList(asset_org_site, , asset_uuid, msg_type_id)
        Dim missing As New DataSet
        missing.Tables.Add("Message").Columns.Add("msg_UUID")
        ' Each source ID is looked up in the destination list. For example, source A,B,C against
        ' destination A,C leaves only B in missing.
        For Each row As DataRow In src_list.Tables(0).Rows
            If dest_list.Tables(0).Select("msg_UUID = '" & row("msg_UUID").ToString & "'").Length = 0 Then
                missing.Tables(0).Rows.Add(row("msg_UUID").ToString)
            End If
        Next
        ' With nothing missing, no label is shown, no messages are fetched and no blobs are read.
        If missing.Tables(0).Rows.Count = 0 Then Exit Sub
        If form_datasync_progress IsNot Nothing Then
            form_datasync_progress.LabelTask.Text = MultiLang.Translate("Downloading Messages")
            ' DoEvents lets the new label repaint before the blocking fetch.
            Application.DoEvents()
        End If
        Dim message_dataset As DataSet = src_pdo.getMessageDatasetByMsgList(missing)
        General.setPending(message_dataset, 0, "lc_ispending")
        ' The messages are written with lc_ispending already set by the line above.
        transferMessage(message_dataset, dest_pdo, False)
        If with_blobs Then
            ' The blob list covers all of the asset's messages. The check below moves only the
            ' blobs of messages copied just now. Cancellation is read from the class's
            ' _formSyncprogress, not the progress form passed in.
            Dim blobs As DataSet = src_pdo.getMsgBlobDataListbyAsset(asset_org_site, asset_uuid)
            For Each row As DataRow In blobs.Tables(0).Rows
                If _formSyncprogress IsNot Nothing AndAlso _formSyncprogress.isCancelled Then Exit For
                If missing.Tables(0).Select("msg_UUID = '" & row("msg_UUID").ToString & "'").Length > 0 Then
                    transferMessageBlob(src_pdo, dest_pdo, CStr(row("msg_blob_data_id")))
                End If
            Next
        End If
    End Sub

    ''' <summary>The schedule messages (type MSG_TYPE_SCHEDULE) of an asset the destination lacks.</summary>
    Public Sub syncScheduleMessageData(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String,
                                       Optional ByVal form_datasync_progress As FormDataSyncProgress = Nothing)
        ' Whether blobs go along depends on the class-wide _syncMessageBlob setting, not on the
        ' caller.
        transferMissingAssetMessages(src_pdo, dest_pdo, asset_org_site, asset_uuid, MSG_TYPE_SCHEDULE, _syncMessageBlob, form_datasync_progress)
    End Sub

    ''' <summary>The messages of an asset brought down to the local database; none when skip_messages (messages not chosen).</summary>
    Public Sub downSyncAssetMessages(ByRef network_pdo As Object, ByRef local_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String,
                                     Optional ByVal form_datasync_progress As FormDataSyncProgress = Nothing, Optional ByVal skip_messages As Boolean = False)
        If skip_messages Then Exit Sub
        transferMissingAssetMessages(network_pdo, local_pdo, asset_org_site, asset_uuid, "", _syncMessageBlob, form_datasync_progress)
    End Sub

    ''' <summary>
    ''' Brings one asset down to the local database: the asset as stored on the network (its place there kept in
    ''' lc_location, segment_name_path), inserted or updated locally, its alarm settings, and the tests the local database
    ''' lacks in the date range (the baselines only when baseline_only).
    ''' </summary>
    Public Sub downSyncAssetData(ByRef network_pdo As Object, ByRef local_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String,
                                 ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal org_site_code As String,
                                 ByVal seg_virtual_uuid As String, ByVal segment_name_path As String, ByVal begin_test_gmt As String, ByVal end_test_gmt As String,
                                 ByVal pending_only As Boolean, ByVal baseline_only As Boolean, ByVal get_test_event_raw_data As Boolean,
                                 Optional ByVal form_datasync_progress As FormDataSyncProgress = Nothing)
        ' table_error names the step in progress, and test_type_id with gmt_event name the last
        ' test reached. The log at the catch reports all three.
        Dim table_error As String = "asset"
        Dim test_type_id As String = ""
        Dim gmt_event As String = ""
        Try
            Dim asset_dataset As DataSet = network_pdo.getRawAssetDataSet(asset_org_site, asset_uuid)
            General.setPending(asset_dataset, 0, "lc_ispending")
            ' When the column exists, the local copy records the asset's network location path in
            ' lc_location, replacing the stored value.
            If asset_dataset.Tables("asset").Columns.Contains("lc_location") Then
                asset_dataset.Tables("asset").Rows(0).Item("lc_location") = segment_name_path
            End If
            ' Update when the asset already exists locally, insert otherwise, so repeated
            ' down-syncs of the same asset do not fail on the insert.
            If local_pdo.getAssetCount(asset_org_site, asset_uuid) > 0 Then
                local_pdo.editAsset(asset_dataset)
            Else
                local_pdo.insertRawAsset(asset_dataset)
            End If

            table_error = "alarm"
            downSyncSpaAlarmReg(network_pdo, local_pdo, asset_org_site, asset_uuid)

            table_error = "test"
            Dim sect_list As String = "", type_list As String = "", min_list As String = "", max_list As String = ""
            ' The four lists come back filled, semicolon-separated and parallel: the k-th section
            ' goes with the k-th test type. An empty section list means nothing is to be
            ' downloaded, and the method returns after the alarm step.
            buildTestListsToDownload(network_pdo, local_pdo, asset_org_site, asset_uuid, begin_test_gmt, end_test_gmt, sect_list, type_list, min_list, max_list)
            If sect_list = "" Then Exit Sub
            ' baseline_only turns into the "1" filter; otherwise all test events of the asset are
            ' listed.
            Dim tests As DataSet = network_pdo.getTestEventsByAssetList(asset_org_site, asset_uuid, , If(baseline_only, "1", ""))
            If form_datasync_progress IsNot Nothing Then
                ' The bar's maximum counts every listed test. Each row advances it whether or not
                ' it is downloaded, so the bar reaches its end.
                form_datasync_progress.TaskProgressBar.Maximum = tests.Tables(0).Rows.Count
                form_datasync_progress.TaskProgressBar.Value = 0
            End If
            Dim sections As New List(Of String)(sect_list.Split(";"c))
            Dim types As New List(Of String)(type_list.Split(";"c))
            For Each row As DataRow In tests.Tables(0).Rows
                If _formSyncprogress IsNot Nothing AndAlso _formSyncprogress.isCancelled Then Exit Sub
                test_type_id = row("test_type_id").ToString
                gmt_event = row("gmt_event").ToString
                Dim wanted As Boolean = False
                ' A row is wanted only if its section and test type appear at the same position.
                ' For example, sections "S1;S2" with types "5;7" accept S2/7 but not S2/5.
                For k = 0 To sections.Count - 1
                    If sections(k) = row("belmemex_as_sect_id").ToString AndAlso types(k) = test_type_id Then wanted = True
                Next
                ' The bounds are compared as strings, so the range holds only for fixed-width
                ' timestamps written most significant part first. An empty bound leaves that side
                ' open.
                If wanted AndAlso (begin_test_gmt = "" OrElse gmt_event >= begin_test_gmt) AndAlso (end_test_gmt = "" OrElse gmt_event <= end_test_gmt) Then
                    If form_datasync_progress IsNot Nothing Then
                        form_datasync_progress.LabelTask.Text = MultiLang.TranslateFormat("Downloading {0}", row("test_name"))
                        Application.DoEvents()
                    End If
                    syncAssetTestEventData(network_pdo, local_pdo, asset_org_site, asset_uuid, row("belmemex_as_sect_id").ToString, test_type_id, gmt_event, pending_only)
                    ' A test of type TEST_TYPE_DEMOD also has syncAssetTestSpaPeak run for the
                    ' same event.
                    If test_type_id = TEST_TYPE_DEMOD Then syncAssetTestSpaPeak(network_pdo, local_pdo, asset_org_site, asset_uuid, gmt_event)
                End If
                ' The guard keeps Value from exceeding Maximum, which a ProgressBar rejects with
                ' an exception.
                If form_datasync_progress IsNot Nothing AndAlso form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then
                    form_datasync_progress.TaskProgressBar.Value += 1
                End If
            Next
        Catch ex As Exception
            ' The failing step and the test reached, as "type|gmt|message", are written to the
            ' asset's log. The rethrow then hands the error on to the caller.
            writeAssetToLog(asset_uuid, asset_org_site, "down", True, table_error, test_type_id & "|" & gmt_event & "|" & ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The same for a network data layer in web-services mode: the data layer sends each call to the web services
    ''' itself, so the steps are the same.
    ''' </summary>
    Public Sub downSyncAssetDataViaWS(ByRef network_pdo As Object, ByRef local_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String,
                                      ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal org_site_code As String,
                                      ByVal seg_virtual_uuid As String, ByVal segment_name_path As String, ByVal begin_test_gmt As String, ByVal end_test_gmt As String,
                                      ByVal pending_only As Boolean, ByVal baseline_only As Boolean, ByVal get_test_event_raw_data As Boolean,
                                      Optional ByVal form_datasync_progress As FormDataSyncProgress = Nothing)
        ' The call is passed on unchanged, because the data layer itself routes its calls to the
        ' web services.
        downSyncAssetData(network_pdo, local_pdo, asset_org_site, asset_uuid, as_db_site, as_db_id, as_type_code, org_site_code, seg_virtual_uuid,
                          segment_name_path, begin_test_gmt, end_test_gmt, pending_only, baseline_only, get_test_event_raw_data, form_datasync_progress)
    End Sub

End Class
End Namespace
