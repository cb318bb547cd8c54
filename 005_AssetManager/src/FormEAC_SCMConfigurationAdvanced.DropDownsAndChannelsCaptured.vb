' Fills and selects this form's per-slot combo boxes from three DataTables. _dtDroplist supplies
' the configuration choices, _dtChannelItems the value and physical channel each slot holds, and
' _dtSCMOnChannel a type code that decides whether a selection is applied again.
' buildDropDownLists is the entry point: it loads each slot's config combo with sorted values,
' then for slots 1 to 4 in turn calls fillSlotSCMCOnfigDropDownLists to select the held value and
' set the pre/post labels, and buildChannelCapturedSlot to select the channels-captured entry.
' Every selection here is made by FindStringExact on item text, so the combos must be filled
' before anything is selected, and a text with no matching item leaves no selection. The
' slot-specific helpers hide empty slot-4 combos and pick channel combinations from fixed channel
' triples.
Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Hides the four slot-4 detail combos and colours each one's backing panel cyan when they have
    ''' nothing to offer. A combo that is already hidden is left as it is, so this never makes a
    ''' control visible again.
    ''' </summary>
    Private Sub toggleComboBoxesSlot4()
        'combo box config slot 4
        If comboSCMConfig_slot4.Items.Count = 0 Then
            comboPhaseConfig_slot4.Visible = False
            pnlComboPhaseConfig_slot4.BackColor = Color.Cyan
            comboPhaseAngle_slot4.Visible = False
            pnlComboPhaseAngle_slot4.BackColor = Color.Cyan
            comboPhaseSeq_slot4.Visible = False
            pnlComboPhaseSeq_slot4.BackColor = Color.Cyan
            comboMissingCurrent_slot4.Visible = False
            pnlComboMissingCurrent_slot4.BackColor = Color.Cyan
        Else
            ' With configurations present, each visible detail combo is hidden only if its own
            ' list is empty.
            If comboPhaseConfig_slot4.Visible = True Then
                If comboPhaseConfig_slot4.Items.Count = 0 Then
                    comboPhaseConfig_slot4.Visible = False
                    pnlComboPhaseConfig_slot4.BackColor = Color.Cyan
                End If
            End If
            If comboPhaseAngle_slot4.Visible = True Then
                If comboPhaseAngle_slot4.Items.Count = 0 Then
                    comboPhaseAngle_slot4.Visible = False
                    pnlComboPhaseAngle_slot4.BackColor = Color.Cyan
                End If
            End If
            If comboPhaseSeq_slot4.Visible = True Then
                If comboPhaseSeq_slot4.Items.Count = 0 Then
                    comboPhaseSeq_slot4.Visible = False
                    pnlComboPhaseSeq_slot4.BackColor = Color.Cyan
                End If
            End If
            If comboMissingCurrent_slot4.Visible = True Then
                If comboMissingCurrent_slot4.Items.Count = 0 Then
                    comboMissingCurrent_slot4.Visible = False
                    pnlComboMissingCurrent_slot4.BackColor = Color.Cyan
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes False to disableSlot1 through disableSlot4, in slot order.
    ''' </summary>
    Private Sub disableAllSlots()
        disableSlot1(False)
        disableSlot2(False)
        disableSlot3(False)
        disableSlot4(False)
    End Sub


    ''' <summary>
    ''' Appends each slot's configuration values from _dtDroplist to its config combo, then selects
    ''' each slot's held configuration and captured channels. Items are added without clearing, so
    ''' the combos are expected to start empty if each droplist row is to give exactly one item.
    ''' </summary>
    Private Sub buildDropDownLists()

        ' One flag per slot, set when any droplist row for that slot has scm_physical_type 40 or
        ' 41; it changes how the values 4 and 10 are shown below.
        Dim slot1TurnOnShow320 As Boolean = False
        Dim slot2TurnOnShow320 As Boolean = False
        Dim slot3TurnOnShow320 As Boolean = False
        Dim slot4TurnOnShow320 As Boolean = False

        Dim slot1CfgList As New List(Of Double)
        Dim slot2CfgList As New List(Of Double)
        Dim slot3CfgList As New List(Of Double)
        Dim slot4CfgList As New List(Of Double)

        For Each r As DataRow In _dtDroplist.Rows
            ' Rows are routed by the text of their slot column, and a row whose slot is not "1" to
            ' "4" is ignored. Duplicate values are kept, one list entry per row.
            Select Case r.Item("slot").ToString
                Case "1"
                    slot1CfgList.Add(r.Item("scm_physical_configuration_value"))
                    ' Every row is read before any item is added, so one type 40 or 41 row affects
                    ' how 4 and 10 are shown for the whole slot, whatever its position among the
                    ' rows.
                    If r.Item("scm_physical_type") = "40" Or
                       r.Item("scm_physical_type") = "41" Then
                        slot1TurnOnShow320 = True
                    End If

                Case "2"
                    slot2CfgList.Add(r.Item("scm_physical_configuration_value"))
                    If r.Item("scm_physical_type") = "40" Or
                       r.Item("scm_physical_type") = "41" Then
                        slot2TurnOnShow320 = True
                    End If


                Case "3"
                    slot3CfgList.Add(r.Item("scm_physical_configuration_value"))
                    If r.Item("scm_physical_type") = "40" Or
                       r.Item("scm_physical_type") = "41" Then
                        slot3TurnOnShow320 = True
                    End If


                Case "4"
                    slot4CfgList.Add(r.Item("scm_physical_configuration_value"))
                    If r.Item("scm_physical_type") = "40" Or
                       r.Item("scm_physical_type") = "41" Then
                        slot4TurnOnShow320 = True
                    End If
            End Select
        Next

        ' CompareTo on Double gives a numeric ascending order, so 10 follows 4 instead of coming
        ' before it as it would in a text sort.
        slot1CfgList.Sort(Function(valueA, valueB) valueA.CompareTo(valueB))
        slot2CfgList.Sort(Function(valueA, valueB) valueA.CompareTo(valueB))
        slot3CfgList.Sort(Function(valueA, valueB) valueA.CompareTo(valueB))
        slot4CfgList.Sort(Function(valueA, valueB) valueA.CompareTo(valueB))

        Dim x As Double
        ' When the slot's flag is set, 4 and 10 go in as the strings "4.0" and "10.0", and every
        ' other value is added as a Double and shows its default text. Example: values 10, 4, 7
        ' are sorted to 4, 7, 10 and shown as "4.0", "7", "10.0"; without the flag they show as
        ' "4", "7", "10". Later selection matches on this text.
        For Each x In slot1CfgList
            'testing slot 1
            If x = 4 And slot1TurnOnShow320 Then
                comboSCMConfig_slot1.Items.Add(x.ToString("0.0"))
            ElseIf x = 10 And slot1TurnOnShow320 Then
                comboSCMConfig_slot1.Items.Add(x.ToString("0.0"))
            Else
                comboSCMConfig_slot1.Items.Add(x)
            End If
        Next

        ' Same display rule as slot 1, driven by slot 2's flag.
        For Each x In slot2CfgList
            If x = 4 And slot2TurnOnShow320 Then
                comboSCMConfig_slot2.Items.Add(x.ToString("0.0"))
            ElseIf x = 10 And slot2TurnOnShow320 Then
                comboSCMConfig_slot2.Items.Add(x.ToString("0.0"))
            Else
                comboSCMConfig_slot2.Items.Add(x)
            End If
        Next

        ' Same display rule as slot 1, driven by slot 3's flag.
        For Each x In slot3CfgList
            If x = 4 And slot3TurnOnShow320 Then
                comboSCMConfig_slot3.Items.Add(x.ToString("0.0"))
            ElseIf x = 10 And slot3TurnOnShow320 Then
                comboSCMConfig_slot3.Items.Add(x.ToString("0.0"))
            Else
                comboSCMConfig_slot3.Items.Add(x)
            End If
        Next

        ' Same display rule as slot 1, driven by slot 4's flag.
        For Each x In slot4CfgList
            If x = 4 And slot4TurnOnShow320 Then
                comboSCMConfig_slot4.Items.Add(x.ToString("0.0"))
            ElseIf x = 10 And slot4TurnOnShow320 Then
                comboSCMConfig_slot4.Items.Add(x.ToString("0.0"))
            Else
                comboSCMConfig_slot4.Items.Add(x)
            End If
        Next

        ' Held values are applied only after all four config combos are filled, and within each
        ' slot the config selection runs before the channel selection.
        For slot_number As Integer = 1 To 4
            ' The filter is a DataTable expression such as "slot=3", comparing the slot column to
            ' the number.
            Dim channel_items_datarow = _dtChannelItems.Select("slot=" & slot_number)
            Select Case slot_number
                Case 1
                    fillSlotSCMCOnfigDropDownLists(slot_number, channel_items_datarow, comboSCMConfig_slot1, lblSCMConfigurationPreText_slot1, lblSCMConfigurationPostText_slot1)

                Case 2
                    fillSlotSCMCOnfigDropDownLists(slot_number, channel_items_datarow, comboSCMConfig_slot2, lblSCMConfigurationPreText_slot2, lblSCMConfigurationPostText_slot2)

                Case 3
                    fillSlotSCMCOnfigDropDownLists(slot_number, channel_items_datarow, comboSCMConfig_slot3, lblSCMConfigurationPreText_slot3, lblSCMConfigurationPostText_slot3)

                Case 4
                    fillSlotSCMCOnfigDropDownLists(slot_number, channel_items_datarow, comboSCMConfig_slot4, lblSCMConfigurationPreText_slot4, lblSCMConfigurationPostText_slot4)

            End Select

            buildChannelCapturedSlot(slot_number)
        Next

    End Sub



    ''' <summary>
    ''' Selects, in the slot's config combo, the value held by each of the slot's channel rows, and
    ''' sets the pre- and post-value labels from the matching droplist row. Rows are applied in
    ''' order and each overwrites the selection and labels, so the last row with a non-empty value
    ''' decides what is shown. Nothing changes when isSlotSCMBlank returns True for this slot
    ''' against _dtSCMNumDataConfig.
    ''' </summary>
    Private Sub fillSlotSCMCOnfigDropDownLists(ByVal slot_number As Integer, channel_items_datarow() As DataRow, ByRef combobox_scm_config As ComboBox, ByRef lbl_scm_config_pre_text As Label, ByRef lbl_scm_config_post_text As Label)

        If isSlotSCMBlank(slot_number, _dtSCMNumDataConfig) Then Exit Sub

        For Each channel_item_row As DataRow In channel_items_datarow
            ' DoEvents lets the form handle pending window messages between rows, so other event
            ' handlers can run while this loop is still going.
            Application.DoEvents()
            Dim scm_physical_configuration As String = channel_item_row.Item("scm_physical_configuration")
            ' DBNull becomes an empty string so that the check below skips it.
            Dim scm_physical_configuration_value As String = If(IsDBNull(channel_item_row.Item("scm_physical_configuration_value")), String.Empty, channel_item_row.Item("scm_physical_configuration_value"))
            ' An empty or DBNull value skips only this row; later channel rows for the slot are
            ' still applied.
            If String.IsNullOrEmpty(scm_physical_configuration_value) Then Continue For

            'this is just a check to add the value if somehow the value isn't contained within the droplist
            Dim rowData As DataRow = _dtDroplist.Rows.Cast(Of Object).Where(Function(r) r.Item("scm_physical_configuration").Equals(scm_physical_configuration)).FirstOrDefault
            ' First path: the droplist knows this configuration, so the droplist's value for it is
            ' selected, not the channel row's own value.
            If Not IsNothing(rowData) Then
                ' FindStringExact returns -1 when no item text matches, and setting -1 clears the
                ' selection instead of keeping the previous one.
                combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(rowData.Item("scm_physical_configuration_value"))
                ' A DBNull label leaves the previous text, which may come from an earlier channel
                ' row.
                If Not (IsDBNull(rowData.Item("pre_value_label"))) Then lbl_scm_config_pre_text.Text = rowData.Item("pre_value_label")
                If Not (IsDBNull(rowData.Item("post_value_label"))) Then lbl_scm_config_post_text.Text = rowData.Item("post_value_label")

                ' _dtSCMOnChannel must hold a row labelled "scm_on_chan"; if it has none,
                ' FirstOrDefault gives Nothing and reading its type on the next line throws.
                Dim row_scm_on_chan As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(r) r.Item("label").Equals("scm_on_chan")).FirstOrDefault
                ' For type "20" (commented as combobox) the selection is applied again; any other
                ' type keeps the selection made above.
                Select Case row_scm_on_chan.Item("scm_physical_type").ToString.Trim
                    Case "20"  'combobox
                        Dim row_chan_config As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(r) r.Item("scm_physical_configuration").Equals(scm_physical_configuration)).FirstOrDefault
                        ' This is the same lookup as rowData, so this branch selects the same
                        ' droplist value again.
                        Dim row_drop_down_list As DataRow = _dtDroplist.Rows.Cast(Of Object).Where(Function(r) r.Item("scm_physical_configuration").Equals(scm_physical_configuration)).FirstOrDefault
                        If Not IsNothing(row_drop_down_list) Then
                            combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(row_drop_down_list.Item("scm_physical_configuration_value"))
                        Else
                            combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(rowData.Item("scm_physical_configuration_value"))
                        End If
                End Select

            Else

                ' Second path: the configuration is not in the droplist, so the channel's own
                ' value is added to the combo if it is missing and is then selected.
                Dim item_on_list As Boolean = False
                ' Items are compared by their ToString text, so a Double item 4 matches the value
                ' "4" but not "4.0", and in that case "4.0" is added as a new item.
                For Each str As Object In combobox_scm_config.Items
                    If str.ToString = scm_physical_configuration_value Then
                        item_on_list = True
                        Exit For
                    End If
                Next

                If Not item_on_list Then combobox_scm_config.Items.Add(scm_physical_configuration_value)

                ' Labels are looked up by value here, because no droplist row has this
                ' configuration. If no row has the value either, both labels keep their current
                ' text.
                rowData = _dtDroplist.Rows.Cast(Of Object).Where(Function(r) r.Item("scm_physical_configuration_value").Equals(scm_physical_configuration_value)).FirstOrDefault

                combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(scm_physical_configuration_value)

                If Not IsNothing(rowData) AndAlso Not (IsDBNull(rowData.Item("pre_value_label"))) Then lbl_scm_config_pre_text.Text = rowData.Item("pre_value_label")
                If Not IsNothing(rowData) AndAlso Not (IsDBNull(rowData.Item("post_value_label"))) Then lbl_scm_config_post_text.Text = rowData.Item("post_value_label")

                ' The same "scm_on_chan" row must exist here as in the first path.
                Dim row_scm_on_chan As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(r) r.Item("label").Equals("scm_on_chan")).FirstOrDefault
                Select Case row_scm_on_chan.Item("scm_physical_type").ToString.Trim
                    Case "20"  'combobox
                        Dim row_chan_config As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(r) r.Item("scm_physical_configuration").Equals(scm_physical_configuration)).FirstOrDefault
                        Dim row_drop_down_list As DataRow = _dtDroplist.Rows.Cast(Of Object).Where(Function(r) r.Item("scm_physical_configuration").Equals(scm_physical_configuration)).FirstOrDefault
                        If Not IsNothing(row_drop_down_list) Then
                            combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(row_drop_down_list.Item("scm_physical_configuration_value"))
                            lbl_scm_config_pre_text.Text = rowData.Item("pre_value_label")
                            lbl_scm_config_post_text.Text = rowData.Item("post_value_label")

                        Else
                            ' Selects the channel's own value again, giving the same result as the
                            ' selection above.
                            combobox_scm_config.SelectedIndex = combobox_scm_config.FindStringExact(scm_physical_configuration_value)
                        End If
                End Select


            End If
            ' A second DoEvents after each row, so pending messages are also handled before the
            ' next row starts.
            Application.DoEvents()
        Next

    End Sub


    ''' <summary>
    ''' Selects, in the slot's channels-captured combo, the entry whose text is the slot's channels
    ''' joined by commas in ascending physical_channel order. Example: rows with channels 2 and 1
    ''' give "1,2,", which is trimmed to "1,2" and then looked up. A slot with no channel rows
    ''' leaves its combo untouched, and a joined text with no matching item clears the selection.
    ''' </summary>
    Private Sub buildChannelCapturedSlot(ByVal slot_number As Integer)
        Dim channelItems() As DataRow
        channelItems = _dtChannelItems.Select("slot=" & slot_number, "physical_channel asc")
        If channelItems.Length > 0 Then
            Dim comboChannelsCaptured_text As String = ""
            For Each channel_item_row In channelItems
                ' Empty channels are skipped, DBNull included because its ToString is empty, so no
                ' empty entry appears between commas.
                If Not String.IsNullOrEmpty(channel_item_row.Item("physical_channel").ToString) Then
                    comboChannelsCaptured_text &= channel_item_row.Item("physical_channel").ToString & ","
                End If
            Next
            If comboChannelsCaptured_text.Length > 0 Then
                ' Removes only the single trailing comma left by the last appended channel.
                If comboChannelsCaptured_text.EndsWith(",") Then comboChannelsCaptured_text = comboChannelsCaptured_text.Substring(0, comboChannelsCaptured_text.Length - 1)
            End If
            Select Case slot_number
                Case 1
                    comboChannelsCaptured_slot1.SelectedIndex = comboChannelsCaptured_slot1.FindStringExact(comboChannelsCaptured_text)
                Case 2
                    comboChannelsCaptured_slot2.SelectedIndex = comboChannelsCaptured_slot2.FindStringExact(comboChannelsCaptured_text)
                Case 3
                    comboChannelsCaptured_slot3.SelectedIndex = comboChannelsCaptured_slot3.FindStringExact(comboChannelsCaptured_text)
                Case 4
                    comboChannelsCaptured_slot4.SelectedIndex = comboChannelsCaptured_slot4.FindStringExact(comboChannelsCaptured_text)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Selects slot 1's channels-captured entry from which of the channels "1", "2" and "3" appear
    ''' among slot 1's rows, always naming them in ascending order. Unlike buildChannelCapturedSlot,
    ''' other channel values are ignored, and row order and repeats make no difference. Example:
    ''' rows holding "3" and "1" give Contains("1") true, Contains("2") false and Contains("3")
    ''' true, so "1,3" is selected.
    ''' </summary>
    Private Sub buildChannelsCaptured_slot1()
        Dim slot1List As New List(Of String)

        For Each r As DataRow In _dtChannelItems.Rows
            If r.Item("slot") = 1 Then
                slot1List.Add(r.Item("physical_channel"))
            End If
        Next

        ' The nested checks cover all seven non-empty combinations of the three channels. When
        ' none is present no branch runs and the current selection stays.
        If slot1List.Contains("1") Then
            If slot1List.Contains("2") Then
                If slot1List.Contains("3") Then
                    comboChannelsCaptured_slot1.SelectedIndex = comboChannelsCaptured_slot1.FindStringExact("1,2,3")
                Else
                    comboChannelsCaptured_slot1.SelectedIndex = comboChannelsCaptured_slot1.FindStringExact("1,2")
                End If
            Else
                If slot1List.Contains("3") Then
                    comboChannelsCaptured_slot1.SelectedIndex = comboChannelsCaptured_slot1.FindStringExact("1,3")
                Else
                    comboChannelsCaptured_slot1.SelectedIndex = comboChannelsCaptured_slot1.FindStringExact("1")
                End If
            End If
        Else
            If slot1List.Contains("2") Then
                If slot1List.Contains("3") Then
                    comboChannelsCaptured_slot1.SelectedIndex = comboChannelsCaptured_slot1.FindStringExact("2,3")
                Else
                    comboChannelsCaptured_slot1.SelectedIndex = comboChannelsCaptured_slot1.FindStringExact("2")
                End If
            Else
                If slot1List.Contains("3") Then
                    comboChannelsCaptured_slot1.SelectedIndex = comboChannelsCaptured_slot1.FindStringExact("3")
                Else
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as slot 1, using slot 2's channels "4", "5" and "6"; for example, rows holding
    ''' only "6" and "5" select "5,6".
    ''' </summary>
    Private Sub buildChannelsCaptured_slot2()
        Dim slot2List As New List(Of String)

        For Each r As DataRow In _dtChannelItems.Rows
            If r.Item("slot") = 2 Then
                slot2List.Add(r.Item("physical_channel"))
            End If
        Next

        If slot2List.Contains("4") Then
            If slot2List.Contains("5") Then
                If slot2List.Contains("6") Then
                    comboChannelsCaptured_slot2.SelectedIndex = comboChannelsCaptured_slot2.FindStringExact("4,5,6")
                Else
                    comboChannelsCaptured_slot2.SelectedIndex = comboChannelsCaptured_slot2.FindStringExact("4,5")
                End If
            Else
                If slot2List.Contains("6") Then
                    comboChannelsCaptured_slot2.SelectedIndex = comboChannelsCaptured_slot2.FindStringExact("4,6")
                Else
                    comboChannelsCaptured_slot2.SelectedIndex = comboChannelsCaptured_slot2.FindStringExact("4")
                End If
            End If
        Else
            If slot2List.Contains("5") Then
                If slot2List.Contains("6") Then
                    comboChannelsCaptured_slot2.SelectedIndex = comboChannelsCaptured_slot2.FindStringExact("5,6")
                Else
                    comboChannelsCaptured_slot2.SelectedIndex = comboChannelsCaptured_slot2.FindStringExact("5")
                End If
            Else
                If slot2List.Contains("6") Then
                    comboChannelsCaptured_slot2.SelectedIndex = comboChannelsCaptured_slot2.FindStringExact("6")
                Else
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as slot 1, using slot 3's channels "7", "8" and "9"; for example, all three
    ''' present select "7,8,9".
    ''' </summary>
    Private Sub buildChannelsCaptured_slot3()
        Dim slot3List As New List(Of String)

        For Each r As DataRow In _dtChannelItems.Rows
            If r.Item("slot") = 3 Then
                slot3List.Add(r.Item("physical_channel"))
            End If
        Next

        If slot3List.Contains("7") Then
            If slot3List.Contains("8") Then
                If slot3List.Contains("9") Then
                    comboChannelsCaptured_slot3.SelectedIndex = comboChannelsCaptured_slot3.FindStringExact("7,8,9")
                Else
                    comboChannelsCaptured_slot3.SelectedIndex = comboChannelsCaptured_slot3.FindStringExact("7,8")
                End If
            Else
                If slot3List.Contains("9") Then
                    comboChannelsCaptured_slot3.SelectedIndex = comboChannelsCaptured_slot3.FindStringExact("7,9")
                Else
                    comboChannelsCaptured_slot3.SelectedIndex = comboChannelsCaptured_slot3.FindStringExact("7")
                End If
            End If
        Else
            If slot3List.Contains("8") Then
                If slot3List.Contains("9") Then
                    comboChannelsCaptured_slot3.SelectedIndex = comboChannelsCaptured_slot3.FindStringExact("8,9")
                Else
                    comboChannelsCaptured_slot3.SelectedIndex = comboChannelsCaptured_slot3.FindStringExact("8")
                End If
            Else
                If slot3List.Contains("9") Then
                    comboChannelsCaptured_slot3.SelectedIndex = comboChannelsCaptured_slot3.FindStringExact("9")
                Else
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as slot 1, using slot 4's channels "10", "11" and "12". Contains matches whole
    ''' strings, so a "1" is not taken for "10". For example, "12" and "10" present select "10,12".
    ''' </summary>
    Private Sub buildChannelsCaptured_slot4()
        Dim slot4List As New List(Of String)

        For Each r As DataRow In _dtChannelItems.Rows
            If r.Item("slot") = 4 Then
                slot4List.Add(r.Item("physical_channel"))
            End If
        Next

        If slot4List.Contains("10") Then
            If slot4List.Contains("11") Then
                If slot4List.Contains("12") Then
                    comboChannelsCaptured_slot4.SelectedIndex = comboChannelsCaptured_slot4.FindStringExact("10,11,12")
                Else
                    comboChannelsCaptured_slot4.SelectedIndex = comboChannelsCaptured_slot4.FindStringExact("10,11")
                End If
            Else
                If slot4List.Contains("12") Then
                    comboChannelsCaptured_slot4.SelectedIndex = comboChannelsCaptured_slot4.FindStringExact("10,12")
                Else
                    comboChannelsCaptured_slot4.SelectedIndex = comboChannelsCaptured_slot4.FindStringExact("10")
                End If
            End If
        Else

            If slot4List.Contains("11") Then
                If slot4List.Contains("12") Then
                    comboChannelsCaptured_slot4.SelectedIndex = comboChannelsCaptured_slot4.FindStringExact("11,12")
                Else
                    comboChannelsCaptured_slot4.SelectedIndex = comboChannelsCaptured_slot4.FindStringExact("11")
                End If
            Else
                If slot4List.Contains("12") Then
                    comboChannelsCaptured_slot4.SelectedIndex = comboChannelsCaptured_slot4.FindStringExact("12")
                Else
                End If
            End If


        End If
    End Sub


End Class
