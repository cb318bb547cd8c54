' Fills one slot's header labels, sensor text boxes and combo boxes on a channel configuration
' form from DataTables the form holds. fillSlotFields walks the configuration rows for a slot and
' fills the sensor label and the test-section and application-type combos. Depending on
' application_type, it then builds the phase configuration, phase sequence, phase angle or missing
' currents combo for ts_nc_id 8, 9, 21 or 12. Each Build method loads the captions for its
' ts_nc_id from _dtListValues into that slot's combo, selects the caption whose ts_index matches
' the stored value, and sets a per-slot built flag. setDataSetChannelItemValue writes an edited
' value back to every channel item row of a slot in _scmConfigDS.
Imports BelmemexSQL.BLL
Imports System.Data.OleDb
Imports belmemex.util
Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits BelmemexForm

#Region "DataMember"

    ' booleans for built combos.

#End Region

#Region "Methods"

    ''' <summary>
    ''' Uses the first channel item row for the slot; if there is none, both labels read "N/A". When
    ''' application_type is "0", the labels come from the first row for the slot in
    ''' scm_on_channel_datatable: the description gets the model name and the type label gets the
    ''' physical name. Any other application type leaves the labels untouched. Any exception,
    ''' including one raised when no scm row matches the slot, is caught, and the labels keep
    ''' whatever text they had reached.
    ''' </summary>
    Private Sub setBlankSlotHeaders(slot_number As Integer, ByRef label_scm_desc As Label, ByRef label_scm_type As Label,
                              channel_item_datatable As DataTable, scm_on_channel_datatable As DataTable)
        Try
            Dim _dr_channel_item As DataRow = (From rows In channel_item_datatable.Rows
                                             Where rows("slot") = slot_number
                                             Select rows).FirstOrDefault
            If _dr_channel_item Is Nothing Then
                label_scm_desc.Text = "N/A"
                label_scm_type.Text = "N/A"
                Return
            End If
            If _dr_channel_item.Item("application_type") = "0" Then
                Dim _drow_result As DataRow = (From rows In scm_on_channel_datatable.Rows
                                                 Where rows("slot") = slot_number
                                                 Select rows).FirstOrDefault
                Dim _phy_name As String = CStr(_drow_result.Item("scm_physical_name"))
                Dim _presentation As String = CStr(_drow_result.Item("scm_model_name"))
                label_scm_desc.Text = _presentation
                label_scm_type.Text = _phy_name
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only the first row of the array is read, and an empty array leaves both labels unchanged.
    ''' The model name is read outside the Try, so an error reading it reaches the caller.
    ''' </summary>
    Private Sub setSCMSlotHeaders(ByRef label_scm_desc As Label, ByRef label_scm_type As Label,
                                  channel_config_datarow() As DataRow)
        If channel_config_datarow.Length > 0 Then
            label_scm_desc.Text = CStr(channel_config_datarow(0)("scm_model_name"))
            Try
                ' A DBNull physical name leaves the type label as it was, while a failed read or
                ' cast sets it to "N/A".
                If channel_config_datarow(0)("scm_physical_name") IsNot DBNull.Value Then
                    label_scm_type.Text = CStr(channel_config_datarow(0)("scm_physical_name"))
                End If
            Catch ex As Exception
                label_scm_type.Text = "N/A"
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The Select filter is built as "slot=3" for slot 3, and new_value is written into column_name
    ''' of every matching row. No matching rows means nothing changes. An error, such as an unknown
    ''' column or a value the column cannot hold, is swallowed and can leave earlier rows already
    ''' updated.
    ''' </summary>
    Private Sub setDataSetChannelItemValue(slot_number As Integer, column_name As String, new_value As String)
        Try
            Dim channel_item_rows() As DataRow = _scmConfigDS.Tables("q_belmemex_channel_items").Select("slot=" & CStr(slot_number))
            For Each drow As DataRow In channel_item_rows
                drow(column_name) = new_value
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reference-type arguments are changed in place, and channel_list_slot keeps growing across
    ''' calls with each distinct physical channel number. The four built flags are passed by value,
    ''' so a flag set by a Build method during this loop is not seen here. A repeated ts_nc_id row
    ''' therefore calls Build again, which adds no duplicate captions but reselects the stored
    ''' value.
    ''' </summary>
    Private Sub fillSlotFields(ByRef label_sensor As Label, ByRef combobox_application_type As ComboBox, ByRef combobox_test_section As ComboBox,
                               ByRef textbox_sensor_in_rating As TextBox, ByRef textbox_sensor_out_rating As TextBox, ByRef textbox_sensor_ratio As TextBox,
                               ByRef distinct_electric_types_list As List(Of String), ByRef channel_list_slot As List(Of Integer), ByRef distinct_names_list As List(Of String),
                               built_phase_config_combo As Boolean, built_phase_sequence_combo As Boolean, built_phase_angle_combo As Boolean, built_missing_currents_combo As Boolean,
                               slot_number As Integer, channel_config_datarow() As DataRow, distinct_electric_names As List(Of String), ByRef combo_missing_voltage As ComboBox,
                               ByRef pnl_combobox_panel As Panel)

        ' A row for slot_number must exist in _dtChannelItems, because the text boxes below index
        ' into it with no null check or Try.
        Dim sensor_on_slot As String

        ' Get the Sensor Type
        Dim _dr_result As DataRow = (From rows In _dtChannelItems.Rows
                                     Where rows("slot") = slot_number
                                     Select rows).FirstOrDefault

        ' Set Text for tb_input,tb_output,tb_ratio
        textbox_sensor_in_rating.Text = CStr(_dr_result.Item("sensor_input_rating"))
        textbox_sensor_out_rating.Text = CStr(_dr_result.Item("sensor_output_rating"))
        textbox_sensor_ratio.Text = CStr(_dr_result.Item("sensor_ratio"))

        ' Every configuration row for the slot is applied in turn. Later rows overwrite the sensor
        ' label, test section text and application type text, so the last row's values are the
        ' ones shown.
        For Each _dr_config As DataRow In channel_config_datarow

            ' Lets queued window messages run while the loop fills controls, so the form keeps
            ' repainting; other event handlers can also run between rows.
            Application.DoEvents()

            ' Records each physical channel only once, however many configuration rows share it.
            If Not channel_list_slot.Contains(CInt(_dr_config("physical_channel"))) Then
                channel_list_slot.Add(CInt(_dr_config("physical_channel")))
            End If

            ' Finds the "physical_channel" component row with the same phy_chan_scm_id. Such a row
            ' must exist, or the next line indexes into Nothing.
            Dim _dr_item As DataRow = (From rows In _dtChannelItems.Rows
                                       Where rows("phy_chan_scm_id") = CStr(_dr_config("phy_chan_scm_id")) AndAlso rows("component_name") = "physical_channel"
                                       Select rows).FirstOrDefault

            ' The sensor label changes only when the abbreviation is not DBNull, so a null value
            ' keeps the previous row's text.
            If _dr_item("engineering_unit_abbrev") IsNot DBNull.Value Then
                ' Assign the sensor name
                sensor_on_slot = _dr_item("engineering_unit_abbrev").ToString()
                label_sensor.Text = sensor_on_slot
            End If

            ' Assign the test section
            combobox_test_section.Text = _dr_config("belmemex_as_sect_name").ToString.Trim
            ' Add new name if missing.
            For Each distinct_name As String In distinct_names_list
                ' Adds each known section name once. Names containing "Drive" (case-sensitive
                ' match) are left out while _driveEnabled is False.
                If Not combobox_test_section.Items.Contains(distinct_name) Then
                    If distinct_name.Contains("Drive") AndAlso _driveEnabled = False Then
                        Continue For
                    End If
                    combobox_test_section.Items.Add(distinct_name)
                End If
            Next

            ' Find the correct application type result
            combobox_application_type.Text = _dr_config("application_name").ToString().Trim()
            ' Add the name if missing
            For Each itm As String In distinct_electric_names
                ' Adds any application name not yet in the list, so repeated calls do not
                ' duplicate items.
                If Not combobox_application_type.Items.Contains(itm) Then
                    combobox_application_type.Items.Add(itm)
                End If
            Next


            Dim number_of_phases As Integer = 0
            Dim _dr_channelcorr As DataRow = (From rows In _dtSCMCorrections.Rows
                                                Where rows("slot") = slot_number
                                                Select rows).FirstOrDefault

            If number_of_phases = 40 Or number_of_phases = 41 Then
                For Each itm As String In distinct_electric_types_list
                    If Not combobox_application_type.Items.Contains(itm) Then
                        combobox_application_type.Items.Add(itm)
                    End If
                Next
            End If

            ' Maps application_type to the combos that apply: "0" shows neither, "1" shows only
            ' the configuration group, and "2" or "3" show only the missing-phases group. Any
            ' other value keeps both. For example, "2" skips ts_nc_id 8, 9 and 21 and handles only
            ' 12.
            Dim show_config_combo As Boolean = True
            Dim show_missing_phases_combo As Boolean = True
            Select Case _dr_config("application_type").ToString()
                Case "0" 'NA
                    show_missing_phases_combo = False
                    show_config_combo = False
                Case "1" 'Motor
                    show_missing_phases_combo = False
                Case "2" ' Voltage
                    show_config_combo = False
                Case "3" ' Current
                    show_config_combo = False
            End Select


            If show_config_combo Then
                ' bring in the combo boxes.
                If _dr_config("ts_nc_id") = "8" AndAlso built_phase_config_combo = False Then
                    Dim _dr_config_data As DataRow = (From rows In _dtChannelNumData.Rows
                                                  Where rows("ts_nc_id") = _dr_config("ts_nc_id")
                                                  Select rows).FirstOrDefault
                    If Not IsNothing(_dr_config_data) Then
                        BuildPhaseConfigurationCombo(CStr(_dr_config("ts_nc_id")), CStr(_dr_config_data.Item("data_value")), slot_number)
                    End If
                End If
                ' ts_nc_id 9 feeds the phase sequence combo in the same way as 8 does above.
                If _dr_config("ts_nc_id") = "9" AndAlso built_phase_sequence_combo = False Then
                    Dim _dr_config_data As DataRow = (From rows In _dtChannelNumData.Rows
                                                  Where rows("ts_nc_id") = _dr_config("ts_nc_id")
                                                  Select rows).FirstOrDefault
                    If Not IsNothing(_dr_config_data) Then
                        BuildPhaseSequenceCombo(CStr(_dr_config("ts_nc_id")), CStr(_dr_config_data.Item("data_value")), slot_number)

                    End If
                End If
                ' ts_nc_id 21 feeds the phase angle combo in the same way.
                If _dr_config("ts_nc_id") = "21" AndAlso built_phase_angle_combo = False Then
                    Dim _dr_config_data As DataRow = (From rows In _dtChannelNumData.Rows
                                                      Where rows("ts_nc_id") = _dr_config("ts_nc_id")
                                                      Select rows).FirstOrDefault
                    If Not IsNothing(_dr_config_data) Then
                        BuildPhaseAngleCombo(CStr(_dr_config("ts_nc_id")), CStr(_dr_config_data.Item("data_value")), slot_number)
                    End If
                End If
            End If

            If show_missing_phases_combo Then
                ' These two changes run for every row in the missing-phases group, whether or not
                ' that row is ts_nc_id 12.
                combo_missing_voltage.Visible = False
                pnl_combobox_panel.BackColor = Color.Cyan
                If _dr_config("ts_nc_id") = "12" AndAlso built_missing_currents_combo = False Then
                    Dim _dr_config_data As DataRow = (From rows In _dtChannelNumData.Rows
                                                 Where rows("ts_nc_id") = _dr_config("ts_nc_id")
                                                 Select rows).FirstOrDefault
                    If Not IsNothing(_dr_config_data) Then
                        BuildMissingCurrentsCombo(CStr(_dr_config("ts_nc_id")), CStr(_dr_config_data.Item("data_value")), slot_number)
                    End If
                End If
            End If
            Application.DoEvents()

        Next


    End Sub

    ''' <summary>
    ''' Slots 1 to 4 each have their own combo and flag, and any other slot number does nothing and
    ''' sets no flag. Both ts_nc_id and index_val pass through CInt with no Try, so a non-numeric
    ''' string throws to the caller.
    ''' </summary>
    Private Sub BuildPhaseConfigurationCombo(ts_nc_id As String, index_val As String, slot_number As Integer)
        Select Case slot_number
            Case 1 ' slot 1
                For Each phase_config_dr As DataRow In (From rows As DataRow In _dtListValues.Rows
                                   Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id)
                                   Select rows).ToList
                    ' Items.Contains compares the caption object, so calling this again for the
                    ' same slot adds nothing new.
                    If comboPhaseConfig_slot1.Items.Contains(phase_config_dr.Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseConfig_slot1.Items.Add(phase_config_dr.Item("ts_caption"))
                    End If
                Next

                ' Picks the caption whose ts_index equals the stored value. For example, index_val
                ' "2" selects the row with ts_nc_id 8 and ts_index 2.
                Dim conig_row As DataRow = (From rows In _dtListValues.Rows
                                   Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id) And CInt(rows("ts_index")) = CInt(index_val)
                                   Select rows).FirstOrDefault

                If Not IsNothing(conig_row) Then
                    ' FindStringExact ignores case and returns -1 when the caption is absent,
                    ' which clears the selection.
                    comboPhaseConfig_slot1.SelectedIndex = comboPhaseConfig_slot1.FindStringExact(CStr(conig_row("ts_caption")))
                End If
                ' The flag is set even when no caption matched the stored index.
                _builtPhaseConfigCombo_slot1 = True
            ' Slots 2 to 4 repeat the slot 1 steps against that slot's own combo and flag.
            Case 2
                For Each phase_config_dr As DataRow In (From rows As DataRow In _dtListValues.Rows
                                      Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id)
                                      Select rows).ToList
                    If comboPhaseConfig_slot2.Items.Contains(phase_config_dr.Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseConfig_slot2.Items.Add(phase_config_dr.Item("ts_caption"))
                    End If
                Next

                Dim conig_row As DataRow = (From rows In _dtListValues.Rows
                                            Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id) And CInt(rows("ts_index")) = CInt(index_val)
                                            Select rows).FirstOrDefault
                If Not IsNothing(conig_row) Then
                    comboPhaseConfig_slot2.SelectedIndex = comboPhaseConfig_slot2.FindStringExact(CStr(conig_row("ts_caption")))
                End If
                _builtPhaseConfigCombo_slot2 = True
            Case 3
                For Each phase_config_dr As DataRow In (From rows As DataRow In _dtListValues.Rows
                                      Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id)
                                      Select rows).ToList
                    If comboPhaseConfig_slot3.Items.Contains(phase_config_dr.Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseConfig_slot3.Items.Add(phase_config_dr.Item("ts_caption"))
                    End If
                Next
                Dim conig_row As DataRow = (From rows In _dtListValues.Rows
                                            Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id) And CInt(rows("ts_index")) = CInt(index_val)
                                            Select rows).FirstOrDefault
                If Not IsNothing(conig_row) Then
                    comboPhaseConfig_slot3.SelectedIndex = comboPhaseConfig_slot3.FindStringExact(CStr(conig_row("ts_caption")))
                End If
                _builtPhaseConfigCombo_slot3 = True
            Case 4
                For Each phase_config_dr As DataRow In (From rows As DataRow In _dtListValues.Rows
                                      Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id)
                                      Select rows).ToList
                    If comboPhaseConfig_slot4.Items.Contains(phase_config_dr.Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseConfig_slot4.Items.Add(phase_config_dr.Item("ts_caption"))
                    End If
                Next

                Dim conig_row As DataRow = (From rows In _dtListValues.Rows
                                    Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id) And CInt(rows("ts_index")) = CInt(index_val)
                                    Select rows).FirstOrDefault

                If Not IsNothing(conig_row) Then
                    comboPhaseConfig_slot4.SelectedIndex = comboPhaseConfig_slot4.FindStringExact(CStr(conig_row("ts_caption")))
                End If
                _builtPhaseConfigCombo_slot4 = True
        End Select
    End Sub


    ''' <summary>
    ''' Follows the same load-then-select pattern as BuildPhaseConfigurationCombo, but for the phase
    ''' angle combos and their built flags.
    ''' </summary>
    Private Sub BuildPhaseAngleCombo(ts_nc_id As String, index_val As String, slot_number As Integer)
        Select Case slot_number
            Case 1 ' slot 1
                For Each angle_dr As DataRow In (From rows As DataRow In _dtListValues.Rows
                                  Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id)
                                  Select rows).ToList
                    If comboPhaseAngle_slot1.Items.Contains(angle_dr.Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseAngle_slot1.Items.Add(angle_dr.Item("ts_caption"))
                    End If
                Next
                ' Selects the caption whose ts_index equals index_val. A missing match leaves the
                ' current selection as it was.
                Dim conig_row As DataRow = (From rows In _dtListValues.Rows
                                            Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id) And CInt(rows("ts_index")) = CInt(index_val)
                                            Select rows).FirstOrDefault
                If Not IsNothing(conig_row) Then
                    comboPhaseAngle_slot1.SelectedIndex = comboPhaseAngle_slot1.FindStringExact(CStr(conig_row("ts_caption")))
                End If
                _builtPhaseAngleCombo_slot1 = True
            ' Slots 2 to 4 repeat the slot 1 steps against their own angle combo and flag.
            Case 2
                For Each angle_dr As DataRow In (From rows As DataRow In _dtListValues.Rows
                                   Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id)
                                   Select rows).ToList
                    If comboPhaseAngle_slot2.Items.Contains(angle_dr.Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseAngle_slot2.Items.Add(angle_dr.Item("ts_caption"))
                    End If
                Next
                Dim conig_row As DataRow = (From rows In _dtListValues.Rows
                            Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id) And CInt(rows("ts_index")) = CInt(index_val)
                            Select rows).FirstOrDefault
                If Not IsNothing(conig_row) Then
                    comboPhaseAngle_slot2.SelectedIndex = comboPhaseAngle_slot2.FindStringExact(CStr(conig_row("ts_caption")))
                End If
                _builtPhaseAngleCombo_slot2 = True
            Case 3
                For Each angle_dr As DataRow In (From rows As DataRow In _dtListValues.Rows
                               Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id)
                               Select rows).ToList
                    If comboPhaseAngle_slot3.Items.Contains(angle_dr.Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseAngle_slot3.Items.Add(angle_dr.Item("ts_caption"))
                    End If
                Next
                Dim conig_row As DataRow = (From rows In _dtListValues.Rows
                                    Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id) And CInt(rows("ts_index")) = CInt(index_val)
                                    Select rows).FirstOrDefault

                If Not IsNothing(conig_row) Then
                    comboPhaseAngle_slot3.SelectedIndex = comboPhaseAngle_slot3.FindStringExact(CStr(conig_row("ts_caption")))
                End If
                _builtPhaseAngleCombo_slot3 = True
            Case 4
                For Each angle_dr As DataRow In (From rows As DataRow In _dtListValues.Rows
                               Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id)
                               Select rows).ToList
                    If comboPhaseAngle_slot4.Items.Contains(angle_dr.Item("ts_caption")) Then
                        Continue For
                    Else
                        comboPhaseAngle_slot4.Items.Add(angle_dr.Item("ts_caption"))
                    End If
                Next
                ' Slot 4 uses the same ts_nc_id and ts_index match as the other slots.
                Dim config_result As DataRow = (From rows In _dtListValues.Rows
                            Where CInt(rows("ts_nc_id")) = CInt(ts_nc_id) And CInt(rows("ts_index")) = CInt(index_val)
                            Select rows).FirstOrDefault
                If Not IsNothing(config_result) Then
                    comboPhaseAngle_slot4.SelectedIndex = comboPhaseAngle_slot4.FindStringExact(CStr(config_result("ts_caption")))
                End If
                ' Marks the slot 4 angle combo as built even when the stored index has no caption.
                _builtPhaseAngleCombo_slot4 = True
        End Select
    End Sub
#End Region


End Class
