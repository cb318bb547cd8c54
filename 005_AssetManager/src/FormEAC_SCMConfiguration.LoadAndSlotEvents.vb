' Loads one channel's SCM and corrections dataset into a configuration form and caches its tables
' in fields. When the segment's multi_mode is 3, the rows for slots 3 and 4 are rebuilt from slot
' 2's rows before the slots and drop-down lists are built. The form then sets
' _finishedBuildingEntireForm, and every combo and textbox change handler checks this flag so
' buildCalculatedLabels runs only after the load completes. KeyPress handlers limit combo typing
' to digits, '.' and backspace, and Button19 passes the shared dataset and references on to the
' advanced form before closing this one.
Imports belmemex.util
Partial Public Class FormEAC_SCMConfiguration
    Inherits BelmemexForm

#Region "variables"

    'temp values ---
    'temp values ---

#End Region

#Region "common fields/methods/properties"

    Private Sub updateParentForm()
        Try
            If Not _parentObject Is Nothing Then

            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "form load"
    ''' <summary>
    ''' Order matters here: the tables that the trio helpers edit are cached first, trio rows are
    ''' rewritten, the dataset is accepted, and only then are the remaining tables cached and the
    ''' slots built. Any exception in this chain goes to the catch below, which closes the form.
    ''' </summary>
    Private Sub FormEAC_SCMConfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            'Display the loading of all combo boxes
            Me.Cursor = Cursors.WaitCursor
            ' DoEvents lets the wait cursor paint before the blocking data calls that follow.
            Application.UseWaitCursor = True
            Application.DoEvents()
            ' Rows(0) throws when the segment has no EAM row, which sends the load to the catch
            ' block.
            Dim eam_uuid As String = PdO.getEAMOnSegment(UI.activeSelection.segment.segment_uuid).Tables(0).Rows(0).Item("eam_uuid").ToString()

            'then ask for the channel configurations based on that channel UUID
            _scmConfigDS = _pdl.getChannelSCMAndCorrectionsConfigDatasetByChannel(_channelUUID)
            ' Freshly loaded rows become Unchanged, so the row deletions made by the trio helpers
            ' are tracked against this baseline.
            _scmConfigDS.AcceptChanges()
            ' These three tables are cached before the trio branch because
            ' ConfigureSCMNumDataForTrio and ConfigureChannelDataForTrio read and edit
            ' _dtSCMNumDataConfig and _dtChannelItems.
            _dtDroplist = _scmConfigDS.Tables("q_belmemex_scm_config_drop_list_by_channel")
            _dtChannelItems = _scmConfigDS.Tables("q_belmemex_channel_items")
            _dtSCMNumDataConfig = _scmConfigDS.Tables("q_belmemex_scm_num_data_config_by_channel")


            'Validate if TRIO...
            Dim segqConnectionInfo As DataSet = PdO.getSegmentConnectionInfo(Me.UI.activeSelection.segment.segment_UUID)
            Dim seg_connect_row As DataRow = segqConnectionInfo.Tables("q_belmemex_segment_connection_info").Rows(0)
            ' monitor_mode stays 0 when the column is null or does not parse, so such segments
            ' take the Single Asset path.
            Dim monitor_mode As Integer = 0
            If Not IsDBNull(seg_connect_row.Item("multi_mode")) Then
                Integer.TryParse(seg_connect_row.Item("multi_mode").ToString, monitor_mode)
            End If
            ' Only a value of exactly 3 selects the multi-asset handling. Every other value,
            ' including 0, is treated as a single asset.
            If monitor_mode <> 3 Then
                Me.lblTrio.Text = "Single Asset"
            Else
                SetAssetTextBasedForTrio(eam_uuid)
                ' SCM numeric config for slots 3 and 4 is rewritten first, then the channel items
                ' for the same slots. Both copy from slot 2, which neither call modifies.
                ConfigureSCMNumDataForTrio(3)
                ConfigureSCMNumDataForTrio(4)

                ConfigureChannelDataForTrio(3)
                ConfigureChannelDataForTrio(4)

            End If

            ' This second AcceptChanges removes rows marked Deleted and makes the copied slot 3/4
            ' rows Unchanged, so they look like loaded data rather than pending edits.
            _scmConfigDS.AcceptChanges()
            _dtChannelNumData = _scmConfigDS.Tables("q_belmemex_channel_num_data")
            _dtListValues = _scmConfigDS.Tables("q_belmemex_ts_list_values")
            _dtSCMOnChannel = _scmConfigDS.Tables("q_belmemex_scm_on_channel")

            'update the channel items (drop down lists)
            disableAllSlots()
            initSlots()

            buildDropDownLists()

            ' The flag is set only after every control is populated, so change events raised while
            ' filling combos and textboxes skip the label recalculation.
            _finishedBuildingEntireForm = True

            Me.lblTitle.Focus()
            Me.Cursor = Cursors.Default
            Application.UseWaitCursor = False
            Application.DoEvents()

        Catch ex As Exception
            ' A failed load restores the cursor, tells the user, and closes the form.
            Me.Cursor = Cursors.Default
            Application.UseWaitCursor = False
            Application.DoEvents()
            MessageBox.Show(ex.Message)
            ' Close is posted with BeginInvoke so it runs after the Load handler returns instead
            ' of closing the form from inside its own Load event.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))

        End Try

    End Sub
    ''' <summary>
    ''' Shows the asset name for each slot that the EAM's connection rows assign to 1, 2 or 3. These
    ''' values map to the labels of slots 2, 3 and 4.
    ''' </summary>
    Private Sub SetAssetTextBasedForTrio(eam_uuid As String)
        Me.lblTrio.Text = "Multi Asset"
        Dim segqConnectionInfo As DataSet = PdO.getSegmentConnectionInfo("", eam_uuid)
        Dim dic_slot As Dictionary(Of Integer, Label) = New Dictionary(Of Integer, Label) From {
            {1, Me.lblTrio_slot2},
            {2, Me.lblTrio_slot3},
            {3, Me.lblTrio_slot4}
        }
        For Each connectRow As DataRow In segqConnectionInfo.Tables(0).Rows
            ' Rows whose assignment is not an integer are skipped, as are integers outside 1 to 3
            ' (the ContainsKey check).
            Dim slot_String As String = connectRow.Item("channel_on_seg_asset_assignment").ToString()
            Dim slotnumber As Integer
            If Integer.TryParse(slot_String, slotnumber) Then
                Dim currAssingment As String = connectRow.Item("asset_name").ToString()
                ' Long names are cut to 15 characters plus "...". For example, a 20-character name
                ' becomes 18 characters.
                If currAssingment.Length > 15 Then
                    Dim subText As String = currAssingment.Substring(0, 15)
                    currAssingment = subText & "..."
                End If
                If dic_slot.ContainsKey(slotnumber) Then
                    Dim sc_label As Label = dic_slot(slotnumber)
                    ' A label is overwritten only while it still reads "N/A" or is empty, so the
                    ' first matching row for a slot sets its text.
                    If sc_label.Text = "N/A" Or sc_label.Text = "" Then
                        sc_label.Text = currAssingment
                    End If
                    sc_label.Font = New Font(sc_label.Font.FontFamily, 8, sc_label.Font.Style)
                    sc_label.AutoSize = False
                    sc_label.AutoEllipsis = False
                    sc_label.TextAlign = ContentAlignment.TopLeft
                    ' A height of 0 in MaximumSize leaves the height unbounded while the width is
                    ' pinned to the label's current width.
                    sc_label.MaximumSize = New Size(sc_label.Width, 0)
                    ' Measuring against the fixed width with WordBreak and unlimited height gives
                    ' the wrapped text height. The label is then capped at 32 pixels tall.
                    Dim textSize As Size = TextRenderer.MeasureText(sc_label.Text, sc_label.Font, New Size(sc_label.Width, Int32.MaxValue), TextFormatFlags.WordBreak)
                    sc_label.Height = Math.Min(textSize.Height, 32)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Replaces the SCM numeric config rows of the given slot with copies of slot 2's rows. This
    ''' happens when the slot has no rows, or when its first row has scm_physical_type above 2 and
    ''' application_type other than 2.
    ''' </summary>
    Private Sub ConfigureSCMNumDataForTrio(slot_number As Integer)

        'if slot doesn't have type 3 then add it. 
        Dim dr_slot As DataRow() = _dtSCMNumDataConfig.Select("slot =" & slot_number)
        Dim has_tn_slot = False
        Dim dr_slot_2 As DataRow() = _dtSCMNumDataConfig.Select("slot =2")
        If dr_slot.Length > 0 Then
            ' When the first row's physical type is null, has_tn_slot stays False and the slot's
            ' rows are left untouched.
            If Not dr_slot(0).IsNull("scm_physical_type") Then
                Dim physical_type As Integer = dr_slot(0).Item("scm_physical_type")
                Dim app_type As Integer = dr_slot(0).Item("application_type")
                If physical_type > 2 AndAlso app_type <> 2 Then
                    '3 and 4 should should be valid
                    has_tn_slot = True
                End If
            End If
        Else
            has_tn_slot = True
        End If

        'delete the current select data
        If has_tn_slot Then
            ' Delete only marks the rows. They leave the table at the AcceptChanges call in the
            ' Load handler.
            For Each r As DataRow In dr_slot
                r.Delete()
            Next
            ' The SCM identity comes from this slot's scm_on_channel row, or from slot 2's row
            ' when the slot has none. If neither exists, index 0 throws and the form load fails.
            Dim dr_scm_on_channel_slot4 As DataRow() = _scmConfigDS.Tables("q_belmemex_scm_on_channel").Select("slot=" & slot_number)
            If dr_scm_on_channel_slot4.Length = 0 Then
                dr_scm_on_channel_slot4 = _scmConfigDS.Tables("q_belmemex_scm_on_channel").Select("slot=2")

            End If

            Dim scm_model_number As String = dr_scm_on_channel_slot4(0).Item("scm_model_number").ToString()
            Dim scm_model_name As String = dr_scm_on_channel_slot4(0).Item("scm_model_name").ToString()
            Dim scm_sn = dr_scm_on_channel_slot4(0).Item("scm_serial_number").ToString()
            Dim scm_physical_type As Integer = dr_scm_on_channel_slot4(0).Item("scm_physical_type")
            Dim scm_physical_name As String = dr_scm_on_channel_slot4(0).Item("scm_physical_name").ToString()

            For Each r As DataRow In dr_slot_2
                Dim new_scm_data As DataRow = _dtSCMNumDataConfig.NewRow()
                ' Every column value is copied from the slot 2 row first. Slot, model and
                ' physical-type fields are then overwritten for the target slot.
                new_scm_data.ItemArray = r.ItemArray.Clone
                new_scm_data("slot") = slot_number
                new_scm_data("scm_model_number") = scm_model_number
                new_scm_data("scm_model_name") = scm_model_name
                new_scm_data("scm_physical_type") = scm_physical_type
                new_scm_data("scm_physical_name") = scm_physical_name
                ' Slot 2's physical channels 4, 5 and 6 are renumbered into the target slot's
                ' block of three. Slot 3 gets 7, 8 and 9, and slot 4 gets 10, 11 and 12. Any other
                ' channel number keeps the value copied from slot 2.
                Select Case CInt(r("physical_channel"))
                    Case 4
                        new_scm_data("physical_channel") = (slot_number - 1) * 3 + 1
                    Case 5
                        new_scm_data("physical_channel") = (slot_number - 1) * 3 + 2
                    Case 6
                        new_scm_data("physical_channel") = (slot_number - 1) * 3 + 3
                End Select
                _dtSCMNumDataConfig.Rows.Add(new_scm_data)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Rewrites the channel items of the given slot from slot 2's items. Unlike the SCM variant,
    ''' this only happens when the slot already has rows with a non-null, non-zero
    ''' scm_physical_configuration and application_type other than 2. An empty slot is left as is.
    ''' </summary>
    Private Sub ConfigureChannelDataForTrio(slot_number As Integer)

        'if slot doesn't have type 3 then add it. 
        Dim dr_items_slot As DataRow() = _dtChannelItems.Select("slot =" & slot_number)
        If dr_items_slot.Length > 0 AndAlso Not dr_items_slot(0).IsNull("scm_physical_configuration") Then
            Dim dr_items_slot_2 As DataRow() = _dtChannelItems.Select("slot =2")
            Dim physical_configuration As Integer = dr_items_slot(0).Item("scm_physical_configuration")
            Dim app_type As Integer = dr_items_slot(0).Item("application_type")
            If physical_configuration <> 0 AndAlso app_type <> 2 Then
                'this card has been configured for something
                If dr_items_slot_2.Length = dr_items_slot.Length Then
                    'the slot exists, update its details from slot 2
                    For i As Integer = 0 To dr_items_slot_2.Length - 1
                        For Each col As DataColumn In _dtChannelItems.Columns
                            ' Column names are compared in lower case. Slot and physical_channel
                            ' are excluded from the copy so the target rows keep their own slot
                            ' and get a renumbered channel below.
                            If col.ColumnName.ToLower() <> "slot" AndAlso col.ColumnName.ToLower() <> "physical_channel" Then
                                dr_items_slot(i).Item(col) = dr_items_slot_2(i).Item(col)
                            End If
                        Next
                        dr_items_slot(i).Item("slot") = slot_number
                        ' Same 4/5/6 to (slot-1)*3+1..3 renumbering as the SCM config rows. For
                        ' slot 4, channel 5 becomes 11.
                        Select Case CInt(dr_items_slot_2(i).Item("physical_channel"))
                            Case 4
                                dr_items_slot(i).Item("physical_channel") = (slot_number - 1) * 3 + 1
                            Case 5
                                dr_items_slot(i).Item("physical_channel") = (slot_number - 1) * 3 + 2
                            Case 6
                                dr_items_slot(i).Item("physical_channel") = (slot_number - 1) * 3 + 3
                        End Select
                    Next
                Else
                    'delete what is for the slot and add new data for the slot.
                    'delete the current select data
                    For Each r As DataRow In dr_items_slot
                        ' When the counts differ, the slot's rows are marked deleted and a fresh
                        ' copy of each slot 2 row is added instead.
                        r.Delete()
                    Next
                    'base the new rows on the rows of slot 2
                    For Each r As DataRow In dr_items_slot_2
                        Dim new_channel_items As DataRow = _dtChannelItems.NewRow()
                        ' The clone starts with every value of the slot 2 row, including
                        ' physical_channel. Only channels 4 to 6 are renumbered below.
                        new_channel_items.ItemArray = r.ItemArray.Clone()
                        new_channel_items.Item("slot") = slot_number
                        Select Case CInt(r.Item("physical_channel"))
                            Case 4
                                new_channel_items.Item("physical_channel") = (slot_number - 1) * 3 + 1
                            Case 5
                                new_channel_items.Item("physical_channel") = (slot_number - 1) * 3 + 2
                            Case 6
                                new_channel_items.Item("physical_channel") = (slot_number - 1) * 3 + 3
                        End Select
                        _dtChannelItems.Rows.Add(new_channel_items)
                    Next
                End If
            End If
        End If

    End Sub
#End Region

#Region "slot 1"
    ''' <summary>
    ''' Selection changes recalculate the derived labels only after the form has finished building.
    ''' Exceptions from the recalculation are swallowed, so a failure shows nothing to the user.
    ''' </summary>
    Private Sub comboSCMConfig_slot1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles comboSCMConfig_slot1.SelectedIndexChanged

        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "slot 2"
    ''' <summary>
    ''' Same guarded recalculation as slot 1, for the slot 2 combo.
    ''' </summary>
    Private Sub comboSCMConfig_slot2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles comboSCMConfig_slot2.SelectedIndexChanged

        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "slot 3"

    ''' <summary>
    ''' Same guarded recalculation, for the slot 3 combo.
    ''' </summary>
    Private Sub comboSCMConfig_slot3_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles comboSCMConfig_slot3.SelectedIndexChanged

        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "slot 4"

    ''' <summary>
    ''' Same guarded recalculation, for the slot 4 combo.
    ''' </summary>
    Private Sub comboSCMConfig_slot4_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles comboSCMConfig_slot4.SelectedIndexChanged

        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region

    'Textbox changes/keypress
