Imports System.IO
Imports BelteDor
Partial Public Class FormEAC_SCMConfigurationAdvanced : Inherits Global.belmemex.util.BelmemexForm

    Private Sub FormEAC_SCMConfigurationAdvanced_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The test-history path skips all loading below, but the cursor is still reset after
            ' it.
            If _showFormFromTestHistory Then
                showTestSCMConfiguration()

            Else
                Me.Cursor = Cursors.WaitCursor
                Application.UseWaitCursor = True
                ' DoEvents lets the wait cursor paint before the synchronous data loads start.
                Application.DoEvents()

                _dtDroplist = _scmConfigDS.Tables("q_belmemex_scm_config_drop_list_by_channel")
                _dtChannelItems = _scmConfigDS.Tables("q_belmemex_channel_items")
                _dtSCMNumDataConfig = _scmConfigDS.Tables("q_belmemex_scm_num_data_config_by_channel")

                'here is where we check the props for multimode, and if so to adjust how the form looks and what data we get back
                Dim segmentConnectionDS As DataSet = PdO.getSegmentConnectionInfo(UI.activeSelection.segment.segment_UUID)
                ' Rows(0) requires at least one connection row for the segment. If there is none,
                ' the exception goes to the Catch and the form stays partly built.
                Dim segmentInfo As DataRow = segmentConnectionDS.Tables("q_belmemex_segment_connection_info").Rows(0)
                Dim multiMode As Integer = 0
                ' A null or unparsable multi_mode stays 0, which shows the form as a single asset.
                If Not IsDBNull(segmentInfo("multi_mode")) Then
                    Int32.TryParse(segmentInfo("multi_mode").ToString(), multiMode)
                End If
                If multiMode = 3 Then 'if we have a trio
                    'need to add more information in here to get the multi_connection_uuid and eam_uuid, for us to determine what is connected to the other end.
                    'This is purely for the view side of things, and we will rely upon the existing code to correctly write the data to the right table and applicationType value


                    Dim eamOnSegmentDS As DataSet = PdO.getEAMOnSegment(_ui.activeSelection.segment.segment_uuid)
                    ' Rows(0) requires an asset on the segment, which is needed to look up the
                    ' other connected assets.
                    SetAssetTextBasedForTrio(eamOnSegmentDS.Tables(0).Rows(0).Item("eam_uuid").ToString())
                    ' Slots 3 and 4 are filled from slot 2's rows. This must happen before
                    ' AcceptChanges and before the tables and slots below are read, so the copies
                    ' show in the view.
                    ConfigureSCMNumDataForTrio(3)
                    ConfigureSCMNumDataForTrio(4)
                    ConfigureChannelDataForTrio(3)
                    ConfigureChannelDataForTrio(4)
                Else
                    lblTrio.Text = "Single Asset"
                End If
                ' This runs after the trio rebuild, so the cloned rows become Unchanged and the
                ' deleted rows are dropped. Any later read of the DataSet's changes will not see
                ' them as edits the user made.
                _scmConfigDS.AcceptChanges()
                _dtChannelNumData = _scmConfigDS.Tables("q_belmemex_channel_num_data")
                _dtListValues = _scmConfigDS.Tables("q_belmemex_ts_list_values")
                _dtCalc = _scmConfigDS.Tables("q_belmemex_ref_scm_default_calc_factor")

                _dtSCMCorrections = _scmConfigDS.Tables("q_belmemex_scm_correction_info")
                _dtSCMSetupConfig = _scmConfigDS.Tables("q_belmemex_scm_corrections_setup_config")
                _dtSCMSetupListValues = _scmConfigDS.Tables("q_belmemex_scm_corrections_setup_list_values")

                _dtEAMInfo = _scmConfigDS.Tables("q_belmemex_eam_list")
                _dtEAMListValues = _scmConfigDS.Tables("q_belmemex_ref_belmemex_eam_filter_values")
                _dtSCMOnChannel = _scmConfigDS.Tables("q_belmemex_scm_on_channel")

                _slot1ChannelsList = New List(Of Integer)
                _slot2ChannelsList = New List(Of Integer)
                _slot3ChannelsList = New List(Of Integer)
                _slot4ChannelsList = New List(Of Integer)

                disableAllSlots()
                initSlots() 'if asset type is BUG or Leak Management only show slot 1 and slot 2

                buildDropDownLists()
                toggleComboBoxes()
                ' This flag is set only after the drop-down lists and combo states are built, and
                ' before the SCM slots are filled.
                _finishedBuildingEntireForm = True

                initSCMSlots()

                lblTitle.Focus()
                If multiMode = 3 Then 'if we have a trio
                    'I'm surprised that these applicationType values are comboboxes. But they are, and we need to disable them
                    'if we're in a view mode of a trio, otherwise the user can change the applicationType for those rows and then the code
                    'handling multi mode will delete the row incorrectly
                    lblApplicationType_slot1.Enabled = False
                    lblApplicationType_slot2.Enabled = False
                    lblApplicationType_slot3.Enabled = False
                    lblApplicationType_slot4.Enabled = False
                    lblTestSection_slot1.Enabled = False
                    lblTestSection_slot2.Enabled = False
                    lblTestSection_slot3.Enabled = False
                    lblTestSection_slot4.Enabled = False
                End If
                Dim slot1Combos = New List(Of ComboBox) From {lblApplicationType_slot1, lblTestSection_slot1}
                Dim slot2Combos = New List(Of ComboBox) From {lblApplicationType_slot2, lblTestSection_slot2}
                Dim slot3Combos = New List(Of ComboBox) From {lblApplicationType_slot3, lblTestSection_slot3}
                Dim slot4Combos = New List(Of ComboBox) From {lblApplicationType_slot4, lblTestSection_slot4}
                slotCombos.Add(slot1Combos)
                slotCombos.Add(slot2Combos)
                slotCombos.Add(slot3Combos)
                slotCombos.Add(slot4Combos)
                ' The captured-channel selectors are always read-only on this form, in both the
                ' single and multi asset paths.
                comboChannelsCaptured_slot1.Enabled = False
                comboChannelsCaptured_slot2.Enabled = False
                comboChannelsCaptured_slot3.Enabled = False
                comboChannelsCaptured_slot4.Enabled = False
                buildCalculatedLabels()
                If UI.isDiagnosticMode Then
                    lblTriggerDuration.Visible = True
                    tbTriggerDuration.Visible = True
                    showTriggerTextBoxValues()
                Else
                    pnlDev.Visible = False
                    comboEAMFilter.Visible = False
                    lblTriggerDuration.Visible = False
                    tbTriggerDuration.Visible = False
                    ' This shrinks the form to close the space left by the hidden diagnostic
                    ' controls.
                    Me.Height = 752
                End If


            End If
            Me.Cursor = Cursors.Default
            Application.UseWaitCursor = False
            Application.DoEvents()

        Catch ex As Exception
            ' Any exception stops the load where it happened. The cursor is restored and the error
            ' is shown to the user.
            Me.Cursor = Cursors.Default
            Application.UseWaitCursor = False
            Application.DoEvents()
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub SetAssetTextBasedForTrio(eam_uuid As String)
        lblTrio.Text = "Multi Asset"
        'add trio asset text for slot 2, slot 3, and slot 4
        'multisegment entry in table
        Dim trioSegmentConnectionDS As DataSet = PdO.getSegmentConnectionInfo("", eam_uuid)
        ' Simplify to a Dictionary<int, Label>
        Dim slotMapping As New Dictionary(Of Integer, Label)()
        ' Assignment values 1 to 3 map to the labels of slots 2 to 4. Rows with any other value,
        ' or with a value that does not parse, are skipped.
        slotMapping.Add(1, lblTrio_slot2) ' If slot 1 you're in slot 2
        slotMapping.Add(2, lblTrio_slot3) ' If slot 2 you're in slot 3
        slotMapping.Add(3, lblTrio_slot4) ' If slot 3 you're in slot 4

        ' Go through each row and update corresponding label if the slot matches
        For Each row As DataRow In trioSegmentConnectionDS.Tables(0).Rows
            Dim parsedSlot As Integer
            If Integer.TryParse(row("channel_on_seg_asset_assignment").ToString, parsedSlot) Then
                If slotMapping.ContainsKey(parsedSlot) Then
                    Dim currentLabel As Label = slotMapping(parsedSlot)

                    Dim parsedAsset As String = row("asset_name").ToString
                    ' Names longer than 15 characters are cut. A 20-character name becomes its
                    ' first 15 characters plus "...", 18 in all.
                    If parsedAsset.Length > 15 Then
                        parsedAsset = parsedAsset.Substring(0, 15) + "..."
                    End If
                    ' Only an empty or "N/A" label is filled, so the first row for a slot wins.
                    ' Later rows for the same slot still redo the font and height below.
                    If currentLabel.Text = "N/A" Or currentLabel.Text = "" Then
                        currentLabel.Text = parsedAsset
                    End If
                    'Configuring the font, so if it's longer than 3 lines (45 characters)
                    'both --- set the height to 32 ('du gook') and make the font smaller 
                    'so that only 3 lines, or 45 characters appear, with an elipsis 
                    'added to the end of the last full word that can be placed on the third line

                    ' First, set the font and make sure AutoSize is off
                    currentLabel.Font = New Font(currentLabel.Font.FontFamily, 8, currentLabel.Font.Style)
                    currentLabel.AutoSize = False
                    currentLabel.AutoEllipsis = False ' We'll handle this manually

                    ' Align the label to the top-left
                    currentLabel.TextAlign = ContentAlignment.TopLeft

                    ' Set a maximum width
                    currentLabel.MaximumSize = New Size(currentLabel.Width, 0)

                    ' Measure the text with word wrapping
                    Dim proposedSize As Size = TextRenderer.MeasureText(currentLabel.Text, currentLabel.Font, New Size(currentLabel.Width, Integer.MaxValue), TextFormatFlags.WordBreak)

                    ' Set the label's height to the smaller value between the calculated height and 32
                    'Values can be font created with the smallest being 7.4 so
                    'setting the minimum font to 8
                    currentLabel.Height = Math.Min(proposedSize.Height, 32)
                End If

            End If
        Next
    End Sub


    Private Sub ConfigureSCMNumDataForTrio(slot_number As Integer)
        Dim rowsqueried = _dtSCMNumDataConfig.Select("slot =" & slot_number)
        Dim needToReconfigure As Boolean = False
        Dim rowsqueried2 = _dtSCMNumDataConfig.Select("slot =2")
        ' The slot is rebuilt when it has no rows at all, or when its physical type is above 2 and
        ' its application type is not 2. A null physical type leaves the rows as they are.
        If rowsqueried.Length > 0 Then
            If Not IsDBNull(rowsqueried(0).Item("scm_physical_type")) Then
                Dim scm_physical_type As Integer = rowsqueried(0).Item("scm_physical_type")
                Dim application_type As Integer = rowsqueried(0).Item("application_type")

                'The proper way to fix this is at database storage time, so I will handle it there in the session view. To see a rationale for this, see 3311 bullet
                If scm_physical_type > 2 AndAlso application_type <> 2 Then  'for scm physical name of TIMSM01 or DTZSM01, we don't need to stuff SCM Number Data
                    needToReconfigure = True
                End If
            End If
        Else
            needToReconfigure = True
        End If

        If needToReconfigure Then


            'first delete all _dtSCMNumDataConfig rows for the slot
            For Each row As DataRow In rowsqueried
                row.Delete()
            Next

            'Get the SCM info for the correct slot_number that's stored in slot 2, then configure the tables appropriately
            Dim rowsqueriedOnChannel = _scmConfigDS.Tables("q_belmemex_scm_on_channel").Select("slot=" & slot_number)
            ' The target slot's SCM info is used first, with slot 2 as the fallback. Rows(0) below
            ' throws if neither slot has a row, which ends the load through the Catch in the Load
            ' handler.
            If rowsqueriedOnChannel.Length = 0 Then
                'This is to handle pre-3030 data the way the system was supposed to be stuffing data, but we discovered it wasn't
                rowsqueriedOnChannel = _scmConfigDS.Tables("q_belmemex_scm_on_channel").Select("slot=2")
            End If
            Dim scm_model_number = rowsqueriedOnChannel(0).Item("scm_model_number").ToString()
            Dim scm_model_name = rowsqueriedOnChannel(0).Item("scm_model_name").ToString()
            Dim scm_serial_number = rowsqueriedOnChannel(0).Item("scm_serial_number").ToString()
            Dim scm_physical_type As Integer = rowsqueriedOnChannel(0).Item("scm_physical_type")
            Dim scm_physical_name = rowsqueriedOnChannel(0).Item("scm_physical_name").ToString()

            'Now we need to add back in data for slot 3 and 4, or data for rows + 7 ,8,9.  We'll use data from slot 2's data for rows 4, 5, and 6
            For Each row As DataRow In rowsqueried2
                Dim newRow As DataRow = _dtSCMNumDataConfig.NewRow()
                ' The clone takes every slot-2 value, including columns not overwritten below, so
                ' those columns carry slot 2's data.
                newRow.ItemArray = row.ItemArray.Clone()
                newRow("slot") = slot_number
                newRow("scm_model_number") = scm_model_number
                newRow("scm_model_name") = scm_model_name
                newRow("scm_physical_type") = scm_physical_type
                newRow("scm_physical_name") = scm_physical_name
                Select Case CInt(row("physical_channel"))
                    Case 4
                        newRow("physical_channel") = ((slot_number - 1) * 3) + 1
                    Case 5
                        newRow("physical_channel") = ((slot_number - 1) * 3) + 2
                    Case 6
                        newRow("physical_channel") = ((slot_number - 1) * 3) + 3
                End Select
                _dtSCMNumDataConfig.Rows.Add(newRow)
            Next
        End If
    End Sub

    Private Sub ConfigureChannelDataForTrio(slot_number As Integer)
        Dim rowsqueried = _dtChannelItems.Select("slot =" & slot_number)
        ' Unlike the SCM number data, an empty slot is not rebuilt here. Only existing rows with a
        ' non-null, non-zero configuration and an application type other than 2 are replaced from
        ' slot 2.
        If rowsqueried.Length > 0 Then
            If Not IsDBNull(rowsqueried(0).Item("scm_physical_configuration")) Then
                Dim rowsqueried2 = _dtChannelItems.Select("slot =2")
                Dim sipff As Integer = rowsqueried(0).Item("scm_physical_configuration")
                Dim application_type As Integer = rowsqueried(0).Item("application_type")

                If sipff <> 0 AndAlso application_type <> 2 Then  'Fix of last resort for current data that is already screwed up
                    'same idea as above, but there is no application_name in this _dtChannelItems, so we'll just live with this way
                    If rowsqueried2.Length = rowsqueried.Length Then
                        For x = 0 To rowsqueried2.Length - 1
                            For Each col As DataColumn In _dtChannelItems.Columns
                                ' Slot and physical channel are skipped in the copy because they
                                ' are set just below. The target row keeps its own slot and gets a
                                ' shifted channel.
                                If col.ColumnName.ToLower <> "slot" AndAlso col.ColumnName.ToLower <> "physical_channel" Then
                                    rowsqueried(x).Item(col) = rowsqueried2(x).Item(col)
                                End If
                            Next
                            rowsqueried(x).Item("slot") = slot_number

                            Select Case CInt(rowsqueried2(x).Item("physical_channel"))
                                Case 4
                                    rowsqueried(x).Item("physical_channel") = ((slot_number - 1) * 3) + 1
                                Case 5
                                    rowsqueried(x).Item("physical_channel") = ((slot_number - 1) * 3) + 2
                                Case 6
                                    rowsqueried(x).Item("physical_channel") = ((slot_number - 1) * 3) + 3
                            End Select

                        Next
                    Else
                        'first delete all _dtChannelItems rows for the slot
                        For Each row As DataRow In rowsqueried
                            row.Delete()
                        Next
                        For Each row As DataRow In rowsqueried2
                            Dim newRow As DataRow = _dtChannelItems.NewRow()
                            newRow.ItemArray = row.ItemArray.Clone()
                            newRow("slot") = slot_number

                            Select Case CInt(row("physical_channel"))
                                Case 4
                                    newRow("physical_channel") = ((slot_number - 1) * 3) + 1
                                Case 5
                                    newRow("physical_channel") = ((slot_number - 1) * 3) + 2
                                Case 6
                                    newRow("physical_channel") = ((slot_number - 1) * 3) + 3
                            End Select
                            _dtChannelItems.Rows.Add(newRow)
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub showTriggerTextBoxValues()
        'Get info from text file
        Dim parentDirectory As String = Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly().Location).ToString
        Dim specificFile As String = Path.Combine(parentDirectory, "triggerduration.txt")

        ' Check if the file exists before trying to read it
        If File.Exists(specificFile) Then
            ' The file exists so move onto next part
        Else
            ' When the file is missing, it is created next to the executing assembly with 5. If
            ' that folder is not writable, the box shows 5 without a file.
            Try
                File.Create(specificFile).Dispose()
                File.WriteAllText(specificFile, "5")
            Catch ex As IOException

            Catch ex As UnauthorizedAccessException

            End Try
        End If

        Dim text As String = "5"
        If File.Exists(specificFile) Then text = File.ReadAllText(specificFile)

        ' The file text is shown as it is, with no parsing or range check.
        tbTriggerDuration.Text = text
    End Sub

End Class
