' Copies test events from one asset to another, and also offers a timed wait and a check for
' previously imported test data. MergeTest reads the event lists of both assets, and for each
' source event with no target event of the same test type and gmt_event it loads the event's full
' data set. It then moves the asset and measurement-location keys over to the target through the
' two assets' templates, adjusts spectral alarm regions and peaks for test type 15, and writes the
' result as a new test. Templates are reloaded only when the section or test type changes, so the
' method relies on visiting source events sorted by section and then by test type.
Imports belmemex.util

Partial Public Class clsImportExport

    ''' <summary>
    ''' The gmt_event argument is used only for the audit info written on each copied test, not for
    ''' choosing events. When a progress form is given, its bar is advanced once per source event,
    ''' whether or not that event is copied, so its Maximum must cover the source event count or
    ''' setting Value will throw.
    ''' </summary>
    Public Sub MergeTest(ByVal from_asset_org_site As String, ByVal from_asset_uuid As String, _
                         ByVal to_asset_org_site As String, ByVal to_asset_uuid As String, ByVal gmt_event As String, _
                         Optional ByRef progress_bar_container As FormImportExportProgress = Nothing)

        Dim from_data As New DataSet, to_data As New DataSet, db_data As New DataSet
        Dim from_data_temp As New DataSet, reg_data As New DataSet
        Dim meas_event_num_row As DataRow
        Dim meas_loc_rows() As DataRow, peak_row As DataRow, temp_row As DataRow
        Dim meas_loc_site As String, meas_loc_uuid As String, mloc_site As String, mloc_uuid As String
        Dim previous_t_type As Short = 0, previous_section_id As Short = 0

        from_data = _pdo.getTestEventsByAssetList(from_asset_org_site, from_asset_uuid)
        to_data = _pdo.getTestEventsByAssetList(to_asset_org_site, to_asset_uuid)

        ' Sorting groups events of the same section and type together, so the template cache
        ' works. For example, source events (section 1, type 15), (1, 15), (1, 20) load templates
        ' twice, not three times.
        For Each test_row As DataRow In from_data.Tables(0).Select("", "belmemex_as_sect_id ASC, test_type_id ASC")
            ' Matching uses test type and gmt_event only, not section, so any target event of that
            ' type at that time causes the source event to be skipped.
            meas_loc_rows = to_data.Tables(0).Select("(test_type_id = " & test_row("test_type_id") & ") " & _
                                                     "AND (gmt_event = '" & test_row("gmt_event") & "')")
            If Not progress_bar_container Is Nothing Then
                progress_bar_container.ProgressBar.Value = progress_bar_container.ProgressBar.Value + 1
                progress_bar_container.lblMessage.Text = MultiLang.Translate("Merging Test : ") & test_row("gmt_event") & "..."
                Application.DoEvents()
            End If
            ' Only unmatched events are copied; matched ones get nothing beyond the progress
            ' update.
            If meas_loc_rows.Length = 0 Then
                from_data_temp = _pdo.getRawTestDataSet(from_asset_org_site, from_asset_uuid, test_row("belmemex_as_sect_id"), test_row("test_type_id"), test_row("gmt_event"), , , , , True)
                If Not previous_t_type = test_row("test_type_id") Or Not previous_section_id = test_row("belmemex_as_sect_id") Then
                    If previous_t_type <> 0 Or previous_section_id <> 0 Then
                        db_data.Tables.Clear()
                        reg_data.Tables.Clear()
                    End If
                    ' db_data is the source asset's template and reg_data is the target's.
                    ' Locations are matched between them through belmemex_mloc_id.
                    db_data = _pdo.getBelmeMexTestTemplate(test_row("test_type_id"), test_row("belmemex_as_sect_id"), from_asset_uuid, from_asset_org_site)
                    reg_data = _pdo.getBelmeMexTestTemplate(test_row("test_type_id"), test_row("belmemex_as_sect_id"), to_asset_uuid, to_asset_org_site)
                End If
                ' The event header is expected to hold exactly the copied event in row 0; its
                ' asset keys are rewritten so the new test belongs to the target asset.
                from_data_temp.Tables("belmemex_test_event").Rows(0)("asset_org_site") = to_asset_org_site
                from_data_temp.Tables("belmemex_test_event").Rows(0)("asset_UUID") = to_asset_uuid
                ' trend/missing test event has fixed value for baseline
                from_data_temp.Tables("belmemex_test_event").Rows(0)("baseline") = False
                For Each meas_event_num_row In from_data_temp.Tables("belmemex_test_event_num_data").Rows
                    meas_event_num_row("asset_org_site") = to_asset_org_site
                    meas_event_num_row("asset_UUID") = to_asset_uuid
                Next

                ' Each location is mapped in two steps: source location to belmemex_mloc_id in
                ' db_data, then that id to the target location in reg_data. If either step finds
                ' no row, the (0) index raises an exception and the merge stops.
                For Each meas_event_num_row In from_data_temp.Tables("mevent_num_data").Rows
                    meas_loc_site = meas_event_num_row("meas_loc_site")
                    meas_loc_uuid = meas_event_num_row("meas_loc_UUID").ToString
                    meas_loc_rows = db_data.Tables("meas_event").Select("(meas_loc_site = '" & meas_loc_site & "') " & _
                                                                        "AND (meas_loc_UUID = '" & meas_loc_uuid & "')")
                    ' belmemex_mloc_id from the source template row is quoted as text in the
                    ' filter; the reused array now holds target template rows.
                    meas_loc_rows = reg_data.Tables("mevent_num_data").Select("belmemex_mloc_id = '" & meas_loc_rows(0)("belmemex_mloc_id") & "'")
                    mloc_site = meas_loc_rows(0)("meas_loc_site")
                    mloc_uuid = meas_loc_rows(0)("meas_loc_UUID").ToString

                    meas_event_num_row("meas_loc_site") = mloc_site
                    meas_event_num_row("meas_loc_UUID") = mloc_uuid
                    meas_loc_rows = from_data_temp.Tables("meas_event").Select("(meas_loc_site = '" & meas_loc_site & "') " & _
                                                                               "AND (meas_loc_UUID = '" & meas_loc_uuid & "')")
                    meas_loc_rows(0)("meas_loc_site") = mloc_site
                    meas_loc_rows(0)("meas_loc_UUID") = mloc_uuid
                Next

                ' Process Spectral Active Alarm Regions and Spectral Peaks
                If from_data_temp.Tables("belmemex_test_event").Rows(0)("test_type_id") = 15 Then
                    Dim reg_temp As New DataSet, to_reg_temp As New DataSet

                    ' Regions are copied only when the target asset has none. Every copied row
                    ' takes its alarm db and location from the first region row of the target
                    ' template, so all copied regions share one target location.
                    to_reg_temp = _pdo.getSpaAlarmReg(to_asset_org_site, to_asset_uuid)
                    If to_reg_temp.Tables("q_belmemex_spa_alarm_reg").Rows.Count = 0 Then
                        reg_temp = _pdo.getSpaAlarmReg(from_asset_org_site, from_asset_uuid)
                        If reg_temp.Tables("q_belmemex_spa_alarm_reg").Rows.Count > 0 Then
                            For Each temp_row In reg_temp.Tables("q_belmemex_spa_alarm_reg").Rows
                                temp_row("alarm_db_site") = reg_data.Tables("q_belmemex_spa_alarm_reg").Rows(0)("alarm_db_site")
                                temp_row("alarm_db_id") = reg_data.Tables("q_belmemex_spa_alarm_reg").Rows(0)("alarm_db_id")
                                temp_row("meas_loc_site") = reg_data.Tables("q_belmemex_spa_alarm_reg").Rows(0)("meas_loc_site")
                                temp_row("meas_loc_UUID") = reg_data.Tables("q_belmemex_spa_alarm_reg").Rows(0)("meas_loc_UUID").ToString
                            Next
                            ' The regions are created under the site code of the active selection.
                            Call _pdo.createSpaAlarmReg(reg_temp, , , _ui.activeSelection.site.site_code)
                        End If
                    End If
                    ' Every peak is repointed to the same first region row of the target template,
                    ' matching the regions copied above.
                    For Each temp_row In from_data_temp.Tables("q_belmemex_spa_peak").Rows
                        temp_row("alarm_db_site") = reg_data.Tables("q_belmemex_spa_alarm_reg").Rows(0)("alarm_db_site")
                        temp_row("alarm_db_id") = reg_data.Tables("q_belmemex_spa_alarm_reg").Rows(0)("alarm_db_id")
                        temp_row("meas_loc_site") = reg_data.Tables("q_belmemex_spa_alarm_reg").Rows(0)("meas_loc_site")
                        temp_row("meas_loc_UUID") = reg_data.Tables("q_belmemex_spa_alarm_reg").Rows(0)("meas_loc_UUID").ToString
                    Next
                    Dim peak_temp As New DataSet
                    If from_data_temp.Tables("q_belmemex_spa_peak").Rows.Count > 0 Then
                        peak_temp.Tables.Add("Peak")
                        peak_temp.Tables("Peak").Columns.Add("alarm_db_site")
                        peak_temp.Tables("Peak").Columns.Add("alarm_db_id")
                        peak_temp.Tables("Peak").Columns.Add("meas_loc_site")
                        peak_temp.Tables("Peak").Columns.Add("meas_loc_UUID")
                        peak_temp.Tables("Peak").Columns.Add("ordering_seq")

                        to_reg_temp.Tables.Clear()
                        to_reg_temp = _pdo.getSpaAlarmReg(to_asset_org_site, to_asset_uuid)
                        For Each peak_row In from_data_temp.Tables("q_belmemex_spa_peak").Rows
                            ' A peak is kept only if the target has a region with the same alarm
                            ' db, location and ordering_seq. For example, a peak with ordering_seq
                            ' 3 is queued for removal when the target regions have ordering_seq 1
                            ' and 2 only.
                            meas_loc_rows = to_reg_temp.Tables("q_belmemex_spa_alarm_reg").Select("(alarm_db_site = '" & peak_row("alarm_db_site") & "') " & _
                                                                                              "AND (alarm_db_id = " & peak_row("alarm_db_id") & ") " & _
                                                                                              "AND (meas_loc_site = '" & peak_row("meas_loc_site") & "') " & _
                                                                                              "AND (meas_loc_UUID = '" & peak_row("meas_loc_UUID").ToString & "') " & _
                                                                                              "AND (ordering_seq = " & peak_row("ordering_seq") & ")")
                            If meas_loc_rows.Length = 0 Then
                                ' add this peak to the delete list
                                temp_row = peak_temp.Tables("peak").NewRow
                                temp_row("alarm_db_site") = peak_row("alarm_db_site")
                                temp_row("alarm_db_id") = peak_row("alarm_db_id")
                                temp_row("meas_loc_site") = peak_row("meas_loc_site")
                                temp_row("meas_loc_UUID") = peak_row("meas_loc_UUID").ToString
                                temp_row("ordering_seq") = peak_row("ordering_seq")
                                peak_temp.Tables("peak").Rows.Add(temp_row)
                            End If
                        Next
                        For Each peak_row In peak_temp.Tables("Peak").Rows
                            ' The same five-key filter finds each queued peak again among the
                            ' copied peaks, because a queued row is a separate copy and not the
                            ' peak row itself.
                            meas_loc_rows = from_data_temp.Tables("q_belmemex_spa_peak").Select("(alarm_db_site = '" & peak_row("alarm_db_site") & "') " & _
                                                                                           "AND (alarm_db_id = " & peak_row("alarm_db_id") & ") " & _
                                                                                           "AND (meas_loc_site = '" & peak_row("meas_loc_site") & "') " & _
                                                                                           "AND (meas_loc_UUID ='" & peak_row("meas_loc_UUID").ToString & "') " & _
                                                                                           "AND (ordering_seq = " & peak_row("ordering_seq") & ")")
                            If meas_loc_rows.Length > 0 Then
                                meas_loc_rows(0).Delete()
                            End If
                        Next
                    End If
                End If
                ' The raw spectrum table appears only for some tests. Its locations are mapped in
                ' the same two steps as above, but against the raw-data table of the target
                ' template.
                If from_data_temp.Tables.Contains("belmemex_sp_raw_data") Then
                    For Each meas_event_num_row In from_data_temp.Tables("belmemex_sp_raw_data").Rows
                        meas_loc_site = meas_event_num_row("meas_loc_site")
                        meas_loc_uuid = meas_event_num_row("meas_loc_UUID").ToString
                        meas_loc_rows = db_data.Tables("meas_event").Select("(meas_loc_site = '" & meas_loc_site & "') " & _
                                                                            "AND (meas_loc_UUID = '" & meas_loc_uuid & "')")
                        meas_loc_rows = reg_data.Tables("belmemex_sp_raw_data").Select("belmemex_mloc_id = '" & meas_loc_rows(0)("belmemex_mloc_id") & "'")
                        mloc_site = meas_loc_rows(0)("meas_loc_site")
                        mloc_uuid = meas_loc_rows(0)("meas_loc_UUID").ToString

                        meas_event_num_row("meas_loc_site") = mloc_site
                        meas_event_num_row("meas_loc_UUID") = mloc_uuid

                        meas_loc_rows = from_data_temp.Tables("meas_event").Select("(meas_loc_site = '" & meas_loc_site & "') " & _
                                                                                   "AND (meas_loc_UUID = '" & meas_loc_uuid & "')")
                        If meas_loc_rows.Length > 0 Then
                            meas_loc_rows(0)("meas_loc_site") = mloc_site
                            meas_loc_rows(0)("meas_loc_UUID") = mloc_uuid
                        End If
                    Next
                End If
                ' This drops peaks marked deleted and resets every row state, so the data set
                ' holds only the final retargeted values when it is saved.
                from_data_temp.AcceptChanges()
                Call SetUpdateAuditInfo(_ui.activeselection.site.site_code, gmt_event, from_data_temp)
                Call _pdo.createTest(from_data_temp)
                ' The temp tables are cleared, and the section and type are recorded, so the next
                ' event with the same pair reuses the loaded templates.
                from_data_temp.Tables.Clear()
                previous_t_type = test_row("test_type_id")
                previous_section_id = test_row("belmemex_as_sect_id")
            End If
        Next

    End Sub

    ''' <summary>
    ''' Busy-waits while pumping window messages until the requested time has passed. A Short caps
    ''' the wait at 32767 ms, and a zero or negative value still runs DoEvents once.
    ''' </summary>
    Public Sub pause(ByRef milli_seconds As Short)
        Dim time1 As Date

        time1 = DateTime.Now.AddMilliseconds(CDbl(milli_seconds))
        Do
            Application.DoEvents()
        Loop Until DateTime.Compare(DateTime.Now, time1) >= 0
    End Sub

    ''' <summary>
    ''' Checks the first row of the first table for the four columns and non-null values, then asks
    ''' CheckIsTestDataExist whether data of this test type exists for that asset at LastGMTImport.
    ''' last_import_asset_name is set only when the answer is True. Any exception, such as an empty
    ''' table that makes Rows(0) throw, gives False.
    ''' </summary>
    Public Function CheckIsMIT1020TestDataExist(ByRef scv_data_dataset As DataSet, ByVal test_type_id As Integer, ByRef last_import_asset_name As String) As Boolean
        Dim is_data_exist As Boolean = False
        Try
            With scv_data_dataset.Tables(0).Columns
                ' Or evaluates every Contains call; any single missing column gives False before
                ' any row is read.
                If Not .Contains("LastGMTImport") Or Not .Contains("Asset_Org_Site") Or Not .Contains("Asset_UUID") Or Not .Contains("Asset_Name") Then Return False
            End With
            With scv_data_dataset.Tables(0).Rows(0)
                ' The columns were confirmed above, so these Item reads cannot fail on a missing
                ' column, only on a missing row.
                If .Item("LastGMTImport") Is DBNull.Value Or .Item("Asset_Org_Site") Is DBNull.Value Or .Item("Asset_UUID") Is DBNull.Value Or .Item("Asset_Name") Is DBNull.Value Then Return False
                is_data_exist = CheckIsTestDataExist(.Item("Asset_Org_Site"), .Item("Asset_UUID").ToString, .Item("LastGMTImport"), test_type_id)
                If is_data_exist = True Then
                    last_import_asset_name = .Item("Asset_Name")
                End If
            End With
            Return is_data_exist
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