#Region "slot 1"
    ''' <summary>
    ''' Each keystroke in a rating textbox triggers a label recalculation once the form is built.
    ''' </summary>
    Private Sub txtBoxSensorOutRating_slot1_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBoxSensorOutRating_slot1.TextChanged
        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The input rating is handled the same way as the output rating. Neither handler checks that
    ''' the text is numeric.
    ''' </summary>
    Private Sub txtBoxSensorInRating_slot1_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBoxSensorInRating_slot1.TextChanged

        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "slot 2"
    ''' <summary>
    ''' Slot 2 output rating, with the same guard as slot 1.
    ''' </summary>
    Private Sub txtBoxSensorOutRating_slot2_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBoxSensorOutRating_slot2.TextChanged
        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBoxSensorInRating_slot2_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBoxSensorInRating_slot2.TextChanged

        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "slot 3"
    ''' <summary>
    ''' Slot 3 output rating, with the same guard as slot 1.
    ''' </summary>
    Private Sub txtBoxSensorOutRating_slot3_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBoxSensorOutRating_slot3.TextChanged
        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBoxSensorInRating_slot3_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBoxSensorInRating_slot3.TextChanged

        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If

        Catch ex As Exception
        End Try

    End Sub
#End Region

#Region "slot 4"

    ''' <summary>
    ''' Slot 4 output rating, with the same guard as slot 1.
    ''' </summary>
    Private Sub txtBoxSensorOutRating_slot4_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBoxSensorOutRating_slot4.TextChanged
        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub txtBoxSensorInRating_slot4_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtBoxSensorInRating_slot4.TextChanged

        Try

            If _finishedBuildingEntireForm = True Then
                buildCalculatedLabels()

            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region


