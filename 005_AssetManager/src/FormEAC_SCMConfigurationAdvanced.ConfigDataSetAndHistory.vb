' Writes the SCM configuration choices made on this form back into the in-memory configuration
' dataset, and stores a serialized copy of a configuration dataset as EAM history.
' fillSlotIndexList groups row positions by slot number. fillSCMConfigDataSet takes such position
' lists and overwrites channel-item, num-data and by-channel rows for one slot, turning display
' texts into stored ids through lookups in the droplist, list-value, test-section and
' application-type tables. fillSCMCorrectionsTable does the same for correction rows, using the
' per-slot combos. Both depend on form-level tables such as _scmConfigDS, _dtChannelNumData and
' _dtSCMCorrections being loaded first, and on parallel tables keeping their rows in the same
' order, because a single position indexes both.
Imports System.Runtime.Serialization.Formatters.Binary
Imports Newtonsoft.Json
Imports FarPoint.Win.Spread
Imports belmemex.util
Imports ZenroLinVB
Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Finds the EAM on the active segment, reads its multi_mode from the segment connection info,
    ''' and saves the dataset's XML through _pdl. Every failure, including a missing row or a False
    ''' return, is caught at the end and only displayed, so the caller cannot tell whether history
    ''' was written.
    ''' </summary>
    Private Sub addEAMConfigurationHistory(configuration_dataset As DataSet)
        Try
            Dim configurationHistory_template As DataSet = New DataSet
            ' Passed as the second argument to every createEAMConfigurationHistory call and not
            ' read anywhere else in this method.
            Dim configurationHistory As DataSet = New DataSet
            Dim row As DataRow
            Dim eamTable As DataSet = PdO.getEAMOnSegment(_ui.activeSelection.segment.segment_uuid)
            ' Rows(0) throws if the segment has no EAM; the catch below reports it and no history
            ' row is written.
            Dim eam_uuid As String = eamTable.Tables(0).Rows(0).Item("eam_uuid").ToString
            configurationHistory_template = _pdl.getEAMConfigurationHistoryTemplate()

            ' Only the first row of the named table decides multi_mode, even though the multi-mode
            ' branch later loops over every row of the first table.
            Dim segment_dataset As DataSet = PdO.getSegmentConnectionInfo("", eam_uuid)
            Dim segRow As DataRow = segment_dataset.Tables("q_belmemex_segment_connection_info").Rows(0)
            Dim multi_mode As Integer = 0
            ' A DBNull or unparsable value leaves multi_mode at 0, which selects the single-row
            ' path below.
            If Not IsDBNull(segRow.Item("multi_mode")) Then
                Integer.TryParse(segRow.Item("multi_mode").ToString, multi_mode)
            End If
            ' Mode 3 writes one history record per segment row, each stamped with that row's
            ' segment_uuid and carrying the same XML.
            If multi_mode = 3 Then
                For Each segment_row As DataRow In segment_dataset.Tables(0).Rows
                    'new prototype creating multiple rows for EAM history segment daughter
                    configurationHistory_template = _pdl.getEAMConfigurationHistoryTemplate()
                    row = configurationHistory_template.Tables(0).NewRow()
                    row.Item("eam_uuid") = eam_uuid
                    row.Item("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
                    ' GetXml serializes the data of the whole incoming dataset without its schema,
                    ' so every history row carries the complete configuration.
                    row.Item("data_value") = configuration_dataset.GetXml
                    row.Item("segment_uuid") = segment_row.Item("segment_uuid").ToString
                    configurationHistory_template.Tables(0).Rows.Add(row)
                    ' Each segment is saved as soon as its row is built. If the second of three
                    ' segments returns False, the first record already exists and the exception
                    ' stops the third.
                    Dim loopRetVal As Object = _pdl.createEAMConfigurationHistory(configurationHistory_template, configurationHistory)
                    If loopRetVal = False Then Throw New Exception("Unknown error in createEAMConfigurationHistory")
                Next
            Else
                'old prototype still has to create a single row with segment uuid
                row = configurationHistory_template.Tables(0).NewRow()
                row.Item("eam_uuid") = eam_uuid
                row.Item("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
                row.Item("data_value") = configuration_dataset.GetXml
                ' The old path takes the segment from the active selection, not from the
                ' connection info rows.
                row.Item("segment_uuid") = _ui.activeSelection.segment.segment_uuid
                configurationHistory_template.Tables(0).Rows.Add(row)
            End If

            ' The single-row path is submitted after the branch. Records in mode 3 were already
            ' created inside the loop, so this guard keeps them from being created a second time.
            If multi_mode <> 3 Then
                Dim pdlRetVal As Object = _pdl.createEAMConfigurationHistory(configurationHistory_template, configurationHistory)
                If pdlRetVal = False Then Throw New Exception("Unknown error in createEAMConfigurationHistory")
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Could not create EAM Configuration History")
        End Try
    End Sub

    ''' <summary>
    ''' Appends the zero-based position of each row to the list for its slot. Slots "2","1","2","5"
    ''' give slot 1 [1] and slot 2 [0,2], and the fourth row is skipped. The lists are only added
    ''' to, so a caller must pass empty lists or earlier positions remain.
    ''' </summary>
    Private Sub fillSlotIndexList(incoming_datatable As DataTable, ByRef slot_1_List As List(Of Integer), ByRef slot_2_List As List(Of Integer), ByRef slot_3_List As List(Of Integer), ByRef slot_4_List As List(Of Integer))
        Dim line_index As Integer = 0
        For Each dt_row As DataRow In incoming_datatable.Rows
            Select Case dt_row.Item("slot").ToString
                Case "1"
                    slot_1_List.Add(line_index)
                Case "2"
                    slot_2_List.Add(line_index)
                Case "3"
                    slot_3_List.Add(line_index)
                Case "4"
                    slot_4_List.Add(line_index)
            End Select
            ' Incremented for every row, including rows whose slot is ignored, so positions stay
            ' equal to the row order of the table.
            line_index += 1
        Next
    End Sub

    ''' <summary>
    ''' Each position list indexes rows of a _scmConfigDS table: channel items, channel num data,
    ''' and num data config by channel. Every listed row of one slot gets the same values. Lookups
    ''' use FirstOrDefault, so the first match wins, and a missing match leaves most fields
    ''' unchanged.
    ''' </summary>
    Private Sub fillSCMConfigDataSet(slot_number As String, slot_index_list As List(Of Integer), slot_index_num_data_list As List(Of Integer), slot_index_num_data_by_channel_list As List(Of Integer),
                                     belmemex_as_sect_name As String, application_type_name As String, sensor_output_rating As String, sensor_input_rating As String, sensor_ratio As String,
                                     magnelab_ratio As String, slot_fixed_conversion_factor As String, scm_physical_configuration_value As String, phase_config_string As String,
                                     phase_seq_string As String, phase_angle_string As String, missing_current_string As String)
        For index1 As Integer = 0 To slot_index_list.Count - 1
            ' In VB a local declared inside a loop without an initializer keeps its value between
            ' passes, so a failed lookup writes 0 on the first pass. Because the name is the same
            ' on every pass, every row gets the same id.
            Dim new_section_id As Integer
            Dim new_application_id As Integer
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("sensor_output_rating") = sensor_output_rating
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("sensor_input_rating") = sensor_input_rating
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("sensor_ratio") = sensor_ratio
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("magnelab_ratio") = magnelab_ratio
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("fixed_conversion_factor") = slot_fixed_conversion_factor
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("scm_physical_configuration_value") = scm_physical_configuration_value

            'Get the scm_physical_type from the SCM on Channel for this channel 1
            Dim filteredRows1 = From row In _dtSCMOnChannel.Rows.Cast(Of Object)()
                                Where row.Item("channel_num") = 1 And row.Item("slot") = slot_number
                                Select row
            ' If the slot has no channel 1 row in _dtSCMOnChannel, row_aux is Nothing and the next
            ' line throws; nothing here catches it, so the exception reaches the caller.
            Dim row_aux As DataRow
            row_aux = filteredRows1.FirstOrDefault
            ' Physical type "20" also copies the configuration value into magnelab_input_rating;
            ' other types leave that column alone.
            If row_aux.Item("scm_physical_type").ToString.Trim = "20" Then  'if scm is MagnelabPlus
                _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("magnelab_input_rating") = scm_physical_configuration_value
            End If

            ' The first try looks for a generic droplist entry, scm_sensor_type "-1", with the
            ' same physical type and configuration. Only when none exists does the code fall back
            ' to the entry for the slot's own sensor type.
            Dim filteredRows = From row In _dtDroplist.Rows.Cast(Of Object)()
                               Where row.Item("channel_num") = 1 And row.Item("scm_sensor_type") = "-1" And row.Item("scm_physical_type") = row_aux.Item("scm_physical_type").ToString.Trim And row.Item("scm_physical_configuration") = scm_physical_configuration_value
                               Select row
            Dim scm_row As DataRow
            scm_row = filteredRows.FirstOrDefault
            If IsNothing(scm_row) Then
                filteredRows = From row In _dtDroplist.Rows.Cast(Of Object)()
                               Where row.Item("channel_num") = 1 And row.Item("scm_sensor_type") = row_aux.Item("scm_sensor_type").ToString.Trim And row.Item("scm_physical_type") = row_aux.Item("scm_physical_type").ToString.Trim And row.Item("scm_physical_configuration") = scm_physical_configuration_value
                               Select row
                scm_row = filteredRows.FirstOrDefault
            End If
            ' When neither lookup matches, the row's existing scm_physical_configuration is kept
            ' rather than cleared.
            If Not IsNothing(scm_row) Then _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("scm_physical_configuration") = scm_row.Item("scm_physical_configuration")

            Dim section_row As DataRow
            ' The section is matched by name in the first table of _dsTestSections, and its
            ' belmemex_as_sect_id is stored.
            Dim sectionName = From row In _dsTestSections.Tables(0).Rows.Cast(Of Object)()
                              Where row.Item("belmemex_as_sect_name") = belmemex_as_sect_name
                              Select row
            section_row = sectionName.FirstOrDefault
            If Not IsNothing(section_row) Then new_section_id = section_row.Item("belmemex_as_sect_id")
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("belmemex_as_sect_id") = new_section_id

            Dim application_row As DataRow
            Dim applicationName = From row In _dsApplicationTypes.Tables(0).Rows.Cast(Of Object)()
                                  Where row.Item("name") = application_type_name
                                  Select row
            application_row = applicationName.FirstOrDefault
            ' The application type is stored as the "value" of the row whose "name" equals the
            ' chosen text; with no match the stored id is 0 or the previous pass's id.
            If Not IsNothing(application_row) Then new_application_id = application_row.Item("value")
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list.Item(index1)).Item("application_type") = new_application_id

        Next

        'Handle magnelab_config section
        For index2 As Integer = 0 To slot_index_num_data_list.Count - 1

            ' This position indexes both _dtChannelNumData and q_belmemex_channel_num_data, so the
            ' two tables must hold the same rows in the same order.
            Dim row_init As DataRow = _dtChannelNumData.Rows(slot_index_num_data_list.Item(index2))
            ' ts_nc_id chooses which UI text is translated: 8 missing current, 9 phase angle, 21
            ' phase sequence, 12 phase configuration. Rows with other ids pass through untouched.
            ' Every lookup is against physical type "22" list values, whatever the slot's own
            ' type.
            Select Case row_init.Item("ts_nc_id").ToString
                Case "8"
                    ' The text chosen for missing current is matched against list values with
                    ' item_name MagnelabConfig_missing_current, and the matching ts_list_value
                    ' becomes data_value.
                    Dim filteredRowsListValue_MGCBandFrequency = From rowList In _dtListValues.Rows.Cast(Of Object)()
                                                         Where rowList.Item("scm_physical_type") = "22" _
                                                       And rowList.Item("item_name") = "MagnelabConfig_missing_current" _
                                                             And rowList.Item("text") = missing_current_string
                                                         Select rowList
                    Dim rowList_BandFrequency = filteredRowsListValue_MGCBandFrequency.FirstOrDefault
                    ' No matching text leaves data_value as it was.
                    If Not IsNothing(rowList_BandFrequency) Then _scmConfigDS.Tables("q_belmemex_channel_num_data").Rows(slot_index_num_data_list.Item(index2)).Item("data_value") = rowList_BandFrequency.Item("ts_list_value")

                Case "9"
                    Dim filteredRowsListValue_MGCPhaseAngle = From rowList In _dtListValues.Rows.Cast(Of Object)()
                                                         Where rowList.Item("scm_physical_type") = "22" _
                                                       And rowList.Item("item_name") = "MagnelabConfig_phase_angle" _
                                                             And rowList.Item("text") = phase_angle_string
                                                         Select rowList
                    Dim rowList_PhaseAngle = filteredRowsListValue_MGCPhaseAngle.FirstOrDefault
                    If Not IsNothing(rowList_PhaseAngle) Then _scmConfigDS.Tables("q_belmemex_channel_num_data").Rows(slot_index_num_data_list.Item(index2)).Item("data_value") = rowList_PhaseAngle.Item("ts_list_value")

                Case "21"

                    Dim filteredRowsListValue_MGCPhaseSeq = From rowList In _dtListValues.Rows.Cast(Of Object)()
                                                         Where rowList.Item("scm_physical_type") = "22" _
                                                       And rowList.Item("item_name") = "MagnelabConfig_phase_seq" _
                                                             And rowList.Item("text") = phase_seq_string
                                                         Select rowList
                    Dim rowList_PhaseSeq = filteredRowsListValue_MGCPhaseSeq.FirstOrDefault
                    If Not IsNothing(rowList_PhaseSeq) Then _scmConfigDS.Tables("q_belmemex_channel_num_data").Rows(slot_index_num_data_list.Item(index2)).Item("data_value") = rowList_PhaseSeq.Item("ts_list_value")

                Case "12"

                    Dim filteredRowsListValue_MGCPhaseConfig = From rowList In _dtListValues.Rows.Cast(Of Object)()
                                                         Where rowList.Item("scm_physical_type") = "22" _
                                                       And rowList.Item("item_name") = "MagnelabConfig_phase_config" _
                                                             And rowList.Item("text") = phase_config_string
                                                         Select rowList
                    Dim rowList_PhaseConfig = filteredRowsListValue_MGCPhaseConfig.FirstOrDefault
                    If Not IsNothing(rowList_PhaseConfig) Then _scmConfigDS.Tables("q_belmemex_channel_num_data").Rows(slot_index_num_data_list.Item(index2)).Item("data_value") = rowList_PhaseConfig.Item("ts_list_value")

            End Select

        Next

        ' By-channel rows get both the ids and the display names for section and application. The
        ' ids follow the same not-found rule as above, while the names are written as given.
        For index2 As Integer = 0 To slot_index_num_data_by_channel_list.Count - 1
            Dim new_section_id As Integer
            Dim new_application_id As Integer

            'fill belmemex_as_sect_id
            Dim section_row As DataRow
            Dim sectionName = From row In _dsTestSections.Tables(0).Rows.Cast(Of Object)()
                              Where row.Item("belmemex_as_sect_name") = belmemex_as_sect_name
                              Select row
            section_row = sectionName.FirstOrDefault
            If Not IsNothing(section_row) Then new_section_id = section_row.Item("belmemex_as_sect_id")
            ' Written whether or not the section was found, so an unknown name stores 0 next to
            ' the unmatched name written below.
            _scmConfigDS.Tables("q_belmemex_scm_num_data_config_by_channel").Rows(slot_index_num_data_by_channel_list.Item(index2)).Item("ref_belmemex_as_sect_id") = new_section_id

            'fill belmemex_as_sect_name
            _scmConfigDS.Tables("q_belmemex_scm_num_data_config_by_channel").Rows(slot_index_num_data_by_channel_list.Item(index2)).Item("belmemex_as_sect_name") = belmemex_as_sect_name


            'fill application_type
            Dim application_row As DataRow
            Dim applicationName = From row In _dsApplicationTypes.Tables(0).Rows.Cast(Of Object)()
                                  Where row.Item("name") = application_type_name
                                  Select row
            application_row = applicationName.FirstOrDefault
            If Not IsNothing(application_row) Then new_application_id = application_row.Item("value")
            _scmConfigDS.Tables("q_belmemex_scm_num_data_config_by_channel").Rows(slot_index_num_data_by_channel_list.Item(index2)).Item("application_type") = new_application_id

            'fill application_name
            _scmConfigDS.Tables("q_belmemex_scm_num_data_config_by_channel").Rows(slot_index_num_data_by_channel_list.Item(index2)).Item("application_name") = application_type_name
        Next
    End Sub

    ''' <summary>
    ''' Translates the per-slot correction combos into list values. indexRow is used for both
    ''' _dtSCMCorrections and q_belmemex_scm_correction_info, so their rows must line up one to one.
    ''' </summary>
    Private Sub fillSCMCorrectionsTable()
        ' For each correction row, the row's slot picks that slot's four combos, and ts_nc_id
        ' picks which one of them is translated into a list value.
        For indexRow As Integer = 0 To _dtSCMCorrections.Rows.Count - 1
            Dim missing_voltage As String
            Dim invert_channel As String
            Dim swap_channel As String
            Dim rev_ps As String
            missing_voltage = ""
            invert_channel = ""
            swap_channel = ""
            rev_ps = ""
            ' A slot value outside 1 to 4 leaves all four strings at their initial value, so no
            ' combo text is used for that row.
            Select Case _dtSCMCorrections.Rows(indexRow).Item("slot").ToString
                Case "1"
                    missing_voltage = comboMissingVoltage_slot1.Text
                    invert_channel = comboInvertChannel_slot1.Text
                    swap_channel = comboSwapChannel_slot1.Text
                    rev_ps = comboRevPS_slot1.Text
                Case "2"
                    missing_voltage = comboMissingVoltage_slot2.Text
                    invert_channel = comboInvertChannel_slot2.Text
                    swap_channel = comboSwapChannel_slot2.Text
                    rev_ps = comboRevPS_slot2.Text
                Case "3"
                    missing_voltage = comboMissingVoltage_slot3.Text
                    invert_channel = comboInvertChannel_slot3.Text
                    swap_channel = comboSwapChannel_slot3.Text
                    rev_ps = comboRevPS_slot3.Text
                Case "4"
                    missing_voltage = comboMissingVoltage_slot4.Text
                    invert_channel = comboInvertChannel_slot4.Text
                    swap_channel = comboSwapChannel_slot4.Text
                    rev_ps = comboRevPS_slot4.Text
            End Select
            ' Ids 28, 29, 30 and 31 map to missing voltage, invert channel, swap channel and
            ' reversed phase sequence. Rows with any other id are not changed.
            Select Case _dtSCMCorrections.Rows(indexRow).Item("ts_nc_id").ToString
                Case "28"
                    ' The match is on text alone, with no item name or physical type, so the first
                    ' setup list value with that text supplies ts_list_value whichever setting it
                    ' belongs to.
                    Dim filteredRowsListValue = From rowList In _dtSCMSetupListValues.Rows.Cast(Of Object)()
                                                        Where rowList.Item("text") = missing_voltage
                                                        Select rowList
                    Dim rowList_incoming = filteredRowsListValue.FirstOrDefault
                    ' An unmatched text leaves the row's data_value as it was.
                    If Not IsNothing(rowList_incoming) Then _scmConfigDS.Tables("q_belmemex_scm_correction_info").Rows(indexRow).Item("data_value") = rowList_incoming.Item("ts_list_value")
                Case "29"
                    Dim filteredRowsListValue = From rowList In _dtSCMSetupListValues.Rows.Cast(Of Object)()
                                                        Where rowList.Item("text") = invert_channel
                                                        Select rowList
                    Dim rowList_incoming = filteredRowsListValue.FirstOrDefault
                    If Not IsNothing(rowList_incoming) Then _scmConfigDS.Tables("q_belmemex_scm_correction_info").Rows(indexRow).Item("data_value") = rowList_incoming.Item("ts_list_value")
                Case "30"
                    Dim filteredRowsListValue = From rowList In _dtSCMSetupListValues.Rows.Cast(Of Object)()
                                                       Where rowList.Item("text") = swap_channel
                                                       Select rowList
                    Dim rowList_incoming = filteredRowsListValue.FirstOrDefault
                    If Not IsNothing(rowList_incoming) Then _scmConfigDS.Tables("q_belmemex_scm_correction_info").Rows(indexRow).Item("data_value") = rowList_incoming.Item("ts_list_value")
                Case "31"
                    Dim filteredRowsListValue = From rowList In _dtSCMSetupListValues.Rows.Cast(Of Object)()
                                                         Where rowList.Item("text") = rev_ps
                                                         Select rowList
                    Dim rowList_incoming = filteredRowsListValue.FirstOrDefault
                    If Not IsNothing(rowList_incoming) Then _scmConfigDS.Tables("q_belmemex_scm_correction_info").Rows(indexRow).Item("data_value") = rowList_incoming.Item("ts_list_value")
            End Select
        Next
    End Sub

    Private Sub updateParentForm()
        Try
            If _parentObject IsNot Nothing Then

            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
