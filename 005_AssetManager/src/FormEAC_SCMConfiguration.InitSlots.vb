' Fills the four SCM slot columns of the configuration form from DataTables the form already
' holds, and switches empty slots to a placeholder state. initSlots walks slots 1 to 4. For each
' slot it writes header labels and asks isSlotSCMBlank whether the slot is empty, then either
' hides the inputs through the disable routines and rewrites the headers with setBlankSlotHeaders,
' or fills ratings and phase labels with fillSlotFields. fillSlotSCMCOnfigDropDownLists sets a
' slot's configuration combobox and its pre/post labels from the droplist table, with an extra
' lookup for virtual converter slots. Lookups match rows by slot or id, mostly compared as
' strings, and take the first match; Application.DoEvents inside the loops lets the UI repaint, so
' other event handlers can run mid-loop.
Imports NpgsqlTypes
Imports belmemex.util
Imports belmemexErrorMessageLib
Imports belmemex.database
Imports belteDor
Imports zenroLinVB
Imports System.Drawing.Imaging

Partial Public Class FormEAC_SCMConfiguration
    Inherits Global.belmemex.util.BelmemexForm

#Region "initSlots"
    ''' <summary>
    ''' Chooses the combobox entry and the pre/post labels for one slot from the given channel item
    ''' rows. Each row names a physical configuration; that name is looked up in _dtDroplist, and
    ''' the chosen value is then selected in the combobox. Because every non-empty row writes the
    ''' selection, the last matching row in the array decides what stays selected.
    ''' </summary>
    Private Sub fillSlotSCMCOnfigDropDownLists(slot_number As Integer, channel_items_datarow As DataRow(), ByRef combobox_scm_config As ComboBox, ByRef lbl_scm_config_pre_text As System.Windows.Forms.Label, ByRef lbl_scm_config_post_text As System.Windows.Forms.Label)
        ' Blank slots keep whatever state the disable routine gave them; nothing here is touched.
        If isSlotSCMBlank(slot_number) Then
            Return
        End If

        For Each row As DataRow In channel_items_datarow
            Application.DoEvents()
            Dim item_name As String = CStr(row!scm_physical_configuration)
            Dim item_selected_value As String = CStr(If(IsDBNull(row!scm_physical_configuration_value), String.Empty, row!scm_physical_configuration_value))

            ' An empty or DBNull value skips only this row; later rows in the array are still
            ' applied.
            If String.IsNullOrEmpty(item_selected_value) Then
                Continue For
            End If
            ' Finds the droplist entry by configuration name only, taking the first match. The
            ' combobox is then driven by the droplist's value, not by the row's own stored value.
            Dim physical_config_droplist_datarow As DataRow = _dtDroplist.Rows.Cast(Of Object)().Where(Function(dr) CStr(dr!scm_physical_configuration) = item_name).FirstOrDefault()
            If Not IsNothing(physical_config_droplist_datarow) Then
                ' FindStringExact returns -1 when no item matches, and SelectedIndex = -1 clears
                ' the selection instead of raising an error.
                combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(CStr(physical_config_droplist_datarow!scm_physical_configuration_value))
                If Not IsDBNull(physical_config_droplist_datarow!pre_value_label) Then
                    lbl_scm_config_pre_text.Text = CStr(physical_config_droplist_datarow!pre_value_label)
                End If
                If Not IsDBNull(physical_config_droplist_datarow!post_value_label) Then
                    lbl_scm_config_post_text.Text = CStr(physical_config_droplist_datarow!post_value_label)
                End If

                Dim scmOnChannelDataRow As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!slot) = slot_number.ToString).FirstOrDefault
                ' Physical type "20" is compared after Trim, so padded values such as "20 " still
                ' match.
                If scmOnChannelDataRow!scm_physical_type.ToString.Trim = "20" Then   'virtual converter
                    Dim tempChannelItemDataRow As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!slot) = slot_number.ToString).FirstOrDefault
                    ' The stored sensor ratings pick a more specific droplist entry. For example,
                    ' input rating "100" and output rating "5" select the droplist row whose
                    ' configuration is "100" and whose value is "5".
                    Dim physical_config_droplist_datarow_update As DataRow = _dtDroplist.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!scm_physical_configuration) = CStr(tempChannelItemDataRow!sensor_input_rating) _
                               AndAlso CStr(dr!scm_physical_configuration_value) = CStr(tempChannelItemDataRow!sensor_output_rating)).FirstOrDefault()
                    If Not IsNothing(physical_config_droplist_datarow_update) Then
                        combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(CStr(physical_config_droplist_datarow_update!scm_physical_configuration_value))
                    Else
                        ' With no rating match, the selection falls back to the entry chosen by
                        ' name above, so the earlier choice is restored rather than cleared.
                        combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(CStr(physical_config_droplist_datarow!scm_physical_configuration_value))

                    End If
                End If


            Else

                ' No droplist entry has this name, so the row's own value is shown. It is added to
                ' the combobox first if missing, which lets FindStringExact find it.
                Dim isitemexist = False

                For Each drc In combobox_scm_config.Items
                    If drc.ToString = item_selected_value Then
                        isitemexist = True
                        Exit For
                    End If
                Next

                If Not isitemexist Then
                    combobox_scm_config.Items.Add(item_selected_value)
                End If
                ' In this branch the labels come from the first droplist row for the slot, not
                ' from a row matched by configuration name.
                Dim selected_scm_config_value_datarow As DataRow = _dtDroplist.Rows.Cast(Of Object)().Where(Function(dr) CStr(dr!slot) = slot_number.ToString).FirstOrDefault()
                combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(CStr(item_selected_value))
                If Not IsDBNull(selected_scm_config_value_datarow!pre_value_label) Then
                    lbl_scm_config_pre_text.Text = CStr(selected_scm_config_value_datarow!pre_value_label)
                End If
                If Not IsDBNull(selected_scm_config_value_datarow!post_value_label) Then
                    lbl_scm_config_post_text.Text = CStr(selected_scm_config_value_datarow!post_value_label)
                End If

                Dim scmOnChannelDataRow As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!slot) = slot_number.ToString).FirstOrDefault
                If scmOnChannelDataRow!scm_physical_type.ToString.Trim = "20" Then   'virtual converter
                    Dim tempChannelItemDataRow As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!slot) = slot_number.ToString).FirstOrDefault
                    Dim physical_config_droplist_datarow_update As DataRow = _dtDroplist.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!scm_physical_configuration) = CStr(tempChannelItemDataRow!sensor_input_rating) _
                               AndAlso CStr(dr!scm_physical_configuration_value) = CStr(tempChannelItemDataRow!sensor_output_rating)).FirstOrDefault()
                    If Not IsNothing(physical_config_droplist_datarow_update) Then
                        combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(CStr(physical_config_droplist_datarow_update!scm_physical_configuration_value))
                        ' The labels are written again from the slot's droplist row, with the
                        ' same DBNull checks made above.
                        If Not IsDBNull(selected_scm_config_value_datarow!pre_value_label) Then
                            lbl_scm_config_pre_text.Text = CStr(selected_scm_config_value_datarow!pre_value_label)
                        End If
                        If Not IsDBNull(selected_scm_config_value_datarow!post_value_label) Then
                            lbl_scm_config_post_text.Text = CStr(selected_scm_config_value_datarow!post_value_label)
                        End If
                    Else
                        combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(CStr(item_selected_value))    'default back to original item value
                    End If ' update of droplist change

                End If
            End If
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Rewrites a blank slot's description and type labels. With no channel item row for the slot,
    ''' both labels become "N/A". With application_type "0", they take the physical name and model
    ''' name from the slot's _dtSCMOnChannel row. Any other application_type leaves the labels as
    ''' they were.
    ''' </summary>
    Private Sub setBlankSlotHeaders(slot_number As Integer, ByRef label_scm_desc As System.Windows.Forms.Label, ByRef label_scm_type As System.Windows.Forms.Label)
        Dim desc As String
        Dim type As String
        Try
            Dim channel_config_datarow As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!slot) = slot_number.ToString).FirstOrDefault()
            If channel_config_datarow Is Nothing Then
                label_scm_desc.Text = "N/A"
                label_scm_type.Text = "N/A"
            Else
                ' In this branch the physical name goes to the description label and the model
                ' name to the type label. setSCMSlotHeaders maps them the other way round.
                If channel_config_datarow!application_type = "0" Then
                    Dim tempScmOnChannel As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!slot) = slot_number.ToString).FirstOrDefault

                    desc = CStr(tempScmOnChannel!scm_physical_name)
                    type = CStr(tempScmOnChannel!scm_model_name)
                    label_scm_desc.Text = desc
                    label_scm_type.Text = type
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the display for slots 1 to 4 in order. Each slot is first enabled and given headers
    ''' from its config rows. A blank slot is then disabled, which overwrites those headers with
    ''' "Blank"/"N/A", and setBlankSlotHeaders may write them once more. Reordering these calls
    ''' changes which text ends up visible.
    ''' </summary>
    Private Sub initSlots()

        For slot_number = 1 To 4
            Application.DoEvents()
            ' DataTable.Select with a filter such as "slot=3" returns every config row for the
            ' slot, possibly none. This array feeds both the header and the field routines.
            Dim channel_config_datarow As DataRow() = _dtSCMNumDataConfig.Select("slot=" & slot_number)
            Select Case slot_number
                Case 1
                    enableSlot1()
                    Me.setSCMSlotHeaders(Me.lblSCMDesc_Slot1, lblSCMType_slot1, channel_config_datarow)
                    If Me.isSlotSCMBlank(slot_number) Then
                        disableSlot1()
                        Me.setBlankSlotHeaders(slot_number, Me.lblSCMDesc_Slot1, Me.lblSCMType_slot1)
                    Else
                        Me.fillSlotFields(lblSensorIn_slot1, lblPhaseConfig_slot1, lblPhaseSequence_slot1, lblPhaseAngle_slot1,
                                          lblMissingCurrents_slot1, txtBoxSensorInRating_slot1, txtBoxSensorOutRating_slot1, slot_number, channel_config_datarow)

                    End If

                Case 2
                    enableSlot2()
                    Me.setSCMSlotHeaders(Me.lblSCMDesc_slot2, lblSCMType_slot2, channel_config_datarow)
                    If Me.isSlotSCMBlank(slot_number) Then
                        disableSlot2()
                        Me.setBlankSlotHeaders(slot_number, Me.lblSCMDesc_slot2, Me.lblSCMType_slot2)
                    Else
                        Me.fillSlotFields(lblSensorIn_slot2, lblPhaseConfig_slot2, lblPhaseSequence_slot2, lblPhaseAngle_slot2,
                                          lblMissingCurrents_slot2, txtBoxSensorInRating_slot2, txtBoxSensorOutRating_slot2, slot_number, channel_config_datarow)
                    End If
                Case 3
                    enableSlot3()
                    Me.setSCMSlotHeaders(Me.lblSCMDesc_slot3, lblSCMType_slot3, channel_config_datarow)
                    If Me.isSlotSCMBlank(slot_number) Then
                        disableSlot3()
                        Me.setBlankSlotHeaders(slot_number, Me.lblSCMDesc_slot3, Me.lblSCMType_slot3)
                    Else
                        Me.fillSlotFields(lblSensorIn_slot3, lblPhaseConfig_slot3, lblPhaseSequence_slot3, lblPhaseAngle_slot3, lblMissingCurrents_slot3, txtBoxSensorInRating_slot3, txtBoxSensorOutRating_slot3, slot_number, channel_config_datarow)
                    End If
                Case 4
                    enableSlot4()
                    Me.setSCMSlotHeaders(Me.lblSCMDesc_slot4, lblSCMType_slot4, channel_config_datarow)
                    If Me.isSlotSCMBlank(slot_number) Then
                        disableSlot4()
                        Me.setBlankSlotHeaders(slot_number, Me.lblSCMDesc_slot4, Me.lblSCMType_slot4)
                    Else
                        Me.fillSlotFields(lblSensorIn_slot4, lblPhaseConfig_slot4, lblPhaseSequence_slot4, lblPhaseAngle_slot4, lblMissingCurrents_slot4, txtBoxSensorInRating_slot4, txtBoxSensorOutRating_slot4, slot_number, channel_config_datarow)
                    End If
                    Application.DoEvents()
            End Select

        Next
    End Sub
    ''' <summary>
    ''' Decides whether a slot counts as empty, using the first row for the slot in the
    ''' q_belmemex_scm_num_data_config_by_channel table of _scmConfigDS.
    ''' </summary>
    Private Function isSlotSCMBlank(slot_number As Integer) As Boolean
        Dim bIsSlotSCMBlank As Boolean = False
        Try
            Dim channel_config_datarow As DataRow = _scmConfigDS.Tables("q_belmemex_scm_num_data_config_by_channel").Rows.Cast(Of Object).Where(Function(dr) CStr(dr!slot) = slot_number.ToString).FirstOrDefault()

            ' A slot is blank when its physical type is "0", "1" or "2", or its application type
            ' is "0". For example, physical type "20" with application type "1" is not blank. Or
            ' evaluates every comparison, with no short-circuit.
            If channel_config_datarow!scm_physical_type = "0" Or channel_config_datarow!scm_physical_type = "1" Or channel_config_datarow!scm_physical_type = "2" Or channel_config_datarow!application_type = "0" Then
                bIsSlotSCMBlank = True
            End If
        Catch ex As Exception
            ' Any failure counts as blank. This includes a slot with no row, where FirstOrDefault
            ' gives Nothing and the field access throws, so such slots get the disabled layout.
            bIsSlotSCMBlank = True
        End Try
        Return bIsSlotSCMBlank
    End Function
    ''' <summary>
    ''' Writes the model name into the description label and the physical name into the type label,
    ''' both from the first config row for the slot.
    ''' </summary>
    Private Sub setSCMSlotHeaders(ByRef label_scm_desc As System.Windows.Forms.Label,
                                  ByRef label_scm_type As System.Windows.Forms.Label,
                                  channel_config_datarow As DataRow())
        ' An empty array leaves both labels unchanged.
        If channel_config_datarow.Length > 0 Then
            label_scm_desc.Text = CStr(channel_config_datarow(0)!scm_model_name)
            Try
                ' A DBNull physical name leaves the type label as it was. Only an exception while
                ' reading sets it to "N/A".
                If channel_config_datarow(0)!scm_physical_name IsNot DBNull.Value Then
                    label_scm_type.Text = CStr(channel_config_datarow(0)!scm_physical_name)
                End If
            Catch ex As Exception
                label_scm_type.Text = "N/A"
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Fills one non-blank slot: the rating textboxes come from the slot's channel item row, and
    ''' each config row may set one caption label according to its ts_nc_id. A caption is resolved
    ''' in two steps. The channel instance and nc id select a _dtChannelNumData row, and that row's
    ''' ts_num_data_id and num_data_value select a _dtListValues row, whose ts_caption is shown.
    ''' </summary>
    Private Sub fillSlotFields(ByRef label_sensor As System.Windows.Forms.Label,
                               ByRef label_phase_config As System.Windows.Forms.Label,
                               ByRef label_phase_seq As System.Windows.Forms.Label,
                               ByRef label_phase_angle As System.Windows.Forms.Label,
                                ByRef label_missing_current As System.Windows.Forms.Label,
                                ByRef textbox_sensor_in_rating As TextBox,
                               ByRef textbox_sensor_out_rating As TextBox, slot_number As Integer, channel_config_datarow As DataRow())
        ' Here the slot is compared as an integer, unlike the string comparisons used elsewhere
        ' for the same column.
        Dim channel_items_datarow As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(dr) CInt(dr!slot) = slot_number).FirstOrDefault()

        textbox_sensor_in_rating.Text = CStr(channel_items_datarow!sensor_input_rating)
        textbox_sensor_out_rating.Text = CStr(channel_items_datarow!sensor_output_rating)

        ' Several config rows can set the same label, so the last row that qualifies wins.
        For Each channel_config_row As DataRow In channel_config_datarow
            Application.DoEvents()
            Dim channel_inst_rowid As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!ts_channel_inst_id) = CStr(channel_config_row!ts_channel_inst_id)).FirstOrDefault()
            If channel_inst_rowid!engineering_unit_abbrev IsNot DBNull.Value Then
                label_sensor.Text = channel_inst_rowid!engineering_unit_abbrev.ToString
            End If

            ' The application type gates which captions may be written. "0" blocks both flags, "1"
            ' blocks allowPhaseAngle, and "2" and "3" block allowPhaseConfig. Any other value
            ' leaves both set.
            Dim allowPhaseConfig = True
            Dim allowPhaseAngle = True
            Select Case channel_config_row!application_type.ToString
                Case "0"
                    allowPhaseAngle = False
                    allowPhaseConfig = False
                    Exit Select
                Case "1"
                    allowPhaseAngle = False
                    Exit Select
                Case "2"
                    allowPhaseConfig = False
                    Exit Select
                Case "3"
                    allowPhaseConfig = False
                    Exit Select
            End Select
            ' allowPhaseConfig gates the nc ids 8, 9 and 21, so phase configuration, sequence and
            ' angle captions are written only for application types other than "0", "2" and "3".
            If allowPhaseConfig Then
                If channel_config_row!ts_nc_id = "8" Then   'FULL NCID
                    ' For example, a num data row with num_data_value 2 selects the list value row
                    ' whose num_data_list_value is 2 under the same ts_num_data_id. Its ts_caption
                    ' becomes the phase configuration text.
                    Dim channel_number_datarow As DataRow = _dtChannelNumData.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!ts_channel_inst_id) = CStr(channel_config_row!ts_channel_inst_id) AndAlso CStr(dr!ts_nc_id) = CStr(channel_config_row!ts_nc_id)).FirstOrDefault()
                    If Not IsNothing(channel_number_datarow) Then
                        Dim temp_num_trend_datarow As DataRow = _dtListValues.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!ts_num_data_id) = CStr(channel_number_datarow!ts_num_data_id) AndAlso CStr(dr!num_data_list_value) = CStr(channel_number_datarow!num_data_value)).FirstOrDefault()
                        label_phase_config.Text = CStr(temp_num_trend_datarow!ts_caption)
                    End If
                End If
                ' Same two-step lookup as for nc id 8, but the caption goes to the phase sequence
                ' label.
                If channel_config_row!ts_nc_id = "9" Then   'Ch1 Ch2 Ch 3 ncid
                    Dim channel_number_datarow_ncid9 As DataRow = _dtChannelNumData.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!ts_channel_inst_id) = CStr(channel_config_row!ts_channel_inst_id) AndAlso CStr(dr!ts_nc_id) = CStr(channel_config_row!ts_nc_id)).FirstOrDefault()
                    If Not IsNothing(channel_number_datarow_ncid9) Then
                        Dim temp_num_trend_datarow_ncid9 As DataRow = _dtListValues.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!ts_num_data_id) = CStr(channel_number_datarow_ncid9!ts_num_data_id) AndAlso CStr(dr!num_data_list_value) = CStr(channel_number_datarow_ncid9!num_data_value)).FirstOrDefault()
                        label_phase_seq.Text = CStr(temp_num_trend_datarow_ncid9!ts_caption)
                    End If
                End If
                'Phase Angle NCID 21
                If channel_config_row!ts_nc_id = "21" Then   'Phase Angle
                    ' Same two-step lookup, writing the phase angle label. This sits under
                    ' allowPhaseConfig, not allowPhaseAngle.
                    Dim channel_number_datarow_ncid21 As DataRow = _dtChannelNumData.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!ts_channel_inst_id) = CStr(channel_config_row!ts_channel_inst_id) AndAlso CStr(dr!ts_nc_id) = CStr(channel_config_row!ts_nc_id)).FirstOrDefault()
                    If Not IsNothing(channel_number_datarow_ncid21) Then
                        Dim temp_num_trend_datarow_ncid21 As DataRow = _dtListValues.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!ts_num_data_id) = CStr(channel_number_datarow_ncid21!ts_num_data_id) AndAlso CStr(dr!num_data_list_value) = CStr(channel_number_datarow_ncid21!num_data_value)).FirstOrDefault()
                        label_phase_angle.Text = CStr(temp_num_trend_datarow_ncid21!ts_caption)
                    End If
                End If
            End If
            ' allowPhaseAngle gates only the missing current caption, nc id 12. For example,
            ' application type "2" still shows missing currents but skips the phase angle caption.
            If allowPhaseAngle Then
                If channel_config_row!ts_nc_id = "12" Then   '  Missing  Current
