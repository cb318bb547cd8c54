' Downloads the selected assets from the network store into the local one, then copies schedule
' and audit rows between two stores. downSyncAssets reads the asset list kept on the instance and
' turns it into comma lists. It loads the parent segment rows for those assets from both stores.
' Then, asset by asset, it finds or creates a local virtual segment for the asset's site and runs
' the data, message, optional schedule and model syncs in that order. It checks the shared
' _formSyncprogress.isCancelled flag between steps. The Fill helpers replace the rows of a segment
' template before createSegment is called.
Option Compare Binary
Option Explicit On
Option Strict Off
Imports System.IO
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports belmemex.util
Imports Microsoft.VisualBasic
Imports belmemex.pdmalib.gds
Imports belmemex.pdmalib.StandardModel.StandardModel

Namespace belmemex.datasync
Partial Public Class NewSync
    ''' <summary>
    ''' Walks _dataSyncAssetList in index order. Assets missing from the network parent query only
    ''' update the progress display. Each failure adds the asset name to return_list_error_assets,
    ''' and the list is cleared if the failure happens after cancellation. With is_single_asset, the
    ''' index is moved to the entry matching selected_node and the loop ends after that one entry.
    ''' </summary>
    Public Sub downSyncAssets(ByRef return_list_error_assets As List(Of String),
                      Optional ByVal only_new_rows As Boolean = False,
                      Optional ByVal begin_test_gmt As String = "",
                      Optional ByVal end_test_gmt As String = "",
                      Optional ByVal baseline_only As Boolean = False,
                      Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing,
                      Optional ByVal is_single_asset As Boolean = False,
                      Optional ByVal selected_node As TreeNode = Nothing,
                      Optional ByVal get_test_event_raw_data As Boolean = True)
        Dim i As Integer
        Dim ao_db_site As String = ""
        Dim asset_db_id As String = ""
        Dim asset_name As String = ""
        Dim as_db_site As String = ""
        Dim as_db_id As String = ""
        Dim as_type_code As String = ""
        Dim seg_virtual_uuid As String = ""
        ' Reset after every processed entry, so one failure does not mark the entries that follow.
        Dim asset_has_error As Boolean = False
        Me._currentSyncMode = syncMode.downsync
        If form_datasync_progress Is Nothing = False Then
            If is_single_asset Then
                ' In single-asset mode only one entry advances the bar, so its range is 0 to 1.
                form_datasync_progress.AssetProgressBar.Maximum = 1
            Else
                form_datasync_progress.AssetProgressBar.Maximum = Me._dataSyncAssetList.Count
            End If
            form_datasync_progress.AssetProgressBar.Value = 0
            Application.DoEvents()
        End If
        Dim segmetn_site_list As String = ""
        Dim asset_list As String = ""
        Dim sda As NodeTagData
        ' Both parent queries below take the same two lists, so the network and local datasets
        ' cover the same assets.
        getSegmentAndAssetListsFromTreeView(segmetn_site_list, asset_list)
        Me._networkAssetAndSegmentListDS = Me._networkPDO.getBelmeMexAssetParentsByAssetList(segmetn_site_list, asset_list)
        Me._localAssetAndSegmentListDS = Me._localPDO.getBelmeMexAssetParentsByAssetList(segmetn_site_list, asset_list)
        For i = 0 To Me._dataSyncAssetList.Count - 1
            sda = Me._dataSyncAssetList.Item(i)

            ' An asset the network query did not return gets no local changes. The bar is set
            ' directly to j = i + 1 only while that stays within Maximum; with Maximum 1 in
            ' single-asset mode, only i = 0 can move it.
            If Me._networkAssetAndSegmentListDS.Tables(0).Select(String.Format("asset_UUID='{0}'", sda.Id)).Length = 0 Then
                Dim j As Integer = i + 1
                If form_datasync_progress Is Nothing = False Then
                    form_datasync_progress.LabelAsset.Text = MultiLang.TranslateFormat("Skipping Asset - {0} ...", Me._dataSyncAssetList.Item(i).name)
                    form_datasync_progress.statusLabel.Text = MultiLang.TranslateFormat("Down syncing asset {0} of {1}", j, Me._dataSyncAssetList.Count)
                    If j <= form_datasync_progress.AssetProgressBar.Maximum Then
                        form_datasync_progress.AssetProgressBar.Value = j
                    End If
                End If
                Application.DoEvents()
            Else
                If is_single_asset Then
                    ' Moves i forward to the entry whose Id equals the selected node's tag id. If
                    ' no later entry matches, the loop exits and nothing is synced.
                    While Not Me._dataSyncAssetList.Item(i).Id = selected_node.Tag.id
                        If i + 1 <= Me._dataSyncAssetList.Count - 1 Then
                            i += 1
                        Else
                            Exit For
                        End If
                    End While
                End If
                ' Read again because the While above may have moved i.
                sda = Me._dataSyncAssetList.Item(i)


                If form_datasync_progress Is Nothing = False Then
                    If is_single_asset Then
                        form_datasync_progress.statusLabel.Text = MultiLang.Translate("Down syncing asset 1 of 1")
                    Else
                        If i + 1 <= Me._dataSyncAssetList.Count Then
                            form_datasync_progress.statusLabel.Text = MultiLang.TranslateFormat("Down syncing asset {0} of {1}", i + 1, Me._dataSyncAssetList.Count)
                        End If
                    End If
                End If
                ' Entries with deletePending skip all syncing, but they still reach the
                ' error-clearing step further down.
                If sda.deletePending = False Then


                    ao_db_site = sda.siteCode
                    asset_db_id = sda.Id
                    asset_name = sda.name
                    as_db_site = sda.as_db_site
                    as_db_id = sda.as_db_id
                    as_type_code = sda.as_type_code


                    Dim org_site_code As String = sda.currentSite
                    Dim segment_name_path As String
                    Dim asset_rows() As DataRow = Me._networkAssetAndSegmentListDS.Tables(0).Select(String.Format("asset_UUID='{0}'", asset_db_id))
                    ' The path root is the user_tag_ident of the site row for the asset's
                    ' currentSite. This lookup is outside the Try below, so a missing site row
                    ' raises to the caller.
                    segment_name_path = Me._sitesDS.Tables("site").Select(String.Format("site_code='{0}'", org_site_code))(0)("user_tag_ident")

                    ' For example, a root of "PlantA" and a segment_name_path of "Area1\Line2"
                    ' combine to "PlantA\Area1\Line2".
                    segment_name_path = Path.Combine(segment_name_path, asset_rows(0)("segment_name_path"))


                    ' One virtual segment is kept per site in the local store. When none is found,
                    ' the template is filled and the segment is created in the local store.
                    Dim virtual_segment_rows() As DataRow = Me._localAssetAndSegmentListDS.Tables("segment").Select(String.Format("segment_site='{0}'", org_site_code))
                    If virtual_segment_rows.Length = 0 Then

                        Dim ds_new_segment As DataSet = New DataSet
                        Dim ds_temp_segment As DataSet = Me._networkPDO.getSegmentTemplate()

                        ' get the id for the site virtual
                        Dim site_virtual_uuid As String = getSiteVirtualSegment(Me._networkPDO, org_site_code)
                        ' The three helpers each clear and refill a different template table: the
                        ' segment itself, its parent link to the site's network virtual segment,
                        ' and its site membership.
                        FillOutLocalAssetsSegment(ds_temp_segment)
                        FillOutSegmentChild(ds_temp_segment, site_virtual_uuid)
                        FillOutSegmentOnSite(ds_temp_segment, org_site_code)


                        ' createSegment reports the new keys in the "keys" table of
                        ' ds_new_segment, and the first row's value is used as the new segment id.
                        Me._localPDO.createSegment(ds_temp_segment, ds_new_segment, org_site_code)
                        seg_virtual_uuid = ds_new_segment.Tables("keys").Rows(0)("value")
                        ' Values are assigned by column position, so this depends on the local
                        ' segment table's column order. The added row lets later assets of the
                        ' same site take the Else branch instead of creating another segment.
                        Me._localAssetAndSegmentListDS.Tables("segment").Rows.Add(org_site_code, seg_virtual_uuid)

                    Else
                        ' segment_uuid_path is split on backslashes and its first part is taken.
                        ' For example, "A1\B2\C3" yields "A1".
                        Dim temp_seg_uuid_path() As String = virtual_segment_rows(0)("segment_uuid_path").ToString.Split("\")
                        seg_virtual_uuid = temp_seg_uuid_path(0)

                    End If


                    ' An entry with an empty Id skips syncing but is still treated as error-free
                    ' below.
                    If asset_db_id <> "" Then
                        Try
                            If form_datasync_progress Is Nothing = False Then
                                form_datasync_progress.LabelAsset.Text = MultiLang.TranslateFormat("Synchronizing Asset - {0} ...", asset_name)
                            End If
                            Application.DoEvents()

                            ' The web-services and direct variants get identical arguments; the
                            ' connection token alone picks between them.
                            If Me._networkPDO.connectToken.IsWebServices Then
                                downSyncAssetDataViaWS(Me._networkPDO, Me._localPDO, ao_db_site, asset_db_id, as_db_site, as_db_id, as_type_code, org_site_code, seg_virtual_uuid, segment_name_path, begin_test_gmt, end_test_gmt, False, baseline_only, get_test_event_raw_data, form_datasync_progress)
                            Else
                                downSyncAssetData(Me._networkPDO, Me._localPDO, ao_db_site, asset_db_id, as_db_site, as_db_id, as_type_code, org_site_code, seg_virtual_uuid, segment_name_path, begin_test_gmt, end_test_gmt, False, baseline_only, get_test_event_raw_data, form_datasync_progress)
                            End If

                            ' Exit For leaves the remaining steps and entries. It also skips the
                            ' error-flag reset further down for this asset.
                            If Me._formSyncprogress.isCancelled Then
                                Exit For
                            End If
                            ' The last argument is the inverse of _downSyncMessage.
                            downSyncAssetMessages(Me._networkPDO, Me._localPDO, ao_db_site, asset_db_id, form_datasync_progress, Not (Me._downSyncMessage))

                            If Me._formSyncprogress.isCancelled Then
                                Exit For
                            End If

                            ' Both schedule calls run only when _downSyncSchedule is set. The
                            ' final False makes syncScheduleAndAuditMessagesTables skip the
                            ' pending reset and the source deletion it does on upsync.
                            If Me._downSyncSchedule Then
                                syncScheduleMessageData(Me._networkPDO, Me._localPDO, ao_db_site, asset_db_id, form_datasync_progress)
                                syncScheduleAndAuditMessagesTables(Me._networkPDO, Me._localPDO, ao_db_site, asset_db_id, form_datasync_progress, False)
                            End If

                            If Me._formSyncprogress.isCancelled Then
                                Exit For
                            End If

                            syncModel(Me._networkPDO, Me._localPDO, ao_db_site, asset_db_id, form_datasync_progress, False)
                            If Me._formSyncprogress.isCancelled Then
                                Exit For
                            End If
                            If form_datasync_progress Is Nothing = False Then
                                ' Counts only assets whose steps all finished; the task bar and
                                ' label are reset for the next asset.
                                form_datasync_progress.AssetProgressBar.Value = form_datasync_progress.AssetProgressBar.Value + 1
                                form_datasync_progress.TaskProgressBar.Value = 0
                                form_datasync_progress.LabelTask.Text = ""
                            End If
                            Application.DoEvents()

                            ' Set only after every step ran without an exception or a
                            ' cancellation.
                            sda.Populated = True
                        Catch ex As Exception
                            ' A failure after cancellation discards every collected name, so the
                            ' caller receives an empty list.
                            If Me._formSyncprogress.isCancelled Then
                                return_list_error_assets.Clear()
                            Else
                                return_list_error_assets.Add(asset_name)
                                asset_has_error = True
                                sda.errorAsset = True
                                Try
                                    ' Probes the network after a failure. A count of 0 cancels the
                                    ' whole run, and a failing probe cancels it and shows a
                                    ' message box. count is an Object, so the comparison with 0 is
                                    ' late-bound under Option Strict Off.
                                    Dim count As Object = Me._networkPDO.getAssetCount(ao_db_site, asset_db_id)
                                    If count = 0 Then
                                        Me._formSyncprogress.isCancelled = True
                                    End If
                                Catch ex1 As Exception
                                    Me._formSyncprogress.isCancelled = True
                                    MessageBox.Show(MultiLang.Translate("Network connection lost"))
                                End Try
                            End If
                        End Try

                    End If
                End If
                ' Clears the flag and log entry for every entry that did not fail here, including
                ' deletePending entries and entries with an empty Id.
                If Not asset_has_error Then
                    sda.errorAsset = False
                    removeErrorFromLog(sda.Id)
                End If
                asset_has_error = False
                If Me._formSyncprogress.isCancelled Then
                    Exit For
                End If
                ' In single-asset mode only the entry found by the While loop is processed.
                If is_single_asset = True Then
                    Exit For
                End If

            End If

        Next
    End Sub
    ''' <summary>
    ''' Leaves segment_children with exactly one row, which points at site_virtual_uuid with
    ''' ordering_seq 1. The dataset is changed in place.
    ''' </summary>
    Private Sub FillOutSegmentChild(ByRef new_segment_dataset As DataSet, ByVal site_virtual_uuid As String)
        new_segment_dataset.Tables("segment_children").Rows.Clear()
        Dim dr As DataRow = new_segment_dataset.Tables("segment_children").NewRow
        dr("segment_uuid") = site_virtual_uuid
        dr("ordering_seq") = 1
        dr("lc_top_sg") = 0
        dr("rstat_type_code") = 1
        dr("lc_ispending") = 0
        new_segment_dataset.Tables("segment_children").Rows.Add(dr)
    End Sub
    ''' <summary>
    ''' Leaves the site table with exactly one row for site_code, replacing any template rows.
    ''' </summary>
    Private Sub FillOutSegmentOnSite(ByRef new_segment_dataset As DataSet, ByRef site_code As String)
        new_segment_dataset.Tables("q_belmemex_sg_on_site_tmp").Rows.Clear()
        Dim dr As DataRow = new_segment_dataset.Tables("q_belmemex_sg_on_site_tmp").NewRow
        dr("site_code") = site_code
        dr("rstat_type_code") = 1
        dr("lc_ispending") = 0
        new_segment_dataset.Tables("q_belmemex_sg_on_site_tmp").Rows.Add(dr)
    End Sub
    ''' <summary>
    ''' Replaces any template rows with a single virtual segment named "Local Assets" owned by
    ''' BELMEMEX_SITE.
    ''' </summary>
    Private Sub FillOutLocalAssetsSegment(ByRef new_segment_dataset As DataSet)
        new_segment_dataset.Tables("q_belmemex_sg_tmp").Rows.Clear()
        Dim dr As DataRow = new_segment_dataset.Tables("q_belmemex_sg_tmp").NewRow
        dr("is_virtual") = "1"
        dr("sg_db_site") = BELMEMEX_SITE
        dr("sg_db_id") = 0
        dr("sg_type_code") = 1
        dr("segment_group_yn") = "N"
        dr("name") = "Local Assets"
        dr("user_tag_ident") = "Local Assets"
        dr("rstat_type_code") = 1
        dr("severity_rank") = -1
        dr("lc_IsPending") = 0
        new_segment_dataset.Tables("q_belmemex_sg_tmp").Rows.Add(dr)
    End Sub
    ''' <summary>
    ''' Both strings are reset first because they are ByRef. A site is appended only together with
    ''' its asset Id, so the two lists stay parallel. An Id already found in asset_list by Contains
    ''' is not added again.
    ''' </summary>
    Public Sub getSegmentAndAssetListsFromTreeView(ByRef segment_site_list As String, ByRef asset_list As String)
        Dim iloop As New Integer
        Dim sda As NodeTagData
        segment_site_list = "" : asset_list = ""
        For iloop = 0 To Me._dataSyncAssetList.Count - 1
            sda = Me._dataSyncAssetList(iloop)
            If asset_list.Contains(sda.Id) = False Then
                appendToStringWithComma(segment_site_list, sda.currentSite)
                appendToStringWithComma(asset_list, sda.Id)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds ds_for_insert from source schedule and audit rows that the destination lacks, then
    ''' transfers them in one call. On upsync it also clears pending flags before the transfer and
    ''' deletes source schedules the destination no longer has. Any exception is shown and logged,
    ''' not rethrown.
    ''' </summary>
    Public Sub syncScheduleAndAuditMessagesTables(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String, Optional ByVal form_datasync_progress As FormDataSyncProgress = Nothing, Optional ByVal is_upsync As Boolean = False)
        Dim src_ds As New DataSet
        Dim dest_ds As New DataSet
        Dim ds_for_insert As New DataSet
        Dim tbl_temp As New DataTable
        Try
            src_ds = src_pdo.getAsScheduleAndAuditDataset(asset_org_site, asset_uuid, True)
            dest_ds = dest_pdo.getAsScheduleAndAuditDataset(asset_org_site, asset_uuid)

            ' Clone copies only the schema, so ds_for_insert starts with the source tables and no
            ' rows.
            ds_for_insert = src_ds.Clone

            ' Do the same stuff as the two tables that are related to schedule:
            ' as_schedule, as_schedule_audit
            If Not form_datasync_progress Is Nothing Then
                form_datasync_progress.LabelTask.Text = "Synchronizing Schedules"

                ' The range is the total count of source rows in both tables. The bar only
                ' advances for copied rows, so it can stop short when the destination already
                ' holds some rows.
                form_datasync_progress.TaskProgressBar.Maximum = src_ds.Tables("as_schedule").Rows.Count + src_ds.Tables("as_schedule_audit").Rows.Count
                form_datasync_progress.TaskProgressBar.Value = 0
                Application.DoEvents()
            End If

            Dim rows() As DataRow
            ' When the destination already has schedules, only source rows whose id is not yet
            ' there are copied; when it has none, every source row is copied.
            If dest_ds.Tables("as_schedule").Rows.Count > 0 Then
                For Each row As DataRow In src_ds.Tables("as_schedule").Rows
                    ' Tables(0) is taken as as_schedule, and the id is concatenated unquoted, so
                    ' it is matched as a number. For example, id 42 gives "as_schedule_id = 42".
                    rows = dest_ds.Tables(0).Select("as_schedule_id = " & row("as_schedule_id"))
                    If rows.Length = 0 Then
                        Dim new_row As DataRow
                        new_row = ds_for_insert.Tables("as_schedule").NewRow()
                        Dim column As String
                        For j As Integer = 0 To ds_for_insert.Tables("as_schedule").Columns.Count - 1
                            column = ds_for_insert.Tables("as_schedule").Columns(j).ColumnName
                            ' Only columns that the destination table also has are copied; the
                            ' rest keep the new row's defaults.
                            If dest_ds.Tables(0).Columns.Contains(column) Then
                                new_row(column) = row(column)
                            End If
                            Application.DoEvents()
                        Next
                        ds_for_insert.Tables("as_schedule").Rows.Add(new_row)
                        If Not form_datasync_progress Is Nothing AndAlso form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then form_datasync_progress.TaskProgressBar.Value += 1
                        Application.DoEvents()
                    End If
                Next
            Else  ' empty destination dataset
                For Each row As DataRow In src_ds.Tables("as_schedule").Rows
                    Dim new_row As DataRow
                    new_row = ds_for_insert.Tables("as_schedule").NewRow()
                    Dim column As String
                    For j As Integer = 0 To ds_for_insert.Tables("as_schedule").Columns.Count - 1
                        column = ds_for_insert.Tables("as_schedule").Columns(j).ColumnName
                        ' ds_for_insert is a clone of src_ds, so every column passes this check
                        ' and the whole row is copied.
                        If src_ds.Tables("as_schedule").Columns.Contains(column) Then
                            new_row(column) = row(column)
                        End If
                        Application.DoEvents()
                    Next
                    ds_for_insert.Tables("as_schedule").Rows.Add(new_row)
                    If Not form_datasync_progress Is Nothing AndAlso form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then form_datasync_progress.TaskProgressBar.Value += 1
                    Application.DoEvents()
                Next
            End If


            If dest_ds.Tables("as_schedule_audit").Rows.Count > 0 Then
                For Each row As DataRow In src_ds.Tables("as_schedule_audit").Rows
                    ' Audit rows are matched by msg_UUID as a quoted string, unlike schedules,
                    ' which are matched by numeric id.
                    rows = dest_ds.Tables("as_schedule_audit").Select("msg_UUID = '" & row("msg_UUID").ToString & "'")
                    If rows.Length = 0 Then
                        Dim new_row As DataRow = ds_for_insert.Tables("as_schedule_audit").NewRow()
                        Dim column As String
                        For j As Integer = 0 To ds_for_insert.Tables("as_schedule_audit").Columns.Count - 1
                            column = ds_for_insert.Tables("as_schedule_audit").Columns(j).ColumnName
                            If dest_ds.Tables("as_schedule_audit").Columns.Contains(column) Then
                                new_row(column) = row(column)
                            End If
                            Application.DoEvents()
                        Next
                        ds_for_insert.Tables("as_schedule_audit").Rows.Add(new_row)
                        If Not form_datasync_progress Is Nothing AndAlso form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then form_datasync_progress.TaskProgressBar.Value += 1
                        Application.DoEvents()
                    End If
                Next
            Else  ' empty destination dataset
                For Each row As DataRow In src_ds.Tables("as_schedule_audit").Rows
                    Dim new_row As DataRow = ds_for_insert.Tables("as_schedule_audit").NewRow()
                    Dim column As String
                    For j As Integer = 0 To ds_for_insert.Tables("as_schedule_audit").Columns.Count - 1
                        column = ds_for_insert.Tables("as_schedule_audit").Columns(j).ColumnName
                        If src_ds.Tables("as_schedule_audit").Columns.Contains(column) Then
                            new_row(column) = row(column)
                        End If
                        Application.DoEvents()
                    Next
                    ds_for_insert.Tables("as_schedule_audit").Rows.Add(new_row)
                    If Not form_datasync_progress Is Nothing AndAlso form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then form_datasync_progress.TaskProgressBar.Value += 1
                    Application.DoEvents()
                Next
            End If

            ' Tables(0) and Tables(1) are taken as the schedule and audit tables. Nothing is
            ' transferred when both are empty.
            If ds_for_insert.Tables(0).Rows.Count > 0 Or ds_for_insert.Tables(1).Rows.Count > 0 Then
                If is_upsync Then
                    ' Runs only on upsync and before the transfer, so the rows the destination
                    ' receives carry the value set here in lc_ispending.
                    General.setPending(ds_for_insert, 0, "lc_ispending")
                End If
                transferScheduleAndAuditMessages(ds_for_insert, dest_pdo)
            End If
            ' On upsync, a source schedule that is not pending but is missing from the destination
            ' is removed from the source. dest_ds is read again after the transfer, so it holds the
            ' destination as it is after this run.
            If is_upsync Then
                dest_ds = dest_pdo.getAsScheduleAndAuditDataset(asset_org_site, asset_uuid)

                For Each row As DataRow In src_ds.Tables("as_schedule").Rows
                    If Not row("lc_IsPending") Is DBNull.Value Then
                        ' Rows whose lc_IsPending is null or non-zero are never removed.
                        If row("lc_IsPending") = 0 Then
                            rows = dest_ds.Tables("as_schedule").Select("as_schedule_id = " & row("as_schedule_id"))
                            ' Schedule was deleted. Remove it.
                            If rows.Length = 0 Then
                                src_pdo.removeAsScheduleBySchedID(row("as_schedule_id"))
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ' The log entry is written with direction "down" and category "schedule". The
            ' exception stops here, so downSyncAssets does not add this asset to its error list.
            writeAssetToLog(asset_uuid, asset_org_site, "down", True, "schedule", ex.Message)
        End Try
    End Sub
End Class
End Namespace
