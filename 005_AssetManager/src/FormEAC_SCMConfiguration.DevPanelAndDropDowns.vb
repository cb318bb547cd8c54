' Works out each SCM slot's fixed conversion factor and fills the four slot configuration
' drop-downs on the configuration form. buildDropDownLists turns the rows of _dtDroplist into
' sorted items for each slot's combo. It then passes each slot's _dtChannelItems rows to
' fillSlotSCMCOnfigDropDownLists. buildDevModePanelALL reads the same tables, plus one slot's
' combo text and phase-config label, to find a row in the default calc factor table. It stores
' that row's fixed_conversion_factor in the slot's _fixedConversionFactor_slotN field, so both
' methods depend on the form's DataTables and dataset being loaded first.
Imports belmemex.Adaptation
Imports belmemex.dao
Imports belmemex.entity
Imports belmemex.util
Imports belmemex.util.util
Imports belmemex.Leveled_Util
Partial Public Class FormEAC_SCMConfiguration
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Sets one slot's _fixedConversionFactor_slotN. It takes a fixed default by physical type when
    ''' the slot's physical configuration is 0, and otherwise uses the slot's drop-down and phase
    ''' selections. Any exception is caught and discarded, and because the field assignment is
    ''' always the last step, the slot keeps its previous factor whenever a step fails.
    ''' </summary>
    Private Sub buildDevModePanelALL(slot_number As String)

        Try
            ' FirstOrDefault returns Nothing when no row has this slot, and reading a column of
            ' Nothing on the next line throws. The Catch then ends the method.
            Dim scm_numdataRow As DataRow = (From scmNum In _dtSCMNumDataConfig.Rows Where scmNum("slot") = slot_number).FirstOrDefault()
            Dim scm_physical_Type As String = scm_numdataRow("scm_physical_type").ToString.Trim()
            Dim scm_channel_configDR As DataRow = (From config In _dtChannelItems.Rows Where config("slot") = slot_number).FirstOrDefault()
            Dim scm_physical_configuration As String = CType(scm_channel_configDR("scm_physical_configuration"), String)
            Dim resultRow As DataRow


            Dim ed As DataTable = _scmConfigDS.Tables("q_belmemex_ref_scm_default_calc_factor")
            ' With late binding the string is compared as a number, so "0" takes the default path
            ' and any other number uses the selections. A non-numeric value throws and lands in
            ' the Catch.
            If scm_physical_configuration = 0 Then
                ' The first default row whose physical type text equals the slot's type supplies
                ' the factor.
                resultRow = (From ed_row In ed.Rows Where (ed_row("scm_physical_type").ToString = scm_physical_Type)).FirstOrDefault()
                Dim fixedConversionFactor As String = resultRow("fixed_conversion_factor")
                ' The slot string is converted to a number for each Case, so slot "3" writes
                ' _fixedConversionFactor_slot3. A slot outside 1 to 4 writes no field.
                Select Case CType(slot_number, String)
                    Case 1
                        _fixedConversionFactor_slot1 = fixedConversionFactor
                    Case 2
                        _fixedConversionFactor_slot2 = fixedConversionFactor
                    Case 3
                        _fixedConversionFactor_slot3 = fixedConversionFactor
                    Case 4
                        _fixedConversionFactor_slot4 = fixedConversionFactor
                End Select
            Else


                Dim drDropList As DataRow = Nothing
                Dim drListValues As DataRow = Nothing

                Select Case CType(slot_number, String)
                    Case 1
                        ' Prefers the slot's row whose configuration value equals the combo text.
                        ' If the text matches none, it falls back to the slot's first row, so a
                        ' configuration number is still available.
                        drDropList = (From column In _dtDroplist.Rows Where (column("slot") = "1") And (column("scm_physical_configuration_value") = comboSCMConfig_slot1.Text)).FirstOrDefault()
                        If IsNothing(drDropList) Then
                            drDropList = (From column In _dtDroplist.Rows Where (column("slot") = "1")).FirstOrDefault()
                        End If
                        ' The phase label caption picks a list-values row, matched without regard
                        ' to slot. When none matches, the lookup below drops its physical-value
                        ' condition.
                        drListValues = (From column In _dtListValues.Rows Where (column("ts_caption") = lblPhaseConfig_slot1.Text)).FirstOrDefault()
                    Case 2
                        drDropList = (From column In _dtDroplist.Rows Where (column("slot") = "2") And (column("scm_physical_configuration_value") = comboSCMConfig_slot2.Text)).FirstOrDefault()
                        If IsNothing(drDropList) Then
                            drDropList = (From column In _dtDroplist.Rows Where (column("slot") = "2")).FirstOrDefault()
                        End If


                        drListValues = (From column In _dtListValues.Rows Where (column("ts_caption") = lblPhaseConfig_slot2.Text)).FirstOrDefault()
                    Case 3
                        drDropList = (From column In _dtDroplist.Rows Where (column("slot") = "3") And (column("scm_physical_configuration_value") = comboSCMConfig_slot3.Text)).FirstOrDefault()
                        If IsNothing(drDropList) Then
                            drDropList = (From column In _dtDroplist.Rows Where (column("slot") = "3")).FirstOrDefault()
                        End If


                        drListValues = (From column In _dtListValues.Rows Where (column("ts_caption") = lblPhaseConfig_slot3.Text)).FirstOrDefault()
                    Case 4
                        drDropList = (From column In _dtDroplist.Rows Where (column("slot") = "4") And (column("scm_physical_configuration_value") = comboSCMConfig_slot4.Text)).FirstOrDefault()
                        If IsNothing(drDropList) Then
                            drDropList = (From column In _dtDroplist.Rows Where (column("slot") = "4")).FirstOrDefault()
                        End If


                        drListValues = (From column In _dtListValues.Rows Where (column("ts_caption") = lblPhaseConfig_slot4.Text)).FirstOrDefault()
                End Select

                ' If the slot has no rows in _dtDroplist at all, no factor is assigned.
                If Not IsNothing(drDropList) Then
                    If Not IsNothing(drListValues) Then
                        ' Matches type, configuration number and physical value, where the stored
                        ' physical value is one above the list's order number. For example,
                        ' ts_order_number 2 selects the row with scm_physical_value 3.
                        resultRow = (From column In ed.Rows
                                     Where (CType(column("scm_physical_type"), String) = scm_physical_Type And CType(column("scm_physical_configuration_number"), Decimal) = drDropList("scm_physical_configuration_number")) And CType(column("scm_physical_value"), Integer) = drListValues("ts_order_number") + 1).FirstOrDefault()

                        Dim fixedConversionFactor As String = resultRow("fixed_conversion_factor")
                        Select Case CType(slot_number, String)
                            Case 1
                                _fixedConversionFactor_slot1 = fixedConversionFactor
                            Case 2
                                _fixedConversionFactor_slot2 = fixedConversionFactor
                            Case 3
                                _fixedConversionFactor_slot3 = fixedConversionFactor
                            Case 4
                                _fixedConversionFactor_slot4 = fixedConversionFactor
                        End Select
                    Else

                        ' With no phase row, the first row for this type and configuration number
                        ' is used, whatever its physical value.
                        resultRow = (From column In ed.Rows Where (CType(column("scm_physical_type"), String) = scm_physical_Type And CType(column("scm_physical_configuration_number"), Decimal) = drDropList("scm_physical_configuration_number"))).FirstOrDefault()


                        Dim fixedConversionFactor As String = resultRow("fixed_conversion_factor")
                        Select Case CType(slot_number, String)
                            Case 1
                                _fixedConversionFactor_slot1 = fixedConversionFactor
                            Case 2
                                _fixedConversionFactor_slot2 = fixedConversionFactor
                            Case 3
                                _fixedConversionFactor_slot3 = fixedConversionFactor
                            Case 4
                                _fixedConversionFactor_slot4 = fixedConversionFactor
                        End Select
                    End If
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Adds each slot's configuration values to its combo, then hands each slot to
    ''' fillSlotSCMCOnfigDropDownLists together with its pre- and post-text labels. Items are
    ''' appended to whatever the combos already hold.
    ''' </summary>
    Private Sub buildDropDownLists()
        Dim slot1Converts As Boolean = False
        Dim slot2Converts As Boolean = False
        Dim slot3Converts As Boolean = False
        Dim slot4Converts As Boolean = False

        Dim listSlot1 As New List(Of Double)()
        Dim listSlot2 As New List(Of Double)()
        Dim listSlot3 As New List(Of Double)()
        Dim listSlot4 As New List(Of Double)()
        ' Each row adds one value to its slot's list, and rows whose slot is not 1 to 4 are
        ' skipped. A slot counts as converting if any of its rows has physical type "40" or "41".
        For Each row As DataRow In _dtDroplist.Rows
            Select Case row("slot").ToString()
                Case "1"
                    listSlot1.Add(row("scm_physical_configuration_value")) 'should never be needed in slot 1
                    If row("scm_physical_type") = "40" Or row("scm_physical_type") = "41" Then slot1Converts = True
                Case "2"
                    listSlot2.Add(row("scm_physical_configuration_value")) 'used for TT/TE; AT (when Temp EU selected...)
                    If row("scm_physical_type") = "40" Or row("scm_physical_type") = "41" Then slot2Converts = True
                Case "3"
                    listSlot3.Add(row("scm_physical_configuration_value")) 'used for Phase of MCT
                    If row("scm_physical_type") = "40" Or row("scm_physical_type") = "41" Then slot3Converts = True
                Case "4"
                    listSlot4.Add(row("scm_physical_configuration_value")) 'used for gear condition of MCT... ??
                    If row("scm_physical_type") = "40" Or row("scm_physical_type") = "41" Then slot4Converts = True
            End Select
        Next

        ' Sorts ascending by numeric value, so 10, 2.5, 4 becomes 2.5, 4, 10.
        listSlot1.Sort(Function(valueA As Double, valueB As Double) valueA.CompareTo(valueB))
        listSlot2.Sort(Function(valueA As Double, valueB As Double) valueA.CompareTo(valueB))
        listSlot3.Sort(Function(valueA As Double, valueB As Double) valueA.CompareTo(valueB))
        listSlot4.Sort(Function(valueA As Double, valueB As Double) valueA.CompareTo(valueB))


        ' On a converting slot, 4 and 10 are added as the strings "4.0" and "10.0". Every other
        ' value is added as a Double and shows in its default form, such as "2.5" or "6".
        ' buildDevModePanelALL compares the combo's Text with scm_physical_configuration_value, so
        ' this formatting feeds that match.
        For Each itmSlot1 As Double In listSlot1
            If (itmSlot1 = 4.0 And slot1Converts = True) Then
                comboSCMConfig_slot1.Items.Add(itmSlot1.ToString("0.0"))
            ElseIf (itmSlot1 = 10.0 And slot1Converts = True) Then
                comboSCMConfig_slot1.Items.Add(itmSlot1.ToString("0.0"))
            Else
                comboSCMConfig_slot1.Items.Add(itmSlot1)
            End If
        Next
        ' Slot 2 follows the same formatting rule, using slot2Converts.
        For Each itmSlot2 As Double In listSlot2
            If (itmSlot2 = 4.0 And slot2Converts = True) Then
                comboSCMConfig_slot2.Items.Add(itmSlot2.ToString("0.0"))
            ElseIf (itmSlot2 = 10.0 And slot2Converts = True) Then
                comboSCMConfig_slot2.Items.Add(itmSlot2.ToString("0.0"))
            Else
                comboSCMConfig_slot2.Items.Add(itmSlot2)
            End If
        Next
        ' Slot 3 follows the same formatting rule, using slot3Converts.
        For Each itmSlot3 As Double In listSlot3
            If (itmSlot3 = 4.0 And slot3Converts = True) Then
                comboSCMConfig_slot3.Items.Add(itmSlot3.ToString("0.0"))
            ElseIf (itmSlot3 = 10.0 And slot3Converts = True) Then
                comboSCMConfig_slot3.Items.Add(itmSlot3.ToString("0.0"))
            Else
                comboSCMConfig_slot3.Items.Add(itmSlot3)
            End If
        Next

        ' Slot 4 follows the same formatting rule, using slot4Converts.
        For Each itmSlot4 As Double In listSlot4
            If (itmSlot4 = 4.0 And slot4Converts = True) Then
                comboSCMConfig_slot4.Items.Add(itmSlot4.ToString("0.0"))
            ElseIf (itmSlot4 = 10.0 And slot4Converts = True) Then
                comboSCMConfig_slot4.Items.Add(itmSlot4.ToString("0.0"))
            Else
                comboSCMConfig_slot4.Items.Add(itmSlot4)
            End If
        Next

        ' Runs only after all four combos hold their values. Each slot's channel rows come from
        ' the DataTable filter expression "slot=N", for example "slot=2" for the second pass.
        For i As Integer = 1 To 4
            Dim items As DataRow() = _dtChannelItems.[Select]("slot=" & i)
            Select Case i
                Case 1
                    fillSlotSCMCOnfigDropDownLists(i, items, comboSCMConfig_slot1, lblSCMConfigurationPreText_slot1, lblSCMConfigurationPostText_slot1)
                Case 2
                    fillSlotSCMCOnfigDropDownLists(i, items, comboSCMConfig_slot2, lblSCMConfigurationPreText_slot2, lblSCMConfigurationPostText_slot2)
                Case 3
                    fillSlotSCMCOnfigDropDownLists(i, items, comboSCMConfig_slot3, lblSCMConfigurationPreText_slot3, lblSCMConfigurationPostText_slot3)
                Case 4
                    fillSlotSCMCOnfigDropDownLists(i, items, comboSCMConfig_slot4, lblSCMConfigurationPreText_slot4, lblSCMConfigurationPostText_slot4)
            End Select

        Next

    End Sub
End Class