#Disable Warning BC42016 ' Conversion from string "12" to type 'Short' is not valid.
                    Dim channel_number_datarow_ncid12 As DataRow = _dtChannelNumData.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!ts_channel_inst_id) = CStr(channel_config_row!ts_channel_inst_id) AndAlso CStr(dr!ts_nc_id) = CStr(channel_config_row!ts_nc_id)).FirstOrDefault()
#Enable Warning BC42016 ' Conversion from string "12" to type 'Short' is not valid.
                    If Not IsNothing(channel_number_datarow_ncid12) Then
                        Dim temp_num_trend_datarow_ncid12 As DataRow = _dtListValues.Rows.Cast(Of Object).Where(Function(dr) CStr(dr!ts_num_data_id) = CStr(channel_number_datarow_ncid12!ts_num_data_id) AndAlso CStr(dr!num_data_list_value) = CStr(channel_number_datarow_ncid12!num_data_value)).FirstOrDefault()
                        label_missing_current.Text = CStr(temp_num_trend_datarow_ncid12!ts_caption)
                    End If
                End If
            End If
            Application.DoEvents()
        Next
    End Sub

#End Region 'init slots

    ''' <summary>
    ''' Switches to the advanced configuration form and closes this one. The wait cursor is set and
    ''' DoEvents runs first so the cursor change paints before the new form is built.
    ''' </summary>
    Private Sub chkBoxAdvanceConfig_CheckedChanged(sender As Object, e As EventArgs)
        Application.UseWaitCursor = True
        Me.UseWaitCursor = True
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        ' The new form is constructed from the same references this form holds: channel, dataset,
        ' asset and setup data, and the parent object.
        Dim formEacScmConfigAdvanced = New FormEAC_SCMConfigurationAdvanced(_refs, _channelUUID, _scmConfigDS, _eacUUID, _correctTestSetupData, _AssetUUID, _AssetOrgSite, _driveEnabled, _parentObject)
        formEacScmConfigAdvanced.setAssemblyLocationRef = _assemblyLocation
        formEacScmConfigAdvanced.init(True)
        ' The advanced form is initialised and shown before this form closes, so the switch
        ' happens without a gap with no form open.
        formEacScmConfigAdvanced.Show(False)

        ' Application.UseWaitCursor is not cleared in this method, so it remains set
        ' application-wide after this form closes.
        Me.Close()
    End Sub


    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#Region "Disable Slot Substitutes"

    ''' <summary>
    ''' Puts all four slot columns into the blank layout in slot order.
    ''' </summary>
    Private Sub disableAllSlots()
        disableSlot1()
        disableSlot2()
        disableSlot3()
        disableSlot4()
    End Sub
    ''' <summary>
    ''' Blank layout for slot 1. The combobox, both rating textboxes and the post-text label are
    ''' hidden, and their panels turn cyan to mark the empty space. Every descriptive label reads
    ''' "N/A", except the description, which reads "Blank".
    ''' </summary>
    Private Sub disableSlot1()
        lblSCMConfigurationPreText_slot1.Text = "N/A"
        lblSCMConfigurationPostText_slot1.Visible = False
        pnlComboSCMConfig_slot1.BackColor = Color.Cyan
        comboSCMConfig_slot1.Visible = False
        pnlTxtBoxSensorOutRating_slot1.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot1.Visible = False
        pnlTxtBoxSensorInRating_slot1.BackColor = Color.Cyan
        txtBoxSensorInRating_slot1.Visible = False
        lblSCMDesc_Slot1.Text = "Blank"
        lblSCMType_slot1.Text = "N/A"
        lblSensorIn_slot1.Text = "N/A"
        lblPhaseConfig_slot1.Text = "N/A"
        lblPhaseAngle_slot1.Text = "N/A"
        lblPhaseSequence_slot1.Text = "N/A"
        lblMissingCurrents_slot1.Text = "N/A"


    End Sub
    ''' <summary>
    ''' Blank layout for slot 2, with the same control changes as slot 1.
    ''' </summary>
    Private Sub disableSlot2()
        lblSCMConfigurationPreText_slot2.Text = "N/A"
        lblSCMConfigurationPostText_slot2.Visible = False
        pnlComboSCMConfig_slot2.BackColor = Color.Cyan
        comboSCMConfig_slot2.Visible = False
        pnlTxtBoxSensorOutRating_slot2.BackColor = Color.Cyan
        txtBoxSensorOutRating_slot2.Visible = False
        pnlTxtBoxSensorInRating_slot2.BackColor = Color.Cyan
        txtBoxSensorInRating_slot2.Visible = False
        lblSCMDesc_slot2.Text = "Blank"
        lblSCMType_slot2.Text = "N/A"
        lblSensorIn_slot2.Text = "N/A"
        lblPhaseConfig_slot2.Text = "N/A"
        lblPhaseAngle_slot2.Text = "N/A"
        lblPhaseSequence_slot2.Text = "N/A"
        lblMissingCurrents_slot2.Text = "N/A"


    End Sub

    ''' <summary>
    ''' Blank layout for slot 3. The statements are ordered slightly differently, but the end state
    ''' matches slots 1 and 2.
    ''' </summary>
    Private Sub disableSlot3()
        lblSCMConfigurationPreText_slot3.Text = "N/A"
        lblSCMConfigurationPostText_slot3.Visible = False
        pnlComboSCMConfig_slot3.BackColor = Color.Cyan
        comboSCMConfig_slot3.Visible = False
        txtBoxSensorOutRating_slot3.Visible = False
        pnlTxtBoxSensorOutRating_slot3.BackColor = Color.Cyan
        pnlTxtBoxSensorInRating_slot3.BackColor = Color.Cyan
        txtBoxSensorInRating_slot3.Visible = False
        lblSCMDesc_slot3.Text = "Blank"
        lblSCMType_slot3.Text = "N/A"
        lblSensorIn_slot3.Text = "N/A"
        lblPhaseConfig_slot3.Text = "N/A"
        lblPhaseAngle_slot3.Text = "N/A"
        lblPhaseSequence_slot3.Text = "N/A"
        lblMissingCurrents_slot3.Text = "N/A"


    End Sub
#End Region
End Class