#Region "input text changed"

    ''' <summary>
    ''' Rejects any character other than a numeric character, '.' or backspace. Several dots can
    ''' still be typed; the TextChanged check catches them.
    ''' </summary>
    Private Sub comboSCMConfig_slot1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles comboSCMConfig_slot1.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        Else
            ' Finds the first channel item for slot 1 with a non-zero application_type. The
            ' comparisons rely on late-bound conversions between the column objects and the string
            ' literals.
            Dim test = From column In _dtChannelItems.Rows
                       Where column("slot") = "1" And column("application_type") <> 0
            Dim dr As DataRow = test.FirstOrDefault()
            ' When that item's application_type is 1, even digits are swallowed, so the combo text
            ' cannot be typed at all.
            If dr IsNot Nothing AndAlso dr("application_type") = "1" Then
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Non-numeric trimmed text is rejected and reset to "1". For example, deleting every character
    ''' leaves "", which is not numeric. Setting "1" raises TextChanged again, and that pass is
    ''' numeric and recalculates.
    ''' </summary>
    Private Sub comboSCMConfig_slot1_TextChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot1.TextChanged
        Dim text = comboSCMConfig_slot1.Text.Trim()
        If IsNumeric(text) Then
            Try
                If _finishedBuildingEntireForm = True Then
                    buildCalculatedLabels()
                End If
            Catch ex As Exception
            End Try
        Else
            ' The message is shown whether or not the form has finished building.
            MessageBox.Show($"Not a number {text}")
            comboSCMConfig_slot1.Text = "1"
        End If
    End Sub
    ''' <summary>
    ''' Same key filter as slot 1, checked against the rows whose slot is "2".
    ''' </summary>
    Private Sub comboSCMConfig_slot2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles comboSCMConfig_slot2.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        Else
            Dim test = From column In _dtChannelItems.Rows
                       Where column("slot") = "2" And column("application_type") <> 0
            Dim dr As DataRow = test.FirstOrDefault()
            If dr IsNot Nothing AndAlso dr("application_type") = "1" Then
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same numeric check and reset to "1" as slot 1.
    ''' </summary>
    Private Sub comboSCMConfig_slot2_TextChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot2.TextChanged
        Dim text = comboSCMConfig_slot2.Text.Trim()
        If IsNumeric(text) Then
            Try
                If _finishedBuildingEntireForm = True Then
                    buildCalculatedLabels()
                End If
            Catch ex As Exception
            End Try
        Else
            MessageBox.Show($"Not a number {text}")
            comboSCMConfig_slot2.Text = "1"
        End If
    End Sub
    ''' <summary>
    ''' Same key filter, checked against the rows whose slot is "3".
    ''' </summary>
    Private Sub comboSCMConfig_slot3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles comboSCMConfig_slot3.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        Else
            Dim test = From column In _dtChannelItems.Rows
                       Where column("slot") = "3" And column("application_type") <> 0
            Dim dr As DataRow = test.FirstOrDefault()
            If dr IsNot Nothing AndAlso dr("application_type") = "1" Then
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same numeric check and reset to "1", for slot 3.
    ''' </summary>
    Private Sub comboSCMConfig_slot3_TextChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot3.TextChanged
        Dim text = comboSCMConfig_slot3.Text.Trim()
        If IsNumeric(text) Then
            Try
                If _finishedBuildingEntireForm = True Then
                    buildCalculatedLabels()
                End If
            Catch ex As Exception
            End Try
        Else
            MessageBox.Show($"Not a number {text}")
            comboSCMConfig_slot3.Text = "1"
        End If
    End Sub
    ''' <summary>
    ''' Same key filter, checked against the rows whose slot is "4".
    ''' </summary>
    Private Sub comboSCMConfig_slot4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles comboSCMConfig_slot4.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> "." AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        Else
            Dim test = From column In _dtChannelItems.Rows
                       Where column("slot") = "4" And column("application_type") <> 0
            Dim dr As DataRow = test.FirstOrDefault()
            If dr IsNot Nothing AndAlso dr("application_type") = "1" Then
                e.Handled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same numeric check and reset to "1", for slot 4.
    ''' </summary>
    Private Sub comboSCMConfig_slot4_TextChanged(sender As Object, e As EventArgs) Handles comboSCMConfig_slot4.TextChanged
        Dim text = comboSCMConfig_slot4.Text.Trim()
        If IsNumeric(text) Then
            Try
                If _finishedBuildingEntireForm = True Then
                    buildCalculatedLabels()
                End If
            Catch ex As Exception
            End Try
        Else
            MessageBox.Show($"Not a number {text}")
            comboSCMConfig_slot4.Text = "1"
        End If
    End Sub
#End Region

    Private Sub Button19_Click(sender As System.Object, e As System.EventArgs) Handles Button19.Click
        Application.UseWaitCursor = True
        Me.UseWaitCursor = True
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        ' The advanced form receives this form's _scmConfigDS itself together with the same
        ' references, so rows edited or rebuilt here are what it starts from.
        Dim new_adv As FormEAC_SCMConfigurationAdvanced = New FormEAC_SCMConfigurationAdvanced(_refs, _channelUUID, _scmConfigDS, _eacUUID, _correctTestSetupData, _AssetUUID, _AssetOrgSite, _driveEnabled, _parentObject)
        new_adv.setAssemblyLocationRef = _assemblyLocation
        new_adv.init(True)
        new_adv.Show(False)
        ' This form closes right after the advanced form is shown, so the advanced form carries on
        ' the configuration.
        Me.Close()
    End Sub

End Class
