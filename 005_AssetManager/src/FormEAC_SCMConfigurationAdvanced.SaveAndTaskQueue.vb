' Handles the advanced SCM configuration form's slot controls, its close button and its save path.
' Saving checks for duplicate application type/test section pairs unless the segment's multi_mode
' is 3, then rebuilds each visible slot's channel list and splits three data tables into per-slot
' index lists. It fills the configuration dataset for each visible slot and builds the corrections
' table, which must run after the slot fill, then runs an overrange check. After that it either
' hands the configuration to the active test, or writes channel info, corrections and EAM data and
' queues a sync task. The form-level tables and lists are shared state that these steps read and
' refill in this order.
Imports eaDocument
Imports eaDocumentTableAdapters
Imports eaDocumentTableAdapters.historianTableAdapter
Imports FarPoint.Win
Imports belmemex
Imports belmemex.Constants
Imports belmemex.util

Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Returns every slot 3 control to its editable state with a white panel and a visible input,
    ''' and resets the description, type and sensor-in labels to their placeholder texts. Some
    ''' controls are set twice with the same values, so the end state is the same either way.
    ''' </summary>
    Private Sub enableSlot3()
        pnlComboSCMConfig_slot3.BackColor = Color.White
        comboSCMConfig_slot3.Visible = True

        pnlTxtBoxSensorOutRating_slot3.BackColor = Color.White
        txtBoxSensorOutRating_slot3.Visible = True
        pnlTxtBoxSensorInRating_slot3.BackColor = Color.White
        txtBoxSensorInRating_slot3.Visible = True

        lblSCMDesc_slot3.Text = "Blank"
        lblSCMType_slot3.Text = "N/A"

        lblSCMConfigurationPreText_slot3.Visible = True
        lblSCMConfigurationPostText_slot3.Visible = True

        ' The pre/post labels are shown but emptied, so no text from an earlier configuration
        ' remains.
        lblSCMConfigurationPreText_slot3.Text = ""
        lblSCMConfigurationPostText_slot3.Text = ""

        pnlComboSCMConfig_slot3.BackColor = Color.White
        comboSCMConfig_slot3.Visible = True

        pnlComboChannelsCaptured_slot3.BackColor = Color.White
        comboChannelsCaptured_slot3.Visible = True

        pnlTxtBoxSensorOutRating_slot3.BackColor = Color.White
        txtBoxSensorOutRating_slot3.Visible = True
        pnlTxtBoxSensorInRating_slot3.BackColor = Color.White
        txtBoxSensorInRating_slot3.Visible = True

        lblSensorIn_slot3.Text = "N/A"

        pnlTxtSensorRatio_slot3.BackColor = Color.White
        txtSensorRatio_slot3.Visible = True

        pnlComboPhaseConfig_slot3.BackColor = Color.White
        comboPhaseConfig_slot3.Visible = True
        pnlComboPhaseAngle_slot3.BackColor = Color.White
        comboPhaseAngle_slot3.Visible = True
        pnlComboPhaseSeq_slot3.BackColor = Color.White
        comboPhaseSeq_slot3.Visible = True
        pnlComboMissingCurrent_slot3.BackColor = Color.White
        comboMissingCurrent_slot3.Visible = True
        pnlComboMissingVoltage_slot3.BackColor = Color.White
        comboMissingVoltage_slot3.Visible = True

        pnlComboInvertChannel_slot3.BackColor = Color.White
        comboInvertChannel_slot3.Visible = True
        pnlComboSwapChannel_slot3.BackColor = Color.White
        comboSwapChannel_slot3.Visible = True

        pnlComboRevPS_slot3.BackColor = Color.White
        comboRevPS_slot3.Visible = True

        ' The application type and test section labels are enabled, not hidden, so the slot's pair
        ' stays readable.
        lblApplicationType_slot3.Enabled = True
        lblTestSection_slot3.Enabled = True
    End Sub

    ''' <summary>
    ''' Does the same for slot 4 as enableSlot3 does for slot 3, control for control.
    ''' </summary>
    Private Sub enableSlot4()
        pnlComboSCMConfig_slot4.BackColor = Color.White
        comboSCMConfig_slot4.Visible = True

        pnlTxtBoxSensorOutRating_slot4.BackColor = Color.White
        txtBoxSensorOutRating_slot4.Visible = True
        pnlTxtBoxSensorInRating_slot4.BackColor = Color.White
        txtBoxSensorInRating_slot4.Visible = True

        lblSCMDesc_slot4.Text = "Blank"
        lblSCMType_slot4.Text = "N/A"

        lblSCMConfigurationPreText_slot4.Visible = True
        lblSCMConfigurationPostText_slot4.Visible = True

        lblSCMConfigurationPreText_slot4.Text = ""
        lblSCMConfigurationPostText_slot4.Text = ""

        pnlComboSCMConfig_slot4.BackColor = Color.White
        comboSCMConfig_slot4.Visible = True

        pnlComboChannelsCaptured_slot4.BackColor = Color.White
        comboChannelsCaptured_slot4.Visible = True

        pnlTxtBoxSensorOutRating_slot4.BackColor = Color.White
        txtBoxSensorOutRating_slot4.Visible = True
        pnlTxtBoxSensorInRating_slot4.BackColor = Color.White
        txtBoxSensorInRating_slot4.Visible = True

        lblSensorIn_slot4.Text = "N/A"

        pnlTxtSensorRatio_slot4.BackColor = Color.White
        txtSensorRatio_slot4.Visible = True

        pnlComboPhaseConfig_slot4.BackColor = Color.White
        comboPhaseConfig_slot4.Visible = True
        pnlComboPhaseAngle_slot4.BackColor = Color.White
        comboPhaseAngle_slot4.Visible = True
        pnlComboPhaseSeq_slot4.BackColor = Color.White
        comboPhaseSeq_slot4.Visible = True
        pnlComboMissingCurrent_slot4.BackColor = Color.White
        comboMissingCurrent_slot4.Visible = True
        pnlComboMissingVoltage_slot4.BackColor = Color.White
        comboMissingVoltage_slot4.Visible = True

        pnlComboInvertChannel_slot4.BackColor = Color.White
        comboInvertChannel_slot4.Visible = True
        pnlComboSwapChannel_slot4.BackColor = Color.White
        comboSwapChannel_slot4.Visible = True

        pnlComboRevPS_slot4.BackColor = Color.White
        comboRevPS_slot4.Visible = True

        lblApplicationType_slot4.Enabled = True
        lblTestSection_slot4.Enabled = True
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Closing without saving clears the changed flag, so the active test history does not
        ' report an SCM change. The correct-test-setup save path sets this flag to True before it
        ' closes.
        _refs.UI.activeselection.testhistory.SCMConfigChanged = False

        Me.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the channel list of each visible slot from the comma-separated text in its
    ''' channels-captured combo. For example, "1,2,5" becomes {1, 2, 5}. A hidden slot keeps
    ''' whatever list it held before. CInt throws on an empty or non-numeric part, such as "" or
    ''' "1,,2", and inside btnSave_Click that exception ends in the "Failed to Save" box.
    ''' </summary>
    Private Sub resetSlotChannels()
        If comboChannelsCaptured_slot1.Visible = True Then
            Dim channels As String = comboChannelsCaptured_slot1.Text
            Dim channelArray As String() = channels.Split(New Char() {CChar(",")})

            ' The list is cleared first, so saving twice replaces the channels instead of
            ' appending duplicates.
            _slot1ChannelsList.Clear()

            For Each channelStr As String In channelArray
                _slot1ChannelsList.Add(CInt(channelStr))
            Next
        End If

        If comboChannelsCaptured_slot2.Visible = True Then
            Dim channels As String = comboChannelsCaptured_slot2.Text
            Dim channelArray As String() = channels.Split(New Char() {CChar(",")})

            _slot2ChannelsList.Clear()

            For Each channelStr As String In channelArray
                _slot2ChannelsList.Add(CInt(channelStr))
            Next
        End If

        If comboChannelsCaptured_slot3.Visible = True Then
            Dim channels As String = comboChannelsCaptured_slot3.Text
            Dim channelArray As String() = channels.Split(New Char() {CChar(",")})

            _slot3ChannelsList.Clear()

            For Each channelStr As String In channelArray
                _slot3ChannelsList.Add(CInt(channelStr))
            Next
        End If

        If comboChannelsCaptured_slot4.Visible = True Then
            Dim channels As String = comboChannelsCaptured_slot4.Text
            Dim channelArray As String() = channels.Split(New Char() {CChar(",")})

            _slot4ChannelsList.Clear()
            For Each channelStr As String In channelArray
                _slot4ChannelsList.Add(CInt(channelStr))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the first cell of the first result row, or "" when there are no result rows. Any
    ''' exception is passed on to the caller.
    ''' </summary>
    Private Function addToEACTaskQueue() As String
        Dim syncStatusStr As String = ""
        Dim dsExistingQueue As New DataSet
        Dim dsResults As New DataSet
        Dim gmtAppliedStr As String = ""
        Dim gmtAppliedDate As DateTime
        Dim data_value As String = ""

        Try
            ' The same UTC timestamp string is used for both the request time and the last-updated
            ' time of the new queue row.
            gmtAppliedDate = Date.Now.ToUniversalTime()
            gmtAppliedStr = Global.belmemex.util.General.convertTestDateTimeStandardFormat(gmtAppliedDate.ToString, 0)

            'add a sync status record.
            dsExistingQueue = _pdl.getEACTaskQueue(, , , , , , , , , True, )
            ' Only the table's schema is kept. Clearing the fetched rows and accepting changes
            ' leaves an empty table, so the single row added below is the only change passed to
            ' createEACTaskQueue.
            dsExistingQueue.Tables(0).Rows.Clear()
            dsExistingQueue.AcceptChanges()

            ' Rows(0) throws when the segment has no EAM; the exception reaches the caller.
            Dim dsEAM As DataSet = PdO.getEAMOnSegment(_ui.activeSelection.segment.segment_uuid)
            ' Only the first EAM row on the segment is used, even if the query returns more than
            ' one.
            Dim eamUUID = dsEAM.Tables(0).Rows(0)("eam_uuid").ToString

            'create row in eac_task_queue for new configuration
            Dim wRow As DataRow = dsExistingQueue.Tables(0).NewRow
            wRow.Item("eac_uuid") = _eacUUID
            wRow.Item("gmt_request_time") = gmtAppliedStr

            wRow.Item("org_agent_site") = _ui.activeSelection.Agent.agent_org_site
            wRow.Item("agent_uuid") = _ui.activeSelection.Agent.agent_uuid

            wRow.Item("priority") = "1" 'sync status
            wRow.Item("completed") = "0"

            wRow.Item("gmt_last_updated") = gmtAppliedStr
            wRow.Item("last_upd_db_site") = _ui.activeSelection.segment.segment_site
            wRow.Item("last_upd_db_id") = "1"
            wRow.Item("rstat_type_code") = "1"
            wRow.Item("lc_isPending") = "1"    'whether pending processing is done
            wRow.Item("eam_action_type") = "1"  'if eam_actiion_type is 1, adding to task queue. Normally 0

            ' The payload names the EAM whose new configuration should be synced down. The UUID
            ' text is put between the quotes exactly as it was read.
            data_value = "{  ""processDownSyncNewEAMConfigurations"": {""dataArea"": {""process"": { },""downSyncNewEAMConfigurations"": { ""eam_uuid"": """ & eamUUID & """ } } } }"

            wRow.Item("data_value") = data_value
            dsExistingQueue.Tables(0).Rows.Add(wRow)

            'save the eac_task_queue.
            _pdl.createEACTaskQueue(dsExistingQueue, dsResults)
            ' When the save returns no result rows, the function returns "".
            If dsResults.Tables(0).Rows.Count > 0 Then
                syncStatusStr = dsResults.Tables(0).Rows(0)(0).ToString
            End If

            ' The bus message is sent only after the queue row has been written. If sending fails,
            ' the exception still reaches the caller even though the row is already stored.
            Dim syncTask As New eacDefinitions.bodInterface("syncTaskOnly", "9.0", "1.0", _ui.activeSelection.Agent.agent_uuid, "", _eacUUID, "", "", "", """message"" : ""sync status""", False)
            AzureBus.SendMessage(syncTask.getJsonString)

        Catch ex As Exception
            ' A bare Throw rethrows the original exception with its stack trace unchanged.
            Throw
        End Try

        Return syncStatusStr
    End Function

    ''' <summary>
    ''' Returns True as soon as an application type/test section pair repeats across the slot combo
    ''' lists. Each list supplies the pair from its first two combos. A slot reading "N/A/N/A" is
    ''' skipped, so several unused slots are not counted as duplicates. For example, "A/X",
    ''' "N/A/N/A", "A/X" returns True on the third entry. A pair with only one "N/A", such as
    ''' "A/N/A", is still compared. The comparison is case-sensitive.
    ''' </summary>
    Private Function checkForDups_AppTypeTestSection() As Boolean
        Dim pairList As New List(Of String) 'accumulate a list of unique app/test pairs.  Error if any duplicate pairs

        For Each scmCombos As List(Of ComboBox) In slotCombos
            Dim combosStr As String
            combosStr = scmCombos.Item(0).Text & "/" & scmCombos.Item(1).Text
            If combosStr = "N/A" & "/" & "N/A" Then
                Continue For
            End If

            If pairList.Contains(combosStr) Then
                Return True
            Else
                pairList.Add(combosStr)
            End If
        Next

        Return False
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim appTypeTestSectionError As Boolean = False
            'Raise an error if any duplicate application type/test section selected on the same asset
            Dim ds As DataSet = PdO.getSegmentConnectionInfo(UI.activeSelection.segment.segment_UUID)
            ' Rows(0) throws when the segment has no connection info row, and the catch below then
            ' reports the failure.
            Dim dr As DataRow = ds.Tables("q_belmemex_segment_connection_info").Rows(0)
            Dim multiMode As Int32 = 0

            ' multi_mode stays 0 when it is null or does not parse, so the duplicate check runs in
            ' those cases.
            If Not IsDBNull(dr("multi_mode")) Then
                [Int32].TryParse(dr("multi_mode").ToString, multiMode)
            End If

            If (multiMode <> 3) Then
                appTypeTestSectionError = checkForDups_AppTypeTestSection()

                If appTypeTestSectionError = True Then
                    Dim str As String = MultiLang.Translate("Invalid SCM configuration for this test")

                    MessageBox.Show(str, MultiLang.Translate("Invalid"), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    ' Exit Try ends the save before any data is touched, and the form stays open
                    ' so the user can correct the slots.
                    Exit Try
                End If
            End If

            ' The slot channel lists are refreshed from the combos first, so the fill steps below
            ' work from the channels currently shown.
            resetSlotChannels()

            'figure out which indexes in the eam_channelItemDT go with each slot
            Dim slot1_ChannelItemsIndexList As New List(Of Integer)
            Dim slot2_ChannelItemsIndexList As New List(Of Integer)
            Dim slot3_ChannelItemsIndexList As New List(Of Integer)
            Dim slot4_ChannelItemsIndexList As New List(Of Integer)

            Dim slot1_ChannelNumdataIndexList As New List(Of Integer)
            Dim slot2_ChannelNumdataIndexList As New List(Of Integer)
            Dim slot3_ChannelNumdataIndexList As New List(Of Integer)
            Dim slot4_ChannelNumdataIndexList As New List(Of Integer)

            Dim slot1_scmNumdataIndexList As New List(Of Integer)
            Dim slot2_scmNumdataIndexList As New List(Of Integer)
            Dim slot3_scmNumdataIndexList As New List(Of Integer)
            Dim slot4_scmNumdataIndexList As New List(Of Integer)

            ' Each of the three tables gets its own four per-slot index lists. The matching slot's
            ' lists are then passed to fillSCMConfigDataSet.
            fillSlotIndexList(_dtChannelItems, slot1_ChannelItemsIndexList, slot2_ChannelItemsIndexList, slot3_ChannelItemsIndexList, slot4_ChannelItemsIndexList)
            fillSlotIndexList(_dtChannelNumData, slot1_ChannelNumdataIndexList, slot2_ChannelNumdataIndexList, slot3_ChannelNumdataIndexList, slot4_ChannelNumdataIndexList)
            fillSlotIndexList(_dtSCMNumDataConfig, slot1_scmNumdataIndexList, slot2_scmNumdataIndexList, slot3_scmNumdataIndexList, slot4_scmNumdataIndexList)

            ' Only slots whose SCM combo is visible are written, and each one is identified by its
            ' number passed as a string. The magnelab ratio comes from a form field, not from a
            ' control.
            If comboSCMConfig_slot1.Visible = True Then
                fillSCMConfigDataSet("1", slot1_ChannelItemsIndexList, slot1_ChannelNumdataIndexList, slot1_scmNumdataIndexList,
                                     lblTestSection_slot1.Text,
                                     lblApplicationType_slot1.Text,
                                     txtBoxSensorOutRating_slot1.Text, txtBoxSensorInRating_slot1.Text, txtSensorRatio_slot1.Text, _magnelab_ratio_slot1.ToString, lblFixedConversionFactor_slot1.Text,
                                     comboSCMConfig_slot1.Text.Trim,
                                     comboPhaseConfig_slot1.Text, comboPhaseSeq_slot1.Text, comboPhaseAngle_slot1.Text, comboMissingCurrent_slot1.Text)
            End If

            If comboSCMConfig_slot2.Visible = True Then
                fillSCMConfigDataSet("2", slot2_ChannelItemsIndexList, slot2_ChannelNumdataIndexList, slot2_scmNumdataIndexList,
                                     lblTestSection_slot2.Text,
                                     lblApplicationType_slot2.Text,
                                     txtBoxSensorOutRating_slot2.Text, txtBoxSensorInRating_slot2.Text, txtSensorRatio_slot2.Text, _magnelab_ratio_slot2.ToString, lblFixedConversionFactor_slot2.Text,
                                     comboSCMConfig_slot2.Text.Trim,
                                     comboPhaseConfig_slot2.Text, comboPhaseSeq_slot2.Text, comboPhaseAngle_slot2.Text, comboMissingCurrent_slot2.Text)
            End If

            If comboSCMConfig_slot3.Visible = True Then
                fillSCMConfigDataSet("3", slot3_ChannelItemsIndexList, slot3_ChannelNumdataIndexList, slot3_scmNumdataIndexList,
                                     lblTestSection_slot3.Text,
                                     lblApplicationType_slot3.Text,
                                     txtBoxSensorOutRating_slot3.Text, txtBoxSensorInRating_slot3.Text, txtSensorRatio_slot3.Text, _magnelab_ratio_slot3.ToString, lblFixedConversionFactor_slot3.Text,
                                     comboSCMConfig_slot3.Text.Trim,
                                     comboPhaseConfig_slot3.Text, comboPhaseSeq_slot3.Text, comboPhaseAngle_slot3.Text, comboMissingCurrent_slot3.Text)
            End If

            If comboSCMConfig_slot4.Visible = True Then
                fillSCMConfigDataSet("4", slot4_ChannelItemsIndexList, slot4_ChannelNumdataIndexList, slot4_scmNumdataIndexList,
                                     lblTestSection_slot4.Text,
                                     lblApplicationType_slot4.Text,
                                     txtBoxSensorOutRating_slot4.Text, txtBoxSensorInRating_slot4.Text, txtSensorRatio_slot4.Text, _magnelab_ratio_slot4.ToString, lblFixedConversionFactor_slot4.Text,
                                     comboSCMConfig_slot4.Text.Trim,
                                     comboPhaseConfig_slot4.Text, comboPhaseSeq_slot4.Text, comboPhaseAngle_slot4.Text, comboMissingCurrent_slot4.Text)
            End If

            'must put this after fillSCMConfigDataSet since it uses the channel items table that is being filled in that procedure
            fillSCMCorrectionsTable()

            'fix up eam filter
            Dim drEam As DataRow = (From row In _dtEAMListValues.Rows
                                        Where row.Item("idx") = _ui.activeSelection.test.parent_eam_info_index).FirstOrDefault

            ' The EAM filter is replaced only when a list row's idx matches the test's parent EAM
            ' index. Otherwise the filter already in the configuration is kept.
            If Not IsNothing(drEam) Then
                _scmConfigDS.Tables("q_belmemex_eam_list").Rows(0)("eam_filter") = drEam("index_key")
            End If

            Dim corrections As New DataSet
            ' Copy makes a table that no other DataSet owns, which Tables.Add requires. Later
            ' edits to the form's own tables do not reach these copies.
            corrections.Tables.Add(_dtSCMCorrections.Copy)

            Dim eam As New DataSet
            eam.Tables.Add(_dtEAMInfo.Copy)

            'notify the user if the test setup has an overrange
            Dim strSelectedChannels As String = ""
            Dim test_setup As New Global.belmemex.util.SCMInterfaces(_pdl, _ui)
            ' When an overrange is found, the slots reported by the check are listed and the save
            ' stops before anything is written.
            If test_setup.doesEAMTestSetupHaveOverrange(_scmConfigDS, strSelectedChannels) Then
                MessageBox.Show(MultiLang.Translate("Improper SCM configuration on the following Slots : ") & strSelectedChannels, MultiLang.Translate("Improper SCM Configuration"))
                Exit Try
            End If

            'update short name, long name in all places parent form may get the info
            updateParentForm()
            'save the scm configuration in the history table
            addEAMConfigurationHistory(_scmConfigDS)
            'save all alterations done in database as a whole table
            If _correctTestSetupData Then
                ' In correct-test-setup mode the configuration is only attached to the active test
                ' and flagged as changed. The database edits and the task queue below are skipped.
                _refs.UI.activeselection.test.test_setup = _scmConfigDS
                _refs.UI.activeselection.testhistory.SCMConfigChanged = True
                MessageBox.Show(MultiLang.Translate("SCM Configuration updated on test"))
                Me.Close()
                Exit Try
            End If

            ' The site written with the channel info is taken from the first channel item row.
            ' These writes run one after another, so an exception in a later write reaches the
            ' catch after the earlier writes have already completed.
            _pdl.editChannelInfoDataset(_scmConfigDS, _scmConfigDS.Tables("q_belmemex_channel_items").Rows(0)("last_upd_db_site"))
            _pdl.editscmCorrections(corrections)
            _pdl.editEam(eam)
            ' The returned status is not checked. An exception from addToEACTaskQueue goes to
            ' the error box below instead of "Saved".
            addToEACTaskQueue() 'this triggers a message back to the analysis layer for the processing of the synchronization task.
            ' After a database save the changed flag is cleared, because the stored configuration
            ' now matches what the form shows.
            _refs.UI.activeselection.testhistory.SCMConfigChanged = False

            MessageBox.Show(MultiLang.Translate("SCM Configuration Saved"))

            Me.Close()

        Catch ex As Exception
            ' ex.ToString shows the full exception text, including its type and stack trace, and
            ' the form stays open.
            MessageBox.Show(ex.ToString, MultiLang.Translate("Failed to Save"))
        End Try
    End Sub

End Class
