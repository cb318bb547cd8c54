' Builds a read-only view of an asset's four SCM slots from the form's shared configuration
' dataset and reference lists, and recalculates the derived labels when slot values change.
' showTestSCMConfiguration loads the reference tables, locks the editable header controls and
' walks slots 1 to 4. For each slot it either shows blank-slot headers or passes that slot's
' controls to loadSCMSlotForDisplay. That method reads the slot's channel item, channel numeric
' data and correction info rows, and turns each stored code into a caption through the list-values
' table. The change handlers act only while _finishedBuildingEntireForm is set, and all of these
' methods share _scmConfigDS, _dsTestSections and the per-slot controls.
Option Strict Off
Option Explicit On

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Math
Imports DrawingNode = AssetManager.DrawingNodeEAC
Imports System.ComponentModel
Imports FarPoint.Win.Spread.CellType
Imports C1.Win.C1Chart
Imports BelmeMex_Color_Definitions

Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

#Region "Private Functions"
    ''' <summary>
    ''' This fills all four slots for display only, with the save and action buttons hidden. An
    ''' exception that reaches this method is shown to the user, and the form may be left partly filled.
    ''' </summary>
    Private Sub showTestSCMConfiguration()
        ' The list-values table stays as Tables(0) of this dataset, and a copy of the
        ' configuration type table is added beside it below, so one dataset carries both lookups
        ' into each slot loader.
        Dim ts_list_dataset As DataSet
        Dim scm_config_type_dataset As DataSet
        Dim current_slot_number As Integer
        Dim dataRows() As DataRow

        Try
            ' Both reference tables are read before any control is touched, so a failed read
            ' leaves the form as it was.
            ts_list_dataset = PdO.getTableDataList("ref_BelmeMex_ts_list_values")
            scm_config_type_dataset = PdO.getTableDataList("ref_scm_configuration_type")
            ' The filter row is found by matching index_key against eam_filter of the first asset
            ' list row. If the asset list is empty, or no filter row matches, Rows(0) or
            ' dataRows(0) throws and the catch below reports it.
            dataRows = _scmConfigDS.Tables("q_belmemex_ref_belmemex_eam_filter_values").Select("index_key='" & _scmConfigDS.Tables("q_belmemex_eam_list").Rows(0).Item("eam_filter").ToString & "'")

            Button1.Visible = False
            btnSave.Visible = False
            Button19.Visible = False


            ' Trigger duration and the filter combo are locked before their values are placed, so
            ' the user sees the stored values but cannot change them.
            tbTriggerDuration.ReadOnly = True
            comboEAMFilter.Enabled = False

            showTriggerTextBoxValues()

            ' Only the caption text is placed in the filter combo, with no items loaded; it is
            ' disabled above, so nothing can be picked from it.
            comboEAMFilter.Text = dataRows(0).Item("caption").ToString
            '  getting the list of question categories BelmeMex sections that are using testing this asset
            _dsTestSections = PdO.getBelmeMexTestTypesByAssetList("", _AssetUUID)

            '  Populating dataset that will hold combobox values
            ts_list_dataset.Tables.Add(scm_config_type_dataset.Tables(0).Copy)


            ' Each slot is enabled first, then isSlotSCMBlank decides between the blank path
            ' (disable, then headers from setBlankSlotHeaders) and the full load. The four
            ' branches differ only in which slot's controls they pass.
            For current_slot_number = 1 To 4
                ' DoEvents lets the form repaint between slots, since each slot runs many dataset
                ' selects. It also lets queued events run part way through the load.
                Application.DoEvents()
                If current_slot_number = 1 Then
                    enableSlot1()
                    ' Blankness is judged from q_belmemex_scm_on_channel, the same table
                    ' loadSCMSlotForDisplay reads the model and physical names from.
                    If isSlotSCMBlank(current_slot_number, _scmConfigDS.Tables.Item("q_belmemex_scm_on_channel")) Then
                        disableSlot1()
                        ' Blank slots still get headers, drawn from both the channel items and the
                        ' SCM-on-channel tables.
                        setBlankSlotHeaders(current_slot_number, lblSCMDesc_Slot1, lblSCMType_slot1, _scmConfigDS.Tables.Item("q_belmemex_channel_items"), _scmConfigDS.Tables.Item("q_belmemex_scm_on_channel"))
                    Else
                        ' The slot number passed here is what loadSCMSlotForDisplay uses to pick
                        ' rows, so the number and the control set must belong to the same slot.
                        loadSCMSlotForDisplay(current_slot_number, ts_list_dataset, lblSCMDesc_Slot1, lblSCMType_slot1, comboSCMConfig_slot1, lblSCMConfigurationPreText_slot1, lblSCMConfigurationPostText_slot1, comboChannelsCaptured_slot1, txtBoxSensorOutRating_slot1, txtBoxSensorInRating_slot1, lblSensorIn_slot1, txtSensorRatio_slot1, comboPhaseConfig_slot1, comboPhaseAngle_slot1, comboPhaseSeq_slot1, comboMissingCurrent_slot1, comboMissingVoltage_slot1, comboInvertChannel_slot1, comboSwapChannel_slot1, comboRevPS_slot1, lblApplicationType_slot1, lblTestSection_slot1, lblFixedConversionFactor_slot1, lblCalculatedConversionFactor_slot1, lblRatedCounts_slot1, lblPercentage_slot1)
                    End If
                ElseIf current_slot_number = 2 Then
                    enableSlot2()
                    If isSlotSCMBlank(current_slot_number, _scmConfigDS.Tables.Item("q_belmemex_scm_on_channel")) Then
                        disableSlot2()
                        setBlankSlotHeaders(current_slot_number, lblSCMDesc_slot2, lblSCMType_slot2, _scmConfigDS.Tables.Item("q_belmemex_channel_items"), _scmConfigDS.Tables.Item("q_belmemex_scm_on_channel"))
                    Else
                        loadSCMSlotForDisplay(current_slot_number, ts_list_dataset, lblSCMDesc_slot2, lblSCMType_slot2, comboSCMConfig_slot2, lblSCMConfigurationPreText_slot2, lblSCMConfigurationPostText_slot2, comboChannelsCaptured_slot2, txtBoxSensorOutRating_slot2, txtBoxSensorInRating_slot2, lblSensorIn_slot2, txtSensorRatio_slot2, comboPhaseConfig_slot2, comboPhaseAngle_slot2, comboPhaseSeq_slot2, comboMissingCurrent_slot2, comboMissingVoltage_slot2, comboInvertChannel_slot2, comboSwapChannel_slot2, comboRevPS_slot2, lblApplicationType_slot2, lblTestSection_slot2, lblFixedConversionFactor_slot2, lblCalculatedConversionFactor_slot2, lblRatedCounts_slot2, lblPercentage_slot2)
                    End If
                ElseIf current_slot_number = 3 Then
                    enableSlot3()
                    If isSlotSCMBlank(current_slot_number, _scmConfigDS.Tables.Item("q_belmemex_scm_on_channel")) Then
                        disableSlot3()
                        setBlankSlotHeaders(current_slot_number, lblSCMDesc_slot3, lblSCMType_slot3, _scmConfigDS.Tables.Item("q_belmemex_channel_items"), _scmConfigDS.Tables.Item("q_belmemex_scm_on_channel"))
                    Else
                        loadSCMSlotForDisplay(current_slot_number, ts_list_dataset, lblSCMDesc_slot3, lblSCMType_slot3, comboSCMConfig_slot3, lblSCMConfigurationPreText_slot3, lblSCMConfigurationPostText_slot3, comboChannelsCaptured_slot3, txtBoxSensorOutRating_slot3, txtBoxSensorInRating_slot3, lblSensorIn_slot3, txtSensorRatio_slot3, comboPhaseConfig_slot3, comboPhaseAngle_slot3, comboPhaseSeq_slot3, comboMissingCurrent_slot3, comboMissingVoltage_slot3, comboInvertChannel_slot3, comboSwapChannel_slot3, comboRevPS_slot3, lblApplicationType_slot3, lblTestSection_slot3, lblFixedConversionFactor_slot3, lblCalculatedConversionFactor_slot3, lblRatedCounts_slot3, lblPercentage_slot3)
                    End If
                ElseIf current_slot_number = 4 Then
                    enableSlot4()
                    If isSlotSCMBlank(current_slot_number, _scmConfigDS.Tables.Item("q_belmemex_scm_on_channel")) Then
                        disableSlot4()
                        setBlankSlotHeaders(current_slot_number, lblSCMDesc_slot4, lblSCMType_slot4, _scmConfigDS.Tables.Item("q_belmemex_channel_items"), _scmConfigDS.Tables.Item("q_belmemex_scm_on_channel"))
                    Else
                        loadSCMSlotForDisplay(current_slot_number, ts_list_dataset, lblSCMDesc_slot4, lblSCMType_slot4, comboSCMConfig_slot4, lblSCMConfigurationPreText_slot4, lblSCMConfigurationPostText_slot4, comboChannelsCaptured_slot4, txtBoxSensorOutRating_slot4, txtBoxSensorInRating_slot4, lblSensorIn_slot4, txtSensorRatio_slot4, comboPhaseConfig_slot4, comboPhaseAngle_slot4, comboPhaseSeq_slot4, comboMissingCurrent_slot4, comboMissingVoltage_slot4, comboInvertChannel_slot4, comboSwapChannel_slot4, comboRevPS_slot4, lblApplicationType_slot4, lblTestSection_slot4, lblFixedConversionFactor_slot4, lblCalculatedConversionFactor_slot4, lblRatedCounts_slot4, lblPercentage_slot4)
                    End If
                    ' This extra DoEvents runs only after slot 4, flushing pending paints before
                    ' toggleComboBoxes.
                    Application.DoEvents()
                End If
            Next

            ' toggleComboBoxes runs once, after every slot has been filled or blanked. An
            ' exception in any slot skips it.
            toggleComboBoxes()

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Fills one slot's controls with stored values for viewing. Each combo gets a single item, the
    ''' caption for the stored code, selected at index 0, so there is nothing else to pick. A code
    ''' is read from a slot row with a given ts_nc_id, then matched against ts_list_id and
    ''' ts_list_value in the list-values table (Tables(0) of ts_list_dataset). Every lookup takes
    ''' row (0) without checking, so a missing row throws. The empty catch then ends the method
    ''' quietly, leaving the slot filled only up to that point.
    ''' </summary>
    Private Sub loadSCMSlotForDisplay(ByVal slot_number As Integer, ByVal ts_list_dataset As DataSet, ByRef scm_desc_label As Windows.Forms.Label, ByRef scm_type_label As Windows.Forms.Label, ByRef scm_config_combobox As Windows.Forms.ComboBox, ByRef pre_value_label As Windows.Forms.Label, ByRef post_value_label As Windows.Forms.Label, ByRef channel_cap_combobox As Windows.Forms.ComboBox, ByRef sensor_output_textbox As Windows.Forms.TextBox, ByRef sensor_input_textbox As Windows.Forms.TextBox, ByRef sensor_input_units_textbox As Windows.Forms.Label, ByRef sensor_input_ratio_textbox As Windows.Forms.TextBox, ByRef phase_config_combobox As Windows.Forms.ComboBox, ByRef phase_angle_combobox As Windows.Forms.ComboBox, ByRef phase_seq_combobox As Windows.Forms.ComboBox, ByRef missing_current_combobox As Windows.Forms.ComboBox, ByRef missing_voltage_combobox As Windows.Forms.ComboBox, ByRef invert_channel_combobox As Windows.Forms.ComboBox, ByRef swap_channel_combobox As Windows.Forms.ComboBox, ByRef reverse_seq_combobox As Windows.Forms.ComboBox, ByRef application_type_combobox As Windows.Forms.ComboBox, ByRef test_section_combobox As Windows.Forms.ComboBox, ByRef fixed_conver_factor_label As Windows.Forms.Label, ByRef calculated_conv_factor_label As Windows.Forms.Label, ByRef rated_counts_label As Windows.Forms.Label, ByRef percentage_label As Windows.Forms.Label)
        Try
            '  declare COC datarows 
            Dim scm_config_dataRows() As DataRow
            Dim dataRows() As DataRow
            Dim data_value As String = ""
            ' The physical type is read from the first correction info row for the slot, and is
            ' later used to find the pre and post labels. This lookup sits outside the application
            ' type check, so a slot with no correction rows stops here even when it would be
            ' disabled.
            Dim scm_physical_type As String = _scmConfigDS.Tables.Item("q_belmemex_scm_correction_info").Select("slot='" & slot_number & "'")(0)("scm_physical_type").ToString
            Dim scm_sensor_rating As String = ""
            Dim sensor_rating As String = ""
            Dim fixed_conv_factor_value As String = ""
            Dim magnelab_output_value As String = ""
            Dim scm_phys_config_value As String = ""
            ' Channels come in groups of three per slot. The base is 0 for slot 1 and 6 for slot
            ' 3, so slot 3 shows "7,8,9".
            Dim channel_cap_number As Integer = ((slot_number - 1) * 3)
            Dim application_type_value As String = ""
            Dim application_type_text As String = ""
            Dim belmemex_as_sect_id As String = ""
            Dim showCurrentCombobox As Boolean = True
            Dim showVoltageComboboxes As Boolean = True
            Dim scm_physical_configuration As String = ""
            Dim is_blank_slot As Boolean = False

            '  first set the scm description and scm type on the form.

            '   turn off all visible controls
            scm_config_combobox.Enabled = False
            ' Every input is disabled before any value is placed, so a slot that stops part way
            ' through is still not editable.
            channel_cap_combobox.Enabled = False
            sensor_output_textbox.Enabled = False
            sensor_input_textbox.Enabled = False
            sensor_input_ratio_textbox.Enabled = False
            phase_config_combobox.Enabled = False
            phase_angle_combobox.Enabled = False
            phase_seq_combobox.Enabled = False
            missing_current_combobox.Enabled = False
            missing_voltage_combobox.Enabled = False
            invert_channel_combobox.Enabled = False
            swap_channel_combobox.Enabled = False
            reverse_seq_combobox.Enabled = False
            application_type_combobox.Enabled = False
            test_section_combobox.Enabled = False

            '  populate SCM description (model number) and SCM type (SCM 1), by selecting from dataSet
            scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_scm_on_channel").Select("slot='" & ((slot_number)) & "'")
            ' The SCM-on-channel row supplies the header labels. These are set before the
            ' application type check, so even a disabled slot shows its model and physical names.
            scm_desc_label.Text = scm_config_dataRows(0)("scm_model_name").ToString
            scm_type_label.Text = scm_config_dataRows(0)("scm_physical_name").ToString

            ' Only the first channel item row for the slot is read. Its application_type decides
            ' whether the rest of the slot is filled at all.
            scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_channel_items").Select("slot=" & slot_number & "")
            application_type_value = scm_config_dataRows(0)("application_type").ToString
            ' Application type "0" disables the whole slot through disableSlotN(True) and skips
            ' every lookup below, so its combos stay empty.
            If application_type_value = "0" Then
                If slot_number = 1 Then
                    disableSlot1(True)
                ElseIf slot_number = 2 Then
                    disableSlot2(True)
                ElseIf slot_number = 3 Then
                    disableSlot3(True)
                ElseIf slot_number = 4 Then
                    disableSlot4(True)
                End If
            Else
                ' All channel item values are captured from the same row first, and are then
                ' placed into controls or passed on to the factor calculation.
                scm_sensor_rating = scm_config_dataRows(0)("sensor_input_rating").ToString
                sensor_rating = scm_config_dataRows(0)("sensor_output_rating").ToString
                magnelab_output_value = scm_config_dataRows(0)("magnelab_output_rating").ToString
                fixed_conv_factor_value = scm_config_dataRows(0)("fixed_conversion_factor").ToString
                scm_phys_config_value = scm_config_dataRows(0)("scm_physical_configuration_value").ToString
                scm_physical_configuration = scm_config_dataRows(0)("scm_physical_configuration").ToString

                belmemex_as_sect_id = scm_config_dataRows(0)("belmemex_as_sect_id").ToString

                ' The stored configuration value becomes the only item, so the combo shows it
                ' without needing the full option list.
                scm_config_combobox.Items.Add(scm_phys_config_value)
                scm_config_combobox.SelectedIndex = 0

                ' Worked example for slot 2: the base is 3, giving the text "4,5,6".
                Dim slot_channels As String = (channel_cap_number + 1).ToString & "," & (channel_cap_number + 2).ToString & "," & (channel_cap_number + 3).ToString

                channel_cap_combobox.Text = slot_channels
                sensor_output_textbox.Text = sensor_rating
                sensor_input_textbox.Text = scm_sensor_rating
                sensor_input_units_textbox.Text = scm_config_dataRows(0)("engineering_unit_abbrev").ToString
                ' Ratio and units are shown exactly as stored; nothing here recalculates them.
                sensor_input_ratio_textbox.Text = scm_config_dataRows(0)("sensor_ratio").ToString

                ' The application type chooses which combos are visible. "1" hides missing
                ' current, while "2" and "3" hide the phase group and missing voltage. Any other
                ' code leaves the type text empty and both groups visible.
                If application_type_value = "0" Then
                    '   set missing current and missing voltage application defaults for blank slot if SCM not in slot or framework deployed
                    application_type_text = "N/A"
                    showVoltageComboboxes = False
                    showCurrentCombobox = False
                ElseIf application_type_value = "1" Then
                    '   set missing current and missing voltage application defaults for voltage slot
                    application_type_text = "Voltage"
                    showCurrentCombobox = False
                ElseIf application_type_value = "2" Then
                    '   set missing current and missing voltage application defaults for current slot
                    application_type_text = "Current"
                    showVoltageComboboxes = False
                ElseIf application_type_value = "3" Then
                    '   set missing current and missing voltage application defaults for inrush slot
                    application_type_text = "Inrush"
                    showVoltageComboboxes = False
                End If
                application_type_combobox.Text = application_type_text
                fixed_conver_factor_label.Text = fixed_conv_factor_value

                ' Both labels are cleared first, so a configuration with no matching reference
                ' row, or with null label columns, shows no text rather than text left from an
                ' earlier load.
                pre_value_label.Text = ""
                post_value_label.Text = ""

                ' The reference row is matched on both physical type and configuration value, and
                ' the DBNull checks keep a null column from replacing the cleared text.
                scm_config_dataRows = ts_list_dataset.Tables("ref_scm_configuration_type").Select("scm_physical_type='" & scm_physical_type & "' and scm_physical_configuration_value='" & scm_phys_config_value & "'")
                If scm_config_dataRows.Length > 0 Then
                    If Not (scm_config_dataRows(0)("pre_value_label") Is DBNull.Value) Then
                        pre_value_label.Text = scm_config_dataRows(0)("pre_value_label").ToString()
                    End If
                    If Not (scm_config_dataRows(0)("post_value_label") Is DBNull.Value) Then
                        post_value_label.Text = scm_config_dataRows(0)("post_value_label").ToString()
                    End If
                End If
                ' A physical configuration of "0" is passed on as a blank slot, so
                ' calculateAndSetFactors can treat it differently from a fitted SCM.
                If scm_physical_configuration = "0" Then
                    is_blank_slot = True
                End If
                ' This fills the fixed, calculated, rated counts and percentage labels from the
                ' whole dataset plus this slot's fixed factor.
                calculateAndSetFactors(slot_number, _scmConfigDS, fixed_conv_factor_value, fixed_conver_factor_label, calculated_conv_factor_label, rated_counts_label, percentage_label, 4, is_blank_slot)

                ' Phase configuration, angle, sequence and missing current read their codes from
                ' q_belmemex_channel_num_data. The four after them read from
                ' q_belmemex_scm_correction_info.
                scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_channel_num_data").Select("slot=" & slot_number & " and ts_nc_id='8'")
                ' data_value is reused for each lookup. Each time it holds the code just read,
                ' which is then matched as ts_list_value.
                data_value = scm_config_dataRows(0)("data_value").ToString
                scm_config_dataRows = ts_list_dataset.Tables(0).Select("ts_list_id='8' and ts_list_value='" & data_value & "'")
                phase_config_combobox.Items.Add(scm_config_dataRows(0)("ts_caption").ToString)
                phase_config_combobox.SelectedIndex = 0

                scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_channel_num_data").Select("slot=" & slot_number & " and ts_nc_id='21'")
                data_value = scm_config_dataRows(0)("data_value").ToString
                scm_config_dataRows = ts_list_dataset.Tables(0).Select("ts_list_id='21' and ts_list_value='" & data_value & "'")
                phase_angle_combobox.Items.Add(scm_config_dataRows(0)("ts_caption").ToString)
                phase_angle_combobox.SelectedIndex = 0

                scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_channel_num_data").Select("slot=" & slot_number & " and ts_nc_id='9'")
                data_value = scm_config_dataRows(0)("data_value").ToString
                scm_config_dataRows = ts_list_dataset.Tables(0).Select("ts_list_id='9' and ts_list_value='" & data_value & "'")
                phase_seq_combobox.Items.Add(scm_config_dataRows(0)("ts_caption").ToString)
                phase_seq_combobox.SelectedIndex = 0

                scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_channel_num_data").Select("slot=" & slot_number & " and ts_nc_id='12'")
                data_value = scm_config_dataRows(0)("data_value").ToString
                scm_config_dataRows = ts_list_dataset.Tables(0).Select("ts_list_id='12' and ts_list_value='" & data_value & "'")
                missing_current_combobox.Items.Add(scm_config_dataRows(0)("ts_caption").ToString)
                missing_current_combobox.SelectedIndex = 0

                ' From here on, codes come from the correction info rows for the slot.
                scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_scm_correction_info").Select("slot=" & slot_number & " and ts_nc_id='28'")
                data_value = scm_config_dataRows(0)("data_value").ToString
                scm_config_dataRows = ts_list_dataset.Tables(0).Select("ts_list_id='28' and ts_list_value='" & data_value & "'")
                missing_voltage_combobox.Items.Add(scm_config_dataRows(0)("ts_caption").ToString)
                missing_voltage_combobox.SelectedIndex = 0

                scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_scm_correction_info").Select("slot=" & slot_number & " and ts_nc_id='29'")
                data_value = scm_config_dataRows(0)("data_value").ToString
                scm_config_dataRows = ts_list_dataset.Tables(0).Select("ts_list_id='29' and ts_list_value='" & data_value & "'")
                invert_channel_combobox.Items.Add(scm_config_dataRows(0)("ts_caption").ToString)
                invert_channel_combobox.SelectedIndex = 0

                scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_scm_correction_info").Select("slot=" & slot_number & " and ts_nc_id='30'")
                data_value = scm_config_dataRows(0)("data_value").ToString
                scm_config_dataRows = ts_list_dataset.Tables(0).Select("ts_list_id='30' and ts_list_value='" & data_value & "'")
                swap_channel_combobox.Items.Add(scm_config_dataRows(0)("ts_caption").ToString)
                swap_channel_combobox.SelectedIndex = 0

                scm_config_dataRows = _scmConfigDS.Tables.Item("q_belmemex_scm_correction_info").Select("slot=" & slot_number & " and ts_nc_id='31'")
                data_value = scm_config_dataRows(0)("data_value").ToString
                ' The caption list id for this lookup is given separately from the ts_nc_id used
                ' to read the code.
                scm_config_dataRows = ts_list_dataset.Tables(0).Select("ts_list_id='11' and ts_list_value='" & data_value & "'")
                reverse_seq_combobox.Items.Add(scm_config_dataRows(0)("ts_caption").ToString)
                reverse_seq_combobox.SelectedIndex = 0

                ' Visibility is applied only after every combo has been filled, so hidden combos
                ' still hold their stored captions. Missing voltage follows the phase group's
                ' flag.
                phase_config_combobox.Visible = showVoltageComboboxes
                phase_seq_combobox.Visible = showVoltageComboboxes
                phase_angle_combobox.Visible = showVoltageComboboxes

                missing_current_combobox.Visible = showCurrentCombobox
                missing_voltage_combobox.Visible = showVoltageComboboxes

                '  select the BelmeMex_as_sect_id that was selected for the prior slot.
                dataRows = _dsTestSections.Tables(0).Select("belmemex_as_sect_id='" & belmemex_as_sect_id & "'")
                test_section_combobox.Items.Add(dataRows(0)("belmemex_as_sect_name").ToString)
                test_section_combobox.SelectedIndex = 0

            End If

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Once the form is fully built, any change to slot 1's configuration recalculates every slot's
    ''' labels through buildCalculatedLabels, not only slot 1. Errors from that call are discarded.
    ''' </summary>
    Private Sub comboSCMConfig_slot1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot1.SelectedIndexChanged
        Try
            If _finishedBuildingEntireForm Then
                'load new SCM configuration data for slot 1.
                buildCalculatedLabels()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Does the same for slot 2: after the build it recalculates all labels, and errors are
    ''' dropped.
    ''' </summary>
    Private Sub comboSCMConfig_slot2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot2.SelectedIndexChanged
        Try
            If _finishedBuildingEntireForm Then
                'load new SCM configuration data for slot 2.
                buildCalculatedLabels()
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Does the same for slot 3, guarded by the same build flag.
    ''' </summary>
    Private Sub comboSCMConfig_slot3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot3.SelectedIndexChanged
        Try
            If _finishedBuildingEntireForm Then
                'load new SCM configuration data for slot 3.
                buildCalculatedLabels()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Has the same body as the other three configuration handlers, this time for slot 4.
    ''' </summary>
    Private Sub comboSCMConfig_slot4_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            If _finishedBuildingEntireForm Then
                'load new SCM configuration data for slot 4.
                buildCalculatedLabels()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' After the build, the typed text is first written into slot 1's sensor_output_rating through
    ''' setDataSetChannelItemValue, and only then are labels recalculated. This way any calculation
    ''' that reads the dataset sees the new rating. While the flag is unset, text placed during
    ''' loading writes nothing back.
    ''' </summary>
    Private Sub txtBoxSensorOutRating_slot1_TextChanged(sender As Object, e As EventArgs) Handles txtBoxSensorOutRating_slot1.TextChanged
        Try
            If _finishedBuildingEntireForm Then
                'Write this slots sensor output rating to the dataset
                setDataSetChannelItemValue(1, "sensor_output_rating", txtBoxSensorOutRating_slot1.Text)
                'load new SCM configuration data for slot 1.
                buildCalculatedLabels()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Does the same for slot 2: the rating is written to the dataset first, then all labels are
    ''' rebuilt, and errors are discarded.
    ''' </summary>
    Private Sub txtBoxSensorOutRating_slot2_TextChanged(sender As Object, e As EventArgs) Handles txtBoxSensorOutRating_slot2.TextChanged
        Try
            If _finishedBuildingEntireForm Then
                'Write this slots sensor output rating to the dataset
                setDataSetChannelItemValue(2, "sensor_output_rating", txtBoxSensorOutRating_slot2.Text)
                'load new SCM configuration data for slot 2.
                buildCalculatedLabels()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
