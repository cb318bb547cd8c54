' Keeps an edited segment's EAM schedule links, measurement locations and asset flags in step with
' the asset type assigned to it, and builds the text box rows shown on the form's tabs.
' createEAMScheduleRoutine reads the EAM's segment connection info and then either unlinks
' schedules through removeEAMSchedule or attaches the segment to a route-based (multi_mode 3)
' schedule, with writes sent to PdO as datasets built from its templates.
' createSegmentMeasLocationDataset copies model measurement locations onto the segment once per
' asset type. The two AddTextBox routines lay out label, textbox and units rows whose NamePlateTag
' ties each box to a DataRow field for the attached handlers. GetSegmentValue and its sibling
' getters read row 0 of tables in _dsSegment and fall back to "" when the read fails.
Imports System.Drawing.Printing
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports belmemex.entities
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEditSegment
    Inherits BelmemexForm


    ''' <summary>
    ''' Decides, from the EAM's current connection info and the segment's earlier connections,
    ''' whether intended_segment_uuid leaves a schedule, keeps it or joins a route-based one. Any
    ''' exception, including Rows(0) on an empty connection table or a bad GUID string, is caught
    ''' and ends the routine, so steps already sent to PdO are not rolled back.
    ''' </summary>
    Private Sub createEAMScheduleRoutine(eam_uuid As String, intended_segment_uuid As String, prior_segment_connections_dataset As DataSet, segment_assigned_asset_type As String)
        Dim ds_segment_connection_info As DataSet
        Dim ds_belmemex_eam_schedule As DataSet

        Try
            '---get the connection list for this eam_uuid (effective date);
            '   returns the sch_configs (with config values N/A) configured for all segments.
            ds_segment_connection_info = PdO.getSegmentConnectionInfo(,
                                                                      eam_uuid)
            ' Template dataset whose q_belmemex_eam_schedule_on_segment table is filled further
            ' down when a new schedule link is created.
            ds_belmemex_eam_schedule = PdO.getEAMScheduleOnSegmentTemplate
            ' Despite its name, True here means the segment's schedule link must be removed.
            Dim same_belmemex_as_type As Boolean = False
            Dim eam_sched_seg_belmemex_as_type_id = ""
            ' The DBNull check comes first because assigning DBNull.Value to this inferred String
            ' variable would throw.
            If Not ds_segment_connection_info.Tables(0).Rows(0)("eam_sched_seg_belmemex_as_type_id") Is DBNull.Value Then
                eam_sched_seg_belmemex_as_type_id = ds_segment_connection_info.Tables(0).Rows(0)("eam_sched_seg_belmemex_as_type_id")
                If eam_sched_seg_belmemex_as_type_id.Trim <> "" Then
                    ' Exactly one of the two type ids being "4" counts as a mismatch. Either
                    ' direction sets same_belmemex_as_type, unlinks the schedule from
                    ' intended_segment_uuid and skips everything below.
                    If eam_sched_seg_belmemex_as_type_id = "4" And segment_assigned_asset_type <> "4" Then
                        'remove the eam sched on segment
                        same_belmemex_as_type = True
                    ElseIf segment_assigned_asset_type = "4" And eam_sched_seg_belmemex_as_type_id <> "4" Then
                        same_belmemex_as_type = True
                        'remove the eam sched on segment
                    End If
                    ' Example: schedule type "4" with segment type "2" removes the link named by
                    ' row 0's sched_config_uuid and returns; "2" with "3" falls through to the
                    ' multi-mode handling.
                    If same_belmemex_as_type Then
                        removeEAMSchedule(ds_segment_connection_info.Tables(0).Rows(0)("sched_config_uuid").ToString, intended_segment_uuid)
                        Return
                    End If
                End If
            End If

            'if the original setup is multi-mode==3 keep it unless the new asset is not route based
            Dim multi_mode_3_array As DataRow() = ds_segment_connection_info.Tables(0).Select("multi_mode=3")
            If multi_mode_3_array.Length > 0 Then ' if the original setup is multi-mode==3 keep it unless the new asset is not route based
                Dim multi_mode_3_sched_config_uuid = ""
                ' The earlier connections supply the route-based schedule this segment belonged
                ' to; its sched_config_uuid is the one re-attached below.
                Dim multi_mode_3_route_based_sched_row As DataRow() = prior_segment_connections_dataset.Tables(0).Select("multi_mode=3 and sched_config_uuid is not null")


                If multi_mode_3_route_based_sched_row.Length > 0 Then
                    multi_mode_3_sched_config_uuid = multi_mode_3_route_based_sched_row(0)("sched_config_uuid").ToString
                End If
                ' The array is reused to hold only the intended segment's own rows that carry a
                ' segment-level multi mode.
                multi_mode_3_array = ds_segment_connection_info.Tables(0).Select("segment_uuid = '" & intended_segment_uuid & "' and eam_sched_segment_multi_mode is not null")
                If multi_mode_3_array.Length > 0 Then
                    If multi_mode_3_array(0)("eam_sched_segment_multi_mode") = "1" Then '---for one shot (singular) schedule there is no assignment.
                        same_belmemex_as_type = True 'doesn't have a belmemex_as_type because it doesn't interact with an assset only 1 schedule on one segment.
                    Else
                        If multi_mode_3_route_based_sched_row.Length > 0 Then
                            ' Example: the earlier route schedule is A but the segment now sits on
                            ' schedule B, so B's link is removed below and A is re-added.
                            If multi_mode_3_array(0)("sched_config_uuid").ToString <> multi_mode_3_sched_config_uuid Then
                                same_belmemex_as_type = True 'we already have a route based sched record so don't process the rest of this segment.
                            End If
                        End If

                    End If
                End If
                If same_belmemex_as_type Then
                    If Not String.IsNullOrEmpty("sched_config_uuid") Then
                        ' Removes every row picked by the segment-specific Select above, not just
                        ' the first.
                        For Each rw As DataRow In multi_mode_3_array
                            removeEAMSchedule(rw("sched_config_uuid").ToString, rw("segment_uuid").ToString)
                        Next
                    End If
                End If
                ' With no earlier route-based schedule nothing is added, even when links were just
                ' removed.
                If multi_mode_3_sched_config_uuid <> "" Then
                    ' Clearing the template rows makes the create call carry only this one new
                    ' link.
                    ds_belmemex_eam_schedule.Tables("q_belmemex_eam_schedule_on_segment").Rows.Clear()
                    Dim new_row As DataRow = ds_belmemex_eam_schedule.Tables("q_belmemex_eam_schedule_on_segment").NewRow
                    ' Guid.Parse throws on a malformed uuid string, which the outer Catch absorbs
                    ' before anything is created.
                    new_row("sched_config_uuid") = System.Guid.Parse(multi_mode_3_sched_config_uuid)
                    new_row("segment_UUID") = System.Guid.Parse(intended_segment_uuid)
                    new_row("multi_mode") = "3"
                    new_row("belmemex_as_type_id") = segment_assigned_asset_type
                    ds_belmemex_eam_schedule.Tables("q_belmemex_eam_schedule_on_segment").Rows.Add(new_row)
                    PdO.createEAMScheduleOnSegment(ds_belmemex_eam_schedule) 'add a segment to the route based schedule
                End If
            Else
                ' No multi_mode 3 setup exists for this EAM, so any segment-level multi mode 3
                ' links left on the intended segment are removed.
                multi_mode_3_array = ds_segment_connection_info.Tables(0).Select("eam_sched_segment_multi_mode=3 and segment_uuid = '" & intended_segment_uuid & "'")
                If multi_mode_3_array.Length > 0 Then
                    'remove the schedules
                    For Each rw As DataRow In multi_mode_3_array
                        removeEAMSchedule(rw("sched_config_uuid").ToString, rw("segment_uuid").ToString)
                    Next
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a one-row dataset naming the (schedule, segment) pair and hands it to PdO for
    ''' removal. A non-GUID argument throws from Guid.Parse before any PdO call is made.
    ''' </summary>
    Private Sub removeEAMSchedule(schedule_config_uuid As String, segment_uuid As String)
        Dim ds_belmemex_eam_schedule As DataSet = PdO.getEAMScheduleOnSegmentTemplate
        Dim new_row As DataRow = ds_belmemex_eam_schedule.Tables("q_belmemex_eam_schedule_on_segment").NewRow
        new_row("sched_config_uuid") = System.Guid.Parse(schedule_config_uuid)
        new_row("segment_UUID") = System.Guid.Parse(segment_uuid)
        ds_belmemex_eam_schedule.Tables("q_belmemex_eam_schedule_on_segment").Rows.Add(new_row)
        PdO.removeEAMScheduleOnSegment(ds_belmemex_eam_schedule)
        ' Runs after each single removal, so a loop removing N links triggers N cleanup calls.
        PdO.removeFloatingEAMSchedules()
    End Sub

    ''' <summary>
    ''' Acts only when _segmentMeasLocationDS has no row for the selected asset type, so a second
    ''' call for the same type adds nothing; errors are shown through Debug.DisplayError.
    ''' </summary>
    Private Sub createSegmentMeasLocationDataset()
        Try
            Dim rows_array As DataRow() = _segmentMeasLocationDS.Tables(0).Select("belmemex_as_type_id='" + _selectedEAMBelmeMexAssetTypeID + "'")
            If rows_array.Length = 0 Then
                Dim ds_model_meas_locations As DataSet = PdO.getMeasLocationFieldsByBelmemexAssetType(_selectedEAMBelmeMexAssetTypeID)

                ' Clone copies the schema without rows, so the dataset sent to PdO holds only the
                ' newly built rows.
                Dim ds_segment_meas_locations As DataSet = _segmentMeasLocationDS.Clone
                ' One UTC timestamp is taken before the loop and shared by every new row.
                Dim mloc_gmt_last_updated As String = General.convertTestDateTimeStandardFormat(Now.ToUniversalTime, 0)
                For Each rw As DataRow In ds_model_meas_locations.Tables(0).Rows
                    Dim newDr As DataRow = ds_segment_meas_locations.Tables(0).NewRow
                    ' Each copied location gets its own new UUID while keeping the model's site,
                    ' id and type code.
                    newDr("UUID") = Guid.NewGuid.ToString
                    newDr("belmemex_as_type_id") = _selectedEAMBelmeMexAssetTypeID
                    newDr("ml_db_site") = rw("ml_db_site")
                    newDr("ml_db_id") = rw("ml_db_id")
                    newDr("ml_type_code") = rw("ml_type_code")
                    newDr("segment_uuid") = _segmentUUID
                    newDr("user_tag_ident") = rw("belmemex_ml_name")
                    newDr("lc_belmemex_mloc_id") = rw("belmemex_mloc_id")
                    newDr("lc_belmemex_as_sect_id") = rw("belmemex_as_sect_id")
                    newDr("gmt_last_updated") = mloc_gmt_last_updated
                    newDr("last_upd_db_site") = _segmentSite
                    newDr("last_upd_db_id") = "0"
                    newDr("rstat_type_code") = 1
                    newDr("lc_ispending") = "0"
                    ds_segment_meas_locations.Tables(0).Rows.Add(newDr)
                Next
                PdO.createSegmentMeasLocation(ds_segment_meas_locations)
                ' Reached only when createSegmentMeasLocation returns without throwing.
                setSegmentMeasLocationDataset()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Marks the form dirty only outside initialization, so selections made while the form loads
    ''' are not counted as user edits.
    ''' </summary>
    Private Sub EAMAssetAssignmentCB_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            If Not _initializing Then
                _dataChanged = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets _segmentHasAsset and the integer flag _assetHasDrive (1 or 0) from the segment's asset
    ''' list; on an exception both keep their previous values.
    ''' </summary>
    Private Sub setAssetOnSegmentGlobalVariables()
        Try

            Dim ds_assets_on_segment As DataSet = New DataSet
            ' The empty DataSet created above is replaced at once by the PdO result.
            ds_assets_on_segment = PdO.getAssetsOnSegmentList(_segmentSite, _segmentUUID)
            If ds_assets_on_segment.Tables(0).Rows.Count > 0 Then
                _segmentHasAsset = True
                ' Only the first asset row is checked. When it has no drive UUID, _assetHasDrive
                ' is set to 0.
                _assetHasDrive = If(ds_assets_on_segment.Tables(0).Rows(0)("drive_asset_UUID").ToString.Trim.Length > 0, 1, 0)
            Else
                _segmentHasAsset = False
                _assetHasDrive = 0
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Joins each SCM on the EAM to the global correction rows with the same slot, appending one
    ''' row per match to q_belmemex_scm_correction_info. Example: an SCM in slot "2" with three
    ''' global rows for slot "2" yields three correction rows sharing its serial number and physical
    ''' type. Any exception makes the result Nothing, so callers must check for it.
    ''' </summary>
    Private Function buildSCMCorrectionInfo(eam_uuid As String) As DataSet
        Dim ds_scm_corrections_all As DataSet = New DataSet
        Dim r_array As DataRow()
        Try
            ds_scm_corrections_all = PdO.getSCMCorrectionsTemplate(eam_uuid)
            For Each rw As DataRow In ds_scm_corrections_all.Tables("q_belmemex_scm_info_on_eam").Rows

                ' The slot value is placed between quotes, so the Select matches slots as text.
                r_array = ds_scm_corrections_all.Tables("q_belmemex_ref_belmemex_scm_global_correction_info").Select("slot='" & rw("slot").ToString & "'")
                For Each r As DataRow In r_array
                    Dim nr As DataRow = ds_scm_corrections_all.Tables("q_belmemex_scm_correction_info").NewRow
                    nr("scm_serial_number") = rw("scm_serial_number").ToString.Trim
                    nr("scm_physical_type") = rw("scm_physical_type").ToString.Trim
                    nr("slot") = (rw("slot").ToString.Trim)
                    nr("ts_nc_id") = r("ts_nc_id").ToString.Trim
                    nr("data_value") = r("data_value").ToString.Trim
                    ds_scm_corrections_all.Tables("q_belmemex_scm_correction_info").Rows.Add(nr)
                    ' DoEvents inside both loops keeps the window responsive and also lets other
                    ' queued events run while the dataset is half built.
                    Application.DoEvents()
                Next
                Application.DoEvents()
            Next

        Catch ex As Exception
            ds_scm_corrections_all = Nothing
        End Try

        Return ds_scm_corrections_all
    End Function
    ''' <summary>
    ''' Lays out one min–max row and keeps the two boxes in _driveMinFreqTB and _driveMaxFreqTB, so
    ''' a second call replaces those fields with the newer pair. Horizontal layout: label at x 30 to
    ''' 180, min box 190 to 240, dash 250 to 280, max box 290 to 340, units from 350. row_position
    ''' is ByRef and advances by 30.
    ''' </summary>
    Private Sub AddTextBoxRangeControlsToTab(
                                   label_text As String,
                                   units_text As String,
                                   field_name_min As String,
                                   min_data_val As String,
                                   field_name_max As String,
                                   max_data_val As String,
                                   tag_datarow As DataRow,
                                   current_tab_page As TabPage,
                                   ByRef row_position As Integer,
                                   is_required As Boolean, is_updateable As Boolean)

        Dim label As Label = New Label
        label.Text = label_text
        label.Location = New Point(30, row_position)
        label.Size = New Size(150, 16)

        Dim label_size As New Size(50, 16)

        _driveMinFreqTB = New TextBox
        _driveMinFreqTB.Location = New Point(label.Right + 10, row_position)
        _driveMinFreqTB.Text = min_data_val
        _driveMinFreqTB.Size = label_size
        _driveMinFreqTB.Name = "driveMinFreqTB"
        ' The tag ties the box to tag_datarow and field_name_min so the range handlers know which
        ' field to update.
        _driveMinFreqTB.Tag = New NamePlateTag
        _driveMinFreqTB.Tag.row = tag_datarow
        _driveMinFreqTB.Tag.field = field_name_min
        _driveMinFreqTB.Tag.required = is_required
        ' A read-only box never gets the Salmon highlight; required fields are highlighted only
        ' when editable.
        If is_updateable Then
            If is_required Then _driveMinFreqTB.BackColor = Color.Salmon
        Else
            _driveMinFreqTB.ReadOnly = True
        End If

        Dim min_label As New Label
        min_label.Text = "Min"
        ' The Min and Max captions sit 30 pixels below their boxes, the same step by which
        ' row_position is advanced at the end.
        min_label.Location = New Point(label.Right + 10, row_position + 30)
        min_label.Size = label_size
        min_label.TextAlign = ContentAlignment.MiddleCenter

        Dim dash_label As New Label
        dash_label.Text = "-"
        dash_label.Location = New Point(_driveMinFreqTB.Right + 10, row_position)
        dash_label.Size = New Size(30, 16)
        dash_label.TextAlign = ContentAlignment.MiddleCenter

        _driveMaxFreqTB = New TextBox
        _driveMaxFreqTB.Location = New Point(dash_label.Right + 10, row_position)
        _driveMaxFreqTB.Text = max_data_val
        _driveMaxFreqTB.Size = label_size
        _driveMaxFreqTB.Name = "driveMaxFreqTB"
        _driveMaxFreqTB.Tag = New NamePlateTag
        _driveMaxFreqTB.Tag.row = tag_datarow
        _driveMaxFreqTB.Tag.field = field_name_max
        _driveMaxFreqTB.Tag.required = is_required
        If is_updateable Then
            If is_required Then _driveMaxFreqTB.BackColor = Color.Salmon
        Else
            _driveMaxFreqTB.ReadOnly = True
        End If

        Dim max_label As New Label
        max_label.Text = "Max"
        max_label.Location = New Point(dash_label.Right + 10, row_position + 30)
        max_label.Size = label_size
        max_label.TextAlign = ContentAlignment.MiddleCenter

        Dim units_label As New Label
        units_label.Text = units_text
        units_label.Location = New Point(_driveMaxFreqTB.Right + 10, row_position)
        units_label.Size = New Size(40, 16)

        AddHandler _driveMinFreqTB.KeyUp, AddressOf NumericTextBoxRange_KeyUp
        AddHandler _driveMinFreqTB.KeyPress, AddressOf NumericTextBoxRange_KeyPress
        AddHandler _driveMinFreqTB.LostFocus, AddressOf NumericTextBoxRange_LostFocus
        AddHandler _driveMaxFreqTB.KeyUp, AddressOf NumericTextBoxRange_KeyUp
        AddHandler _driveMaxFreqTB.KeyPress, AddressOf NumericTextBoxRange_KeyPress
        AddHandler _driveMaxFreqTB.LostFocus, AddressOf NumericTextBoxRange_LostFocus

        current_tab_page.Controls.Add(label)
        current_tab_page.Controls.Add(_driveMinFreqTB)
        current_tab_page.Controls.Add(dash_label)
        current_tab_page.Controls.Add(_driveMaxFreqTB)
        current_tab_page.Controls.Add(units_label)
        current_tab_page.Controls.Add(min_label)
        current_tab_page.Controls.Add(max_label)

        row_position += 30

    End Sub
    ''' <summary>
    ''' Adds one labelled text box with units. row_position is ByVal here, unlike the range version,
    ''' so the caller must advance it itself.
    ''' </summary>
    Private Sub AddTextBoxControlsToTab(
                                   label_text As String,
                                   data_val As String,
                                   units_text As String,
                                   field_name As String,
                                   tag_datarow As DataRow,
                                   current_tab_page As TabPage,
                                   row_position As Integer,
                                   is_required As Boolean,
                                   is_updateable As Boolean,
                                   Optional is_numeric As Boolean = True,
                                   Optional decimal_point As Integer = 2,
                                   Optional maximum_text_length As Integer = 32)

        Dim label As Label = New Label
        label.Text = label_text
        label.Location = New Point(30, row_position)
        label.Size = New Size(150, 16)

        Dim control_textbox As TextBox
        control_textbox = New TextBox
        control_textbox.Location = New Point(label.Right + 10, row_position)
        control_textbox.Text = data_val
        If is_numeric Then
            ' For numeric fields the raw value set just above is replaced by the text from
            ' General.convertStringToDoubleString for decimal_point places.
            control_textbox.Text = General.convertStringToDoubleString(data_val, decimal_point)
        End If
        control_textbox.Size = New Size(150, 16)

        Dim units_label As New Label
        units_label.Text = units_text
        units_label.Location = New Point(control_textbox.Right + 10, row_position)
        units_label.Size = New Size(40, 16)

        ' Special cases are chosen by the label text itself, so renaming the caption "Location" or
        ' "Name" drops the tooltip or the error hint.
        If label_text = "Location" Then
            Dim tool_tip As New ToolTip
            ' The tooltip shows the display path from General.GetDisplayPathIncludingSegment for
            ' the parent segment.
            tool_tip.SetToolTip(control_textbox, General.GetDisplayPathIncludingSegment(PdO, _segmentSite, _parentSegmentUUID))
            ' 3276 milliseconds, about 3.3 seconds before the tooltip hides.
            tool_tip.AutoPopDelay = 3276 '-- milliseconds
        ElseIf label_text = "Name" Then
            ' For "Name" the error provider shows the translated list of characters the name must
            ' not contain.
            _txtBoxProvider.SetError(control_textbox, MultiLang.Translate("Invalid characters: ' "" < > | "))
        End If

        control_textbox.Tag = New NamePlateTag
        control_textbox.Tag.row = tag_datarow
        control_textbox.Tag.field = field_name
        control_textbox.Tag.required = is_required
        ' Decimal places and maximum length are kept in the tag, which the range version does not
        ' set, for use by the handlers.
        control_textbox.Tag.decimalPoint = decimal_point
        control_textbox.Tag.maximumTextLength = maximum_text_length
        If is_updateable Then
            If is_required Then control_textbox.BackColor = Color.Salmon
        Else
            control_textbox.ReadOnly = True
        End If

        current_tab_page.Controls.Add(label)
        ' The numeric handlers are attached only when is_numeric is True; text fields get the
        ' TextBoxSegment handlers instead.
        If is_numeric Then
            AddHandler control_textbox.KeyUp, AddressOf NumericTextBoxNumData_KeyUp
            AddHandler control_textbox.KeyPress, AddressOf NumericTextBoxNumData_KeyPress
            AddHandler control_textbox.LostFocus, AddressOf NumericTextBoxNumData_LostFocus
        Else
            AddHandler control_textbox.KeyUp, AddressOf TextBoxSegment_KeyUp
            AddHandler control_textbox.KeyPress, AddressOf TextBoxSegment_KeyPress
            AddHandler control_textbox.LostFocus, AddressOf TextBoxSegment_LostFocus
        End If
        current_tab_page.Controls.Add(control_textbox)
        current_tab_page.Controls.Add(units_label)
    End Sub

    ''' <summary>
    ''' Loads the segment afresh through PdO instead of reading _dsSegment; any failure, including
    ''' an empty segment table, is rethrown to the caller.
    ''' </summary>
    Private Function GetSegmentTypeCode(segment_uuid As String) As Integer
        Dim ds_segment As DataSet
        Dim sg_type_code As Integer

        Try
            ds_segment = PdO.getSegment(segment_uuid)
            sg_type_code = ds_segment.Tables("segment").Rows(0)("sg_type_code")
        Catch ex As Exception
            Throw ex
        End Try

        Return sg_type_code
    End Function

    ''' <summary>
    ''' Reads row 0 of _dsSegment's segment table; a missing column, an empty table or a DBNull
    ''' value falls into the Catch and yields "".
    ''' </summary>
    Private Function GetSegmentValue(field_name As String) As String
        Dim field_value As String

        Try
            field_value = _dsSegment.Tables("segment").Rows(0)(field_name)
        Catch
            field_value = ""
        End Try

        Return field_value
    End Function

    ''' <summary>
    ''' Checks both the row count and the column before reading, and trims the value; DBNull comes
    ''' back as "" through ToString.
    ''' </summary>
    Private Function GetDriveOnSegmentValue(field_name As String) As String
        Dim field_value As String = ""

        Try
            If _dsSegment.Tables("drive_on_segment").Rows.Count > 0 And _dsSegment.Tables("drive_on_segment").Columns.Contains(field_name) Then
                field_value = _dsSegment.Tables("drive_on_segment").Rows(0)(field_name).ToString.Trim
            End If
        Catch
            field_value = ""
        End Try

        Return field_value
    End Function


    ''' <summary>
    ''' Only the row count is checked, so an unknown column or a DBNull value reaches the Catch and
    ''' gives ""; the value is not trimmed.
    ''' </summary>
    Private Function GetSegmentRTDVValue(field_name As String) As String
        Dim field_value As String = ""

        Try
            If _dsSegment.Tables("segment_rt_dv").Rows.Count > 0 Then
                field_value = _dsSegment.Tables("segment_rt_dv").Rows(0)(field_name)
            End If
        Catch
            field_value = ""
        End Try

        Return field_value
    End Function

    ''' <summary>
    ''' Same pattern as the RT DV getter: row 0 of segment_rt_configs, with "" for no rows or any
    ''' failed read.
    ''' </summary>
    Private Function GetSegmentRTConfigs(field_name As String) As String
        Dim field_value As String = ""

        Try
            If _dsSegment.Tables("segment_rt_configs").Rows.Count > 0 Then
                field_value = _dsSegment.Tables("segment_rt_configs").Rows(0)(field_name)
            End If
        Catch
            field_value = ""
        End Try

        Return field_value
    End Function


End Class
End Namespace
