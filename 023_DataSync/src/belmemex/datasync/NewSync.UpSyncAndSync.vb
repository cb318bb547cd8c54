' Moves a single asset and its tests from one data store to another, and runs whole down-then-up
' synchronisations. The two stores are passed in as late-bound objects, so every data access goes
' through whatever methods they expose. The upload of an asset follows a fixed order: pending or
' deleted asset records first, then spa alarm registrations, then pending tests one at a time with
' verification and retry, then MTap data. Cancellation is read from the shared _formSyncprogress
' field between steps. Errors are logged and rethrown per asset, but are shown in a message box at
' the upSync level.
Imports belmemex.util
Imports pdmadatatransfer
Namespace belmemex.datasync
Partial Public Class NewSync

    ''' <summary>
    ''' Builds parallel ';'-separated lists that are appended to the ByRef arguments, one entry per
    ''' test that needs downloading. Example, with begin_test_gmt empty: section A with test type X
    ''' is in both stores and src_pdo's newest update T2 is greater than dest_pdo's T1, so it is
    ''' listed with minimum T1. Section B exists only in src_pdo, so it is listed with an empty
    ''' minimum. This gives "A;B" and a minimum list of "T1;". An exception while handling a row,
    ''' for example from Select, silently skips the rest of that row.
    ''' </summary>
    Public Function buildTestListsToDownload(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal begin_test_gmt As String, ByVal end_test_gmt As String, ByRef belmemex_as_sect_id_list As String, ByRef test_type_id_list As String, ByRef min_gmt_last_updated_list As String, Optional ByRef max_gmt_last_updated_list As String = Nothing) _
         As Boolean
        ' The variable names are crossed: src_test_ds holds dest_pdo's data and dest_test_ds holds
        ' src_pdo's. The loop walks src_pdo's rows and looks each one up in dest_pdo's rows.
        Dim src_test_ds As DataSet = dest_pdo.getLastUpdatedTestEventsByAsset(asset_org_site, asset_uuid)
        Dim dest_test_ds As DataSet = src_pdo.getLastUpdatedTestEventsByAsset(asset_org_site, asset_uuid)
        Dim drsrc As DataRow()
        For Each rowDest As DataRow In dest_test_ds.Tables(0).Rows
            Try
                drsrc = src_test_ds.Tables(0).Select("belmemex_as_sect_id='" & rowDest.Item("belmemex_as_sect_id") & "' and test_type_id='" & rowDest.Item("test_type_id") & "'")
                Dim sync_this_test As Boolean = False

                If drsrc.Length > 0 Then
                    ' When a begin time is given, a matched test is always listed, and its minimum
                    ' is the larger of begin_test_gmt and dest_pdo's last update.
                    If begin_test_gmt <> "" Then
                        If begin_test_gmt > drsrc(0).Item("MaxOfgmt_last_updated") Then
                            sync_this_test = True

                            min_gmt_last_updated_list = min_gmt_last_updated_list & begin_test_gmt & ";"
                        Else
                            sync_this_test = True
                            min_gmt_last_updated_list = min_gmt_last_updated_list & drsrc(0).Item("MaxOfgmt_last_updated") & ";"
                        End If
                    Else
                        ' Without a begin time, a matched test is listed only when src_pdo holds a
                        ' newer update than dest_pdo.
                        If rowDest.Item("MaxOfgmt_last_updated") > drsrc(0).Item("MaxOfgmt_last_updated") Then
                            sync_this_test = True
                            min_gmt_last_updated_list = min_gmt_last_updated_list & drsrc(0).Item("MaxOfgmt_last_updated") & ";"

                        End If
                    End If
                Else
                    ' A test missing from dest_pdo is always listed. Its minimum is the begin
                    ' time, or an empty entry so that the lists stay aligned by position.
                    sync_this_test = True
                    If begin_test_gmt <> "" Then
                        min_gmt_last_updated_list = min_gmt_last_updated_list & begin_test_gmt & ";"
                    Else
                        min_gmt_last_updated_list = min_gmt_last_updated_list & ";"
                    End If

                End If
                If sync_this_test = True Then

                    belmemex_as_sect_id_list = belmemex_as_sect_id_list & rowDest.Item("belmemex_as_sect_id") & ";"
                    test_type_id_list = test_type_id_list & rowDest.Item("test_type_id") & ";"
                    ' The max list gets entries only when end_test_gmt is non-empty, so it is
                    ' either aligned with the other lists or left untouched.
                    If end_test_gmt IsNot Nothing Then

                        If end_test_gmt <> "" Then
                            max_gmt_last_updated_list = max_gmt_last_updated_list & end_test_gmt & ";"
                        End If
                    End If

                End If
            Catch ex As Exception

            End Try
        Next
        ' Each list loses only its final ';'. The check uses the section list, since all lists
        ' gain their entries together.
        If belmemex_as_sect_id_list.EndsWith(";") Then
            belmemex_as_sect_id_list = Left(belmemex_as_sect_id_list, Len(belmemex_as_sect_id_list) - 1)
            test_type_id_list = Left(test_type_id_list, Len(test_type_id_list) - 1)
            min_gmt_last_updated_list = Left(min_gmt_last_updated_list, Len(min_gmt_last_updated_list) - 1)
            If max_gmt_last_updated_list <> "" Then
                max_gmt_last_updated_list = Left(max_gmt_last_updated_list, Len(max_gmt_last_updated_list) - 1)
            End If

        End If
    End Function

    ''' <summary>
    ''' Uploads one asset from src_pdo to dest_pdo. The asset record is copied only when
    ''' pending_only is set and the asset is either pending (lc_IsPending = 1) or deleted in
    ''' dest_pdo. Any failure is logged with table_error, test type and event time, then rethrown.
    ''' </summary>
    Public Sub upSyncAssetData(ByRef src_pdo As Object, ByRef dest_pdo As Object, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, Optional ByVal begin_test_gmt As String = "", Optional ByVal end_test_gmt As String = "", _
                               Optional ByVal pending_only As Boolean = False, Optional ByVal baseline_only As Boolean = False, Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing, Optional ByRef was_asset_newly_created As Boolean = True)
        Dim table_name As String = ""
        ' table_error names the stage for the log. It stays "asset" until the asset record is
        ' done, then becomes "test".
        Dim table_error As String = "asset"
        Dim test_type_id As String = ""
        Dim gmt_event As String = ""

        Dim dsData As DataSet = Nothing
        Dim ds_sect_data As New DataSet
        Dim is_deleted_asset_moved_to_asset_folder As Boolean = False
        Dim is_asset_moved_to_new_folder As Boolean = False
        Dim asset_exists_int As Integer = -1

        Try
            If _formSyncprogress.isCancelled = True Then
                Exit Sub
            End If

            If pending_only = True Then
                dsData = src_pdo.getRawAssetDataSet(asset_org_site, asset_uuid)
                ' A non-pending asset that is not deleted in dest_pdo gets an empty DataSet here.
                ' No asset record is written for it.
                If dsData.Tables("asset").Rows(0).Item("lc_IsPending") = 1 Then

                    moveToNewAssetFolder(src_pdo, dest_pdo, dsData)
                    is_asset_moved_to_new_folder = True
                Else
                    If isDeletedAsset(dest_pdo, asset_org_site, asset_uuid) Then
                        moveToDeletedAssetFolder(src_pdo, dest_pdo, dsData)
                        is_deleted_asset_moved_to_asset_folder = True
                    Else
                        dsData = New DataSet
                    End If

                End If
                ' This is set from the folder move first. It is overwritten below once dest_pdo
                ' reports whether the asset already exists.
                was_asset_newly_created = is_asset_moved_to_new_folder

                If is_asset_moved_to_new_folder Or is_deleted_asset_moved_to_asset_folder Then
                    ' Clears the pending flag and lc_location before the record is written to
                    ' dest_pdo and written back to src_pdo.
                    General.setPending(dsData, 0, "lc_ispending")

                    If dsData.Tables.Count > 0 Then
                        If dsData.Tables("asset").Columns.Contains("lc_location") Then
                            dsData.Tables("asset").Rows(0).Item("lc_location") = ""
                        End If
                    End If

                    If _formSyncprogress.isCancelled = True Then
                        Exit Sub
                    End If
                    asset_exists_int = dest_pdo.getAssetCount(asset_org_site, asset_uuid)

                    If asset_exists_int > 0 Then
                        was_asset_newly_created = False
                        If dsData.Tables.Count > 0 Then
                            ' An existing asset is edited unless its lc_IsPending value is 2. A
                            ' missing asset is inserted raw instead.
                            If dsData.Tables("asset").Rows(0).Item("lc_IsPending") <> 2 Then
                                dest_pdo.editAsset(dsData)
                            End If

                        End If
                    Else
                        was_asset_newly_created = True
                        dest_pdo.insertRawAsset(dsData)
                    End If


                    If _clearDeletedAssets And is_deleted_asset_moved_to_asset_folder = True Then
                        dsData.Tables("asset").Rows(0).Item("rstat_type_code") = "2"

                    End If
                    ' Writes the adjusted record back to the source. When _clearDeletedAssets
                    ' applies to a deleted asset, its rstat_type_code is set to "2" first.
                    src_pdo.editAsset(dsData)


                End If
            End If

            table_error = "test"

            If _formSyncprogress.isCancelled = True Then
                Exit Sub
            End If


            ' Spa alarm registrations and, at the end, MTap data are synced on every call, whether
            ' or not pending_only is set.
            Call upSyncSpaAlarmReg(src_pdo, dest_pdo, asset_org_site, asset_uuid)

            If pending_only = True Then

                ds_sect_data = src_pdo.getTestEventsByAssetList(asset_org_site, asset_uuid, , , , , , , , , , pending_only)

                If form_datasync_progress IsNot Nothing Then
                    form_datasync_progress.TaskProgressBar.Maximum = ds_sect_data.Tables(0).Rows.Count
                    form_datasync_progress.TaskProgressBar.Value = 0
                End If
                For Each row As DataRow In ds_sect_data.Tables(0).Rows
                    Dim attempt_count As Integer = 1
                    Dim not_complete As Boolean = True

                    If _formSyncprogress.isCancelled = True Then
                        Exit Sub
                    End If
                    ' Each test is retried until dest_pdo holds a complete copy. For example, with
                    ' _maxUpsyncTestAttempts = 3, attempts 1, 2 and 3 run; after the third failure
                    ' attempt_count becomes 4 and the loop stops. That last partial copy has
                    ' already been deleted by then.
                    Do While not_complete
                        test_type_id = row.Item("test_type_id")
                        gmt_event = row.Item("gmt_event")
                        If form_datasync_progress IsNot Nothing Then
                            form_datasync_progress.LabelTask.Text = MultiLang.TranslateFormat("Uploading {0}", row.Item("test_name"))
                            Application.DoEvents()
                        End If
                        If _formSyncprogress.isCancelled = True Then
                            Exit Sub
                        End If
                        syncAssetTestEventData(src_pdo, dest_pdo, asset_org_site, asset_uuid, row.Item("belmemex_as_sect_id"), row.Item("test_type_id"), row.Item("gmt_event"), pending_only, "", True)
                        If _formSyncprogress.isCancelled = True Then
                            Exit Sub
                        End If
                        'now handle the scalar spa data
                        If row.Item("test_type_id") = TEST_TYPE_DEMOD Then
                            ' Demodulation tests also carry a spa peak, which is synced separately
                            ' from the test event data.
                            syncAssetTestSpaPeak(src_pdo, dest_pdo, asset_org_site, asset_uuid, row.Item("gmt_event"), True) 'sync the spa peak

                        End If


                        ' The check runs against dest_pdo, so it verifies what was just written.
                        ' The result of the deletion is not examined.
                        not_complete = Not doesDBHaveValidExistingTest(dest_pdo, asset_uuid, row.Item("gmt_event"))

                        If not_complete = True Then
                            deleteTestByTestEvent(dest_pdo, asset_uuid, row.Item("gmt_event"))

                        End If
                        attempt_count = attempt_count + 1
                        If attempt_count > _maxUpsyncTestAttempts Then
                            not_complete = False
                        End If

                    Loop
                    If form_datasync_progress IsNot Nothing Then
                        If form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then
                            form_datasync_progress.TaskProgressBar.Value = form_datasync_progress.TaskProgressBar.Value + 1
                        End If

                        Application.DoEvents()
                    End If
                    ' Cleared so that a failure in a later step is not logged against an already
                    ' finished test's event.
                    gmt_event = ""

                Next
            End If
            syncMTapData(src_pdo, dest_pdo, asset_org_site, asset_uuid, True, True)


        Catch ex As Exception
            writeAssetToLog(asset_uuid, asset_org_site, "up", True, table_error, test_type_id & "|" & gmt_event & "|" & ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' A test is valid only when every summary table has rows. The exception is q_belmemex_spa_peak,
    ''' which may be empty. Any exception counts as invalid, which leads to deletion and a retry.
    ''' </summary>
    Private Function doesDBHaveValidExistingTest(ByRef src_pdl As Object, ByVal asset_uuid As String, ByVal gmt_event As String) As Boolean
        Dim test_exists As Boolean = True

        Dim ds As DataSet = New DataSet
        Try
            ' Every table in the summary must have rows. The exception is q_belmemex_spa_peak,
            ' because tests without a spa peak legitimately have none there.
            ds = src_pdl.getBelmeMexTestAndScalarEventSummary(asset_uuid, gmt_event)
            For Each t As DataTable In ds.Tables
                ' DoEvents keeps the progress form responsive while the summary tables are
                ' scanned.
                Application.DoEvents()
                If t.Rows.Count = 0 And Not t.TableName = "q_belmemex_spa_peak" Then
                    Return False
                End If

                Application.DoEvents()
            Next

        Catch ex As Exception
            Return False
        End Try
        Return test_exists
    End Function

    ''' <summary>
    ''' Removes the test, then reads the summary again. It reports success only when every table,
    ''' including q_belmemex_spa_peak, is empty. Any exception gives False.
    ''' </summary>
    Private Function deleteTestByTestEvent(ByRef src_pdl As Object, ByVal asset_uuid As String, ByVal gmt_event As String) As Boolean
        Dim test_deleted As Boolean = True

        Dim ds As DataSet = New DataSet
        Try
            src_pdl.removeTest(asset_uuid, gmt_event)

            ds = src_pdl.getBelmeMexTestAndScalarEventSummary(asset_uuid, gmt_event)
            For Each t As DataTable In ds.Tables
                Application.DoEvents()
                If t.Rows.Count > 0 Then
                    Return False
                End If

                Application.DoEvents()
            Next

        Catch ex As Exception
            Return False
        End Try
        Return test_deleted
    End Function
    ''' <summary>
    ''' Runs the agent profile upload, the last-sync error check and the asset upload in that order.
    ''' It then records the sync time in Req/sync_record.xml beside the assembly. If any step
    ''' throws, the history is not written, and the error is shown in a message box instead of being
    ''' rethrown.
    ''' </summary>
    Public Sub upSync(Optional ByVal begin_test_gmt As String = "", Optional ByVal end_test_gmt As String = "", Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing, Optional ByVal is_single_asset As Boolean = False, Optional ByVal selected_node As TreeNode = Nothing)
        'copy the config files
        Try
            Call upSyncAgentProfile() 'sync the config files
            errorCheckLastSync("up")
            Call upSyncAssets(begin_test_gmt, end_test_gmt, form_datasync_progress, is_single_asset, selected_node)
            Dim sync_record_xml As String = System.IO.Path.Combine(_assemblylocation, "Req", "sync_record.xml")
            Dim gmt_time As String = General.getCurrentGMTFormat
            synchHistory.setSyncHistory(sync_record_xml, gmt_time, "-", "-")

        Catch ex As Exception
            MessageBox.Show(ex.Message & Chr(13) & Chr(10) & ex.StackTrace)
        End Try
    End Sub

    Public Sub sync(Optional ByVal begin_test_gmt As String = "", Optional ByVal end_test_gmt As String = "", Optional ByVal baseline_only As Boolean = False, Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing, Optional ByVal is_single_asset As Boolean = False, Optional ByVal selected_node As TreeNode = Nothing, Optional get_test_event_raw_data As Boolean = True)
        Try

            ' Downloads first, then uploads. The upload gets no begin or end time, so it is not
            ' limited to the download's time window. A download failure is rethrown and skips the
            ' upload. Upload errors are shown by upSync and do not reach the caller.
            Call downSync(begin_test_gmt, end_test_gmt, baseline_only, form_datasync_progress, False, is_single_asset, selected_node, get_test_event_raw_data)
            Call upSync(form_datasync_progress:=form_datasync_progress, is_single_asset:=is_single_asset, selected_node:=selected_node)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
End Class
End Namespace
