' Loads the four SCM slots of the advanced configuration form from data tables the form already
' holds. initSlots fetches the asset's test sections and builds the application-type table. For
' each slot 1 to 4, it then either disables the slot with blank headers or fills its fields.
' initSCMSlots fills every slot's four correction combo boxes and the EAM filter with captions,
' selects the stored corrections for slots that are not blank, then hides each correction combo
' left without a selection. isSlotSCMBlank is the shared test both paths use to skip a slot, so
' they agree on which slots are blank while _dtSCMNumDataConfig is unchanged.
Imports Newtonsoft.Json
Imports belmemex.util
Imports ZenroLin
Imports belmemexEnums
Imports belmemexTypes
Imports belmemexUIControls
Imports System.Math
Imports AssetManager.FormEAC_SCMConfigurationAdvanced

Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits BelmemexForm

    ''' <summary>
    ''' Every correction combo is filled with all captions of its list, the same for each slot,
    ''' before any selection is attempted. The selection step in initCorrectionsComboBox relies on
    ''' FindStringExact finding those captions, so this fill has to come first.
    ''' </summary>
    Private Sub initSCMSlots()

        Dim integrationCh As New List(Of Integer)
        Dim invertCh As New List(Of Integer)
        Dim swapCh As New List(Of Integer)
        Dim repPS As New List(Of Integer)

        For Each drListItem As DataRow In _dtSCMSetupListValues.Rows
            ' ts_list_id decides which combo family a list row feeds: 30 feeds missing voltage, 28
            ' invert channel, 29 swap channel and 11 reversed phase sequence. Rows with any other
            ' id are ignored, and item order follows row order in the table.
            Select Case drListItem.Item("ts_list_id").ToString
                Case "30" 'update
                    integrationCh.Add(drListItem.Item("ts_list_value"))
                    Me.comboMissingVoltage_slot1.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboMissingVoltage_slot2.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboMissingVoltage_slot3.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboMissingVoltage_slot4.Items.Add(drListItem.Item("ts_caption"))
                Case "28" 'update
                    invertCh.Add(drListItem.Item("ts_list_value"))
                    Me.comboInvertChannel_slot1.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboInvertChannel_slot2.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboInvertChannel_slot3.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboInvertChannel_slot4.Items.Add(drListItem.Item("ts_caption"))
                Case "29" 'update
                    swapCh.Add(drListItem.Item("ts_list_value"))
                    Me.comboSwapChannel_slot1.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboSwapChannel_slot2.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboSwapChannel_slot3.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboSwapChannel_slot4.Items.Add(drListItem.Item("ts_caption"))
                Case "11"
                    repPS.Add(drListItem.Item("ts_list_value"))
                    Me.comboRevPS_slot1.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboRevPS_slot2.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboRevPS_slot3.Items.Add(drListItem.Item("ts_caption"))
                    Me.comboRevPS_slot4.Items.Add(drListItem.Item("ts_caption"))
            End Select
        Next

        ' The EAM filter shows the caption column; the stored filter is later selected by matching
        ' that caption text.
        For Each drEAMItem As DataRow In _dtEAMListValues.Rows
            comboEAMFilter.Items.Add(drEAMItem.Item("caption"))
        Next

        Dim intSlot As Integer = 0

        For intSlot = 1 To 4

            ' Lets pending window messages run between slots so the form stays responsive; event
            ' handlers may therefore fire while the combos are only partly set.
            System.Windows.Forms.Application.DoEvents()

            ' Blank slots get no selection at all, so their four combos stay at index -1 and are
            ' hidden by disableInactiveSCMCombos.
            If Not isSlotSCMBlank(intSlot, _dtSCMNumDataConfig) Then
                ' A filter expression such as slot=2 returns only that slot's correction rows. An
                ' empty result leaves the slot's combos unselected.
                Dim dataRows As DataRow() = _dtSCMCorrections.Select("slot=" & CStr(intSlot))
                Select Case intSlot
                    Case 1
                        initCorrectionsComboBox(dataRows, comboMissingVoltage_slot1, comboInvertChannel_slot1, comboSwapChannel_slot1, comboRevPS_slot1)
                    Case 2
                        initCorrectionsComboBox(dataRows, comboMissingVoltage_slot2, comboInvertChannel_slot2, comboSwapChannel_slot2, comboRevPS_slot2)
                    Case 3
                        initCorrectionsComboBox(dataRows, comboMissingVoltage_slot3, comboInvertChannel_slot3, comboSwapChannel_slot3, comboRevPS_slot3)
                    Case 4
                        initCorrectionsComboBox(dataRows, comboMissingVoltage_slot4, comboInvertChannel_slot4, comboSwapChannel_slot4, comboRevPS_slot4)

                End Select
            End If
        Next

        ' Finds the EAM list row whose index_key equals the eam_filter stored on the first
        ' _dtEAMInfo row. _dtEAMInfo needs at least one row, because Rows(0) throws otherwise and
        ' nothing in this method catches it.
        Dim eamData As DataRow = DirectCast(_dtEAMListValues.Rows.Cast(Of Object).
            Where(Function(column) column("index_key") = _dtEAMInfo.Rows(0).Item("eam_filter")).FirstOrDefault, DataRow)

        ' With no matching row the filter keeps whatever selection it had. With duplicate
        ' captions, FindStringExact picks the first one.
        If Not IsNothing(eamData) Then comboEAMFilter.SelectedIndex = comboEAMFilter.FindStringExact(eamData.Item("caption"))

        ' This has to run after every selection attempt, because it decides what to hide purely
        ' from SelectedIndex being -1.
        disableInactiveSCMCombos()

    End Sub

    ' helper function to init correction combo boxes
    ' purpose: reduce code
    Private Sub initCorrectionsComboBox(scm_corrections_datarow As DataRow(), ByRef combobox_missing_voltage As System.Windows.Forms.ComboBox, ByRef combobox_invert_channel As System.Windows.Forms.ComboBox,
                                        ByRef combobox_swap_channel As System.Windows.Forms.ComboBox, ByRef combobox_rev_phase_sequence As System.Windows.Forms.ComboBox)

        ' Each correction row gives its kind in ts_nc_id and its stored value in data_value. When
        ' several rows share a kind, the last one processed decides the selection.
        For Each drListItem As DataRow In scm_corrections_datarow

            System.Windows.Forms.Application.DoEvents()

            Dim drItemValue As String = drListItem.Item("data_value")

            ' Correction ids and list ids differ: correction 28 maps to list 30 (missing voltage),
            ' 29 to 28 (invert), 30 to 29 (swap) and 31 to 11 (reversed phase sequence). For
            ' example, a row with ts_nc_id 29 and data_value 1 selects, in the invert-channel
            ' combo, the caption of the list-28 row whose ts_list_value is 1.
            Select Case drListItem.Item("ts_nc_id").ToString
                Case "28" 'update
                    ' Looks up the list row whose ts_list_value equals this correction's data_value
                    ' and selects by its caption, not by index.
                    Dim dataRow As DataRow = DirectCast(_dtSCMSetupListValues.Rows.Cast(Of Object).
                        Where(Function(column) column("ts_list_id").ToString = "30" AndAlso column("ts_list_value") = drItemValue).FirstOrDefault, DataRow)

                    ' If the caption is not among the combo's items, FindStringExact returns -1.
                    ' That clears the selection, and the combo is later hidden.
                    If Not IsNothing(dataRow) Then combobox_missing_voltage.SelectedIndex = combobox_missing_voltage.FindStringExact(dataRow.Item("ts_caption"))
                Case "29" 'update
                    Dim dataRow As DataRow = DirectCast(_dtSCMSetupListValues.Rows.Cast(Of Object).
                        Where(Function(column) column("ts_list_id").ToString = "28" AndAlso column("ts_list_value") = drItemValue).FirstOrDefault, DataRow)

                    If Not IsNothing(dataRow) Then combobox_invert_channel.SelectedIndex = combobox_invert_channel.FindStringExact(dataRow.Item("ts_caption"))
                Case "30" 'update
                    Dim dataRow As DataRow = DirectCast(_dtSCMSetupListValues.Rows.Cast(Of Object).
                        Where(Function(column) column("ts_list_id").ToString = "29" AndAlso column("ts_list_value") = drItemValue).FirstOrDefault, DataRow)

                    If Not IsNothing(dataRow) Then combobox_swap_channel.SelectedIndex = combobox_swap_channel.FindStringExact(dataRow.Item("ts_caption"))
                Case "31" 'update
                    Dim dataRow As DataRow = DirectCast(_dtSCMSetupListValues.Rows.Cast(Of Object).
                        Where(Function(column) column("ts_list_id").ToString = "11" AndAlso column("ts_list_value") = drItemValue).FirstOrDefault, DataRow)

                    If Not IsNothing(dataRow) Then combobox_rev_phase_sequence.SelectedIndex = combobox_rev_phase_sequence.FindStringExact(dataRow.Item("ts_caption"))
            End Select

            System.Windows.Forms.Application.DoEvents()

        Next

    End Sub

    ''' <summary>
    ''' A slot counts as blank when its config row has scm_physical_type 0, 1 or 2, or
    ''' application_type 0. For example, type 3 with application 1 gives False, while type 3 with
    ''' application 0 gives True. A slot with no row makes FirstOrDefault yield Nothing; the column
    ''' access then throws and the Catch reports the slot as blank, as it does for any other failure
    ''' while reading or comparing.
    ''' </summary>
    Private Function isSlotSCMBlank(ByVal slot_number As Integer, ByVal scm_physical_type_datatable As DataTable) As Boolean
        Dim dataRow As DataRow

        isSlotSCMBlank = False

        Try

            dataRow = DirectCast(scm_physical_type_datatable.Rows.Cast(Of Object).
            Where(Function(column) column("slot") = slot_number).FirstOrDefault, DataRow)

            If dataRow("scm_physical_type") = "0" Or dataRow("scm_physical_type") = "1" Or dataRow("scm_physical_type") = "2" Or
                dataRow("application_type") = "0" Then
                isSlotSCMBlank = True
            End If

        Catch e As Exception

            isSlotSCMBlank = True

        End Try

    End Function

    ' hides combo box if the value is not set in db
    Private Sub disableInactiveSCMCombos()
        ' Covers all sixteen correction combos, four kinds for each of the four slots. A hidden
        ' combo's panel is painted cyan in its place, and nothing here makes a combo visible again
        ' once hidden.
        If Me.comboMissingVoltage_slot1.SelectedIndex = -1 Then
            Me.comboMissingVoltage_slot1.Visible = False
            Me.pnlComboMissingVoltage_slot1.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboMissingVoltage_slot2.SelectedIndex = -1 Then
            Me.comboMissingVoltage_slot2.Visible = False
            Me.pnlComboMissingVoltage_slot2.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboMissingVoltage_slot3.SelectedIndex = -1 Then
            Me.comboMissingVoltage_slot3.Visible = False
            Me.pnlComboMissingVoltage_slot3.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboMissingVoltage_slot4.SelectedIndex = -1 Then
            Me.comboMissingVoltage_slot4.Visible = False
            Me.pnlComboMissingVoltage_slot4.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboInvertChannel_slot1.SelectedIndex = -1 Then
            Me.comboInvertChannel_slot1.Visible = False
            Me.pnlComboInvertChannel_slot1.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboInvertChannel_slot2.SelectedIndex = -1 Then
            Me.comboInvertChannel_slot2.Visible = False
            Me.pnlComboInvertChannel_slot2.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboInvertChannel_slot3.SelectedIndex = -1 Then
            Me.comboInvertChannel_slot3.Visible = False
            Me.pnlComboInvertChannel_slot3.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboInvertChannel_slot4.SelectedIndex = -1 Then
            Me.comboInvertChannel_slot4.Visible = False
            Me.pnlComboInvertChannel_slot4.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboSwapChannel_slot1.SelectedIndex = -1 Then
            Me.comboSwapChannel_slot1.Visible = False
            Me.pnlComboSwapChannel_slot1.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboSwapChannel_slot2.SelectedIndex = -1 Then
            Me.comboSwapChannel_slot2.Visible = False
            Me.pnlComboSwapChannel_slot2.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboSwapChannel_slot3.SelectedIndex = -1 Then
            Me.comboSwapChannel_slot3.Visible = False
            Me.pnlComboSwapChannel_slot3.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboSwapChannel_slot4.SelectedIndex = -1 Then
            Me.comboSwapChannel_slot4.Visible = False
            Me.pnlComboSwapChannel_slot4.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboRevPS_slot1.SelectedIndex = -1 Then
            Me.comboRevPS_slot1.Visible = False
            Me.pnlComboRevPS_slot1.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboRevPS_slot2.SelectedIndex = -1 Then
            Me.comboRevPS_slot2.Visible = False
            Me.pnlComboRevPS_slot2.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboRevPS_slot3.SelectedIndex = -1 Then
            Me.comboRevPS_slot3.Visible = False
            Me.pnlComboRevPS_slot3.BackColor = System.Drawing.Color.Cyan
        End If
        If Me.comboRevPS_slot4.SelectedIndex = -1 Then
            Me.comboRevPS_slot4.Visible = False
            Me.pnlComboRevPS_slot4.BackColor = System.Drawing.Color.Cyan
        End If
    End Sub

    ''' <summary>
    ''' Sets the header labels and field values of each slot from the SCM config rows, switching
    ''' blank slots to their disabled layout.
    ''' </summary>
    Private Sub initSlots()
        Try

            ' Reloads the asset's test types into _dsTestSections each time this runs, replacing
            ' the earlier data set.
            _dsTestSections = PdO.getBelmeMexTestTypesByAssetList(_AssetOrgSite, _AssetUUID)

            ' Keeps the distinct test_section values of the first table in first-seen order,
            ' leaving out empty ones.
            Dim uniqueList As IEnumerable(Of String) = _dsTestSections.Tables(0).
                AsEnumerable().
                Where(Function(c) c("test_section") <> String.Empty).
                Select(Function(c) CStr(c("test_section"))).Distinct()

            Dim testSectionList As List(Of String) = uniqueList.ToList()

            Dim correctionsList As New List(Of String)
            correctionsList.Add("Voltage")
            correctionsList.Add("Current")
            correctionsList.Add("Inrush")

            ' _dsApplicationTypes is rebuilt from scratch as one table, application_types, pairing
            ' Voltage=1, Current=2 and Inrush=3 in the same order as correctionsList.
            _dsApplicationTypes = New DataSet()

            Dim dtApplicationTypes As New DataTable("application_types")
            dtApplicationTypes.Columns.Add("name", GetType(String))
            dtApplicationTypes.Columns.Add("value", GetType(Integer))

            dtApplicationTypes.Rows.Add("Voltage", 1)
            dtApplicationTypes.Rows.Add("Current", 2)
            dtApplicationTypes.Rows.Add("Inrush", 3)

            _dsApplicationTypes.Tables.Add(dtApplicationTypes)

            Dim intSlot As Integer = 0

            For intSlot = 1 To 4

                System.Windows.Forms.Application.DoEvents()

                ' The config rows for this slot feed the header setter and the field filler. The
                ' blank check below reads the same table, so a slot with no rows here also counts
                ' as blank.
                Dim physicalSlotDataRows As DataRow() = _dtSCMNumDataConfig.Select("slot=" & intSlot.ToString)

                Select Case intSlot
                    Case 1

                        ' Each slot is enabled first and disabled again only if blank, so a rerun
                        ' starts every slot from the enabled state.
                        enableSlot1()

                        setSCMSlotHeaders(lblSCMDesc_Slot1, lblSCMType_slot1, physicalSlotDataRows)

                        If isSlotSCMBlank(intSlot, _dtSCMNumDataConfig) Then

                            disableSlot1(False)

                            ' Blank slots get their headers from the channel tables instead of
                            ' from field values.
                            setBlankSlotHeaders(intSlot, lblSCMDesc_Slot1, lblSCMType_slot1, _dtChannelItems, _dtSCMOnChannel)

                        Else

                            ' Only the slot's own labels, text boxes, built combo fields,
                            ' missing-voltage combo and panel change from slot to slot. The lists
                            ' built above are passed unchanged to every slot.
                            fillSlotFields(lblSensorIn_slot1, lblApplicationType_slot1, lblTestSection_slot1,
                                txtBoxSensorInRating_slot1, txtBoxSensorOutRating_slot1, txtSensorRatio_slot1, correctionsList, _slot4ChannelsList, testSectionList,
                                _builtPhaseConfigCombo_slot1, _builtPhaseSequenceCombo_slot1, _builtPhaseAngleCombo_slot1, _builtMissingCurrentsCombo_slot1, intSlot, _
                                physicalSlotDataRows, correctionsList, comboMissingVoltage_slot1, pnlComboMissingVoltage_slot1)
                        End If

                        Exit Select

                    Case 2

                        enableSlot2()

                        setSCMSlotHeaders(lblSCMDesc_slot2, lblSCMType_slot2, physicalSlotDataRows)

                        If isSlotSCMBlank(intSlot, _dtSCMNumDataConfig) Then

                            disableSlot2(False)

                            setBlankSlotHeaders(intSlot, lblSCMDesc_slot2, lblSCMType_slot2, _dtChannelItems, _dtSCMOnChannel)

                        Else

                            fillSlotFields(lblSensorIn_slot2, lblApplicationType_slot2, lblTestSection_slot2, txtBoxSensorInRating_slot2, txtBoxSensorOutRating_slot2,
                                txtSensorRatio_slot2, correctionsList, _slot4ChannelsList, testSectionList,
                                _builtPhaseConfigCombo_slot2, _builtPhaseSequenceCombo_slot2, _builtPhaseAngleCombo_slot2, _builtMissingCurrentsCombo_slot2, intSlot, _
                                physicalSlotDataRows, correctionsList, comboMissingVoltage_slot2, pnlComboMissingVoltage_slot2)
                        End If

                        Exit Select

                    Case 3

                        enableSlot3()

                        setSCMSlotHeaders(lblSCMDesc_slot3, lblSCMType_slot3, physicalSlotDataRows)

                        If isSlotSCMBlank(intSlot, _dtSCMNumDataConfig) Then

                            disableSlot3(False)

                            setBlankSlotHeaders(intSlot, lblSCMDesc_slot3, lblSCMType_slot3, _dtChannelItems, _dtSCMOnChannel)

                        Else

                            fillSlotFields(lblSensorIn_slot3, lblApplicationType_slot3, lblTestSection_slot3, txtBoxSensorInRating_slot3, txtBoxSensorOutRating_slot3,
                                txtSensorRatio_slot3, correctionsList, _slot4ChannelsList, testSectionList,
                                _builtPhaseConfigCombo_slot3, _builtPhaseSequenceCombo_slot3, _builtPhaseAngleCombo_slot3, _builtMissingCurrentsCombo_slot3, intSlot, _
                                physicalSlotDataRows, correctionsList, comboMissingVoltage_slot3, pnlComboMissingVoltage_slot3)
                        End If

                        Exit Select

                    Case 4

                        enableSlot4()

                        setSCMSlotHeaders(lblSCMDesc_slot4, lblSCMType_slot4, physicalSlotDataRows)

                        If isSlotSCMBlank(intSlot, _dtSCMNumDataConfig) Then

                            disableSlot4(False)

                            setBlankSlotHeaders(intSlot, lblSCMDesc_slot4, lblSCMType_slot4, _dtChannelItems, _dtSCMOnChannel)

                        Else

                            fillSlotFields(lblSensorIn_slot4, lblApplicationType_slot4, lblTestSection_slot4, txtBoxSensorInRating_slot4, txtBoxSensorOutRating_slot4,
                                txtSensorRatio_slot4, correctionsList, _slot4ChannelsList, testSectionList,
                                _builtPhaseConfigCombo_slot4, _builtPhaseSequenceCombo_slot4, _builtPhaseAngleCombo_slot4, _builtMissingCurrentsCombo_slot4, intSlot, _
                                physicalSlotDataRows, correctionsList, comboMissingVoltage_slot4, pnlComboMissingVoltage_slot4)
                        End If

                        ' Only slot 4 yields again after filling; the other slots yield only at
                        ' the top of the loop.
                        System.Windows.Forms.Application.DoEvents()

                        Exit Select
                End Select

            Next

        Catch ex As Exception
            ' The exception is written to the console and not rethrown. An error in one slot
            ' therefore stops the loop, later slots keep their previous state, and the caller
            ' carries on with a partly loaded form.
            Console.Write(ex.ToString)
        End Try

    End Sub

End Class
