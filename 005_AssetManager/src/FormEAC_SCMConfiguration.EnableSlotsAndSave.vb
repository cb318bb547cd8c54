' Saves the SCM settings edited on this form for up to four slots, and switches each slot's input
' controls on or off. On save, the channel item rows are grouped by their slot. Each slot whose
' combo is visible writes its ratings, ratios and configuration into the shared _scmConfigDS, and
' the result is then checked for overrange. A dataset that passes updates the parent form and gets
' a configuration history record. Then either the active test setup takes a copy of it, or it is
' written to the database and a down-sync task is queued and announced on AzureBus. The enableSlot
' and disableSlot4 methods decide which slots are saved, because the save keys on each combo's
' Visible flag.
Imports belmemex.util

Partial Public Class FormEAC_SCMConfiguration
    Inherits BelmemexForm

    'Handles setting enable/disable properties for each slot
    Private Sub disableSlot4()
        ' Hides slot 4's combo and rating boxes and paints their panels cyan. Once
        ' comboSCMConfig_slot4 is hidden, btnSave_Click skips slot 4 entirely. The descriptive
        ' labels get placeholder text rather than being cleared.
        lblSCMConfigurationPreText_slot4.Text = "N/A"
        lblSCMConfigurationPostText_slot4.Visible = False
        pnlComboSCMConfig_slot4.BackColor = System.Drawing.Color.Cyan
        comboSCMConfig_slot4.Visible = False
        pnlTxtBoxSensorOutRating_slot4.BackColor = System.Drawing.Color.Cyan
        txtBoxSensorOutRating_slot4.Visible = False
        pnlTxtBoxSensorInRating_slot4.BackColor = System.Drawing.Color.Cyan
        txtBoxSensorInRating_slot4.Visible = False
        lblSCMDesc_slot4.Text = "Blank"
        lblSCMType_slot4.Text = "N/A"
        lblSensorIn_slot4.Text = "N/A"
        lblPhaseConfig_slot4.Text = "N/A"
        lblPhaseAngle_slot4.Text = "N/A"
        lblPhaseSequence_slot4.Text = "N/A"
        lblMissingCurrents_slot4.Text = "N/A"
    End Sub
    ''' <summary>
    ''' Shows slot 1's combo and rating boxes and sets their panels back to white. Making
    ''' comboSCMConfig_slot1 visible is what lets btnSave_Click write slot 1 into _scmConfigDS. The
    ''' pre and post labels are emptied so no earlier text stays on screen.
    ''' </summary>
    Private Sub enableSlot1()
        lblSCMConfigurationPreText_slot1.Visible = True
        lblSCMConfigurationPostText_slot1.Visible = True
        lblSCMConfigurationPreText_slot1.Text = ""
        lblSCMConfigurationPostText_slot1.Text = ""
        pnlComboSCMConfig_slot1.BackColor = System.Drawing.Color.White
        comboSCMConfig_slot1.Visible = True
        pnlTxtBoxSensorOutRating_slot1.BackColor = System.Drawing.Color.White
        txtBoxSensorOutRating_slot1.Visible = True
        pnlTxtBoxSensorInRating_slot1.BackColor = System.Drawing.Color.White
        txtBoxSensorInRating_slot1.Visible = True
    End Sub
    ''' <summary>
    ''' Same steps as enableSlot1, applied to the slot 2 controls.
    ''' </summary>
    Private Sub enableSlot2()
        lblSCMConfigurationPreText_slot2.Visible = True
        lblSCMConfigurationPostText_slot2.Visible = True
        lblSCMConfigurationPreText_slot2.Text = ""
        lblSCMConfigurationPostText_slot2.Text = ""
        pnlComboSCMConfig_slot2.BackColor = System.Drawing.Color.White
        comboSCMConfig_slot2.Visible = True
        pnlTxtBoxSensorOutRating_slot2.BackColor = System.Drawing.Color.White
        txtBoxSensorOutRating_slot2.Visible = True
        pnlTxtBoxSensorInRating_slot2.BackColor = System.Drawing.Color.White
        txtBoxSensorInRating_slot2.Visible = True

    End Sub
    ''' <summary>
    ''' Same effect as the other enable methods, though the slot 3 steps run in a slightly different
    ''' order.
    ''' </summary>
    Private Sub enableSlot3()
        lblSCMConfigurationPreText_slot3.Visible = True
        lblSCMConfigurationPostText_slot3.Visible = True
        lblSCMConfigurationPreText_slot3.Text = ""
        lblSCMConfigurationPostText_slot3.Text = ""
        pnlComboSCMConfig_slot3.BackColor = System.Drawing.Color.White
        comboSCMConfig_slot3.Visible = True
        txtBoxSensorOutRating_slot3.Visible = True
        pnlTxtBoxSensorOutRating_slot3.BackColor = System.Drawing.Color.White
        pnlTxtBoxSensorInRating_slot3.BackColor = System.Drawing.Color.White
        txtBoxSensorInRating_slot3.Visible = True
    End Sub
    ''' <summary>
    ''' Undoes disableSlot4 for the combo, rating boxes and panels. lblSCMDesc_slot4 and the other
    ''' descriptive labels keep whatever text they had, such as "Blank" or "N/A".
    ''' </summary>
    Private Sub enableSlot4()
        lblSCMConfigurationPreText_slot4.Visible = True
        lblSCMConfigurationPostText_slot4.Visible = True
        lblSCMConfigurationPreText_slot4.Text = ""
        lblSCMConfigurationPostText_slot4.Text = ""
        pnlComboSCMConfig_slot4.BackColor = System.Drawing.Color.White
        comboSCMConfig_slot4.Visible = True
        pnlTxtBoxSensorOutRating_slot4.BackColor = System.Drawing.Color.White
        txtBoxSensorOutRating_slot4.Visible = True
        pnlTxtBoxSensorInRating_slot4.BackColor = System.Drawing.Color.White
        txtBoxSensorInRating_slot4.Visible = True
    End Sub


    ''' <summary>
    ''' Adds a down-sync task for the new EAM configuration to the EAC task queue
    ''' </summary>
    ''' <returns>The UUID of the created task, or an empty string</returns>
    Private Function addToEACTaskQueue() As String
        ' Any exception in the body is passed on to the caller.
        Dim bodUUID As String = ""
        Dim eacTaskQueueTemplate As New DataSet
        Dim eacTaskQueueResp As New DataSet
        Dim strToday As String = ""

        Dim dateToday As Date
        Dim jsonText As String = ""

        Try
            ' A single UTC timestamp string is used for both gmt_request_time and
            ' gmt_last_updated, so the two columns always match for a new task.
            dateToday = Date.Now.ToUniversalTime()
            strToday = General.convertTestDateTimeStandardFormat(dateToday.ToString, 0)

            ' The returned dataset is used only for its table layout. Its rows are cleared and
            ' accepted, so the row added below is the only one passed to createEACTaskQueue.
            eacTaskQueueTemplate = _pdl.getEACTaskQueue(, , , , , , , , , True, )
            eacTaskQueueTemplate.Tables(0).Rows.Clear()
            eacTaskQueueTemplate.AcceptChanges()

            ' Takes the first EAM row for the active segment. If the segment has none, Rows(0)
            ' throws, and the exception goes to the caller before anything is queued.
            Dim eamOnSegmentDS As DataSet = PdO.getEAMOnSegment(_ui.activeSelection.segment.segment_uuid)
            Dim eam_uuid As String = eamOnSegmentDS.Tables(0).Rows(0)("eam_uuid").ToString

            'Make a EACSend transaction.  
            Dim newEACTaskRow As DataRow = eacTaskQueueTemplate.Tables(0).NewRow
            newEACTaskRow("eac_uuid") = _eacUUID
            newEACTaskRow("gmt_request_time") = strToday
            newEACTaskRow("org_agent_site") = _ui.activeSelection.Agent.agent_org_site
            newEACTaskRow("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
            newEACTaskRow("priority") = "1"
            newEACTaskRow("completed") = "0"
            newEACTaskRow("gmt_last_updated") = strToday
            newEACTaskRow("last_upd_db_site") = _ui.activeSelection.segment.segment_site
            newEACTaskRow("last_upd_db_id") = "1"
            newEACTaskRow("rstat_type_code") = "1"
            newEACTaskRow("lc_isPending") = "1"
            newEACTaskRow("eam_action_type") = "1"                     ''1=sync up to DB 2=sync down to Agent
            ' eam_uuid is put between quotes as it stands. For example, "abc" gives {"eam_uuid":
            ' "abc"} inside downSyncNewEAMConfigurations, so the text must contain no quote
            ' characters.
            jsonText = "{  ""processDownSyncNewEAMConfigurations"": {""dataArea"": {""process"": { },""downSyncNewEAMConfigurations"": { ""eam_uuid"": """ & eam_uuid & """ } } } }"
            newEACTaskRow("data_value") = jsonText
            eacTaskQueueTemplate.Tables(0).Rows.Add(newEACTaskRow)

            ' createEACTaskQueue fills eacTaskQueueResp. The first column of its first row is read
            ' as the UUID of the new task.
            _pdl.createEACTaskQueue(eacTaskQueueTemplate, eacTaskQueueResp)

            If eacTaskQueueResp.Tables(0).Rows.Count > 0 Then         'return error message
                ' When the response has no rows, bodUUID stays "", and that empty string is what
                ' the function returns.
                bodUUID = eacTaskQueueResp.Tables(0).Rows(0)(0).ToString
            End If

            'update the Transaction DB on the Agent site
            Dim localEACBOD As New eacDefinitions.bodInterface("syncTaskOnly", _
                                                                "9.0", _
                                                                 "1.0", _
                                                                 _ui.activeSelection.Agent.agent_uuid, _
                                                                 "", _
                                                                 _eacUUID, _
                                                                 "", _
                                                                 "", _
                                                                 "", _
                                                                 """message"" : ""sync status""", _
                                                                 False)

            ' The message is sent even when no UUID came back. If sending throws, the exception
            ' reaches the caller although the queue row has already been created.
            AzureBus.SendMessage(localEACBOD.getJsonString)
        Catch ex As Exception
            ' A bare Throw rethrows the exception with its original stack trace.
            Throw
        End Try
        Return bodUUID
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try

            ' The dev-mode panels are rebuilt for slots 1 to 4 in order, then the calculated
            ' labels, before any slot values are read below.
            buildDevModePanelALL(1)
            buildDevModePanelALL(2)
            buildDevModePanelALL(3)
            buildDevModePanelALL(4)

            buildCalculatedLabels()

            'need to know slot number of the SCM
            Dim slot1List As New List(Of Integer)
            Dim slot2List As New List(Of Integer)
            Dim slot3List As New List(Of Integer)
            Dim slot4List As New List(Of Integer)

            Dim dtIndex As Integer = 0
            ' dtIndex is the row position in _dtChannelItems, and rows with a slot other than "1"
            ' to "4" are ignored. These positions later index _scmConfigDS
            ' "q_belmemex_channel_items", so both tables must keep the same row order.
            For Each dra As DataRow In _dtChannelItems.Rows
                ' Example: for slot values "1", "1", "2", "", "4", slot1List is {0, 1}, slot2List
                ' is {2} and slot4List is {4}. Index 3 is skipped but still counted, so positions
                ' stay aligned.
                Select Case dra("slot").ToString
                    Case "1"
                        slot1List.Add(dtIndex)
                    Case "2"
                        slot2List.Add(dtIndex)
                    Case "3"
                        slot3List.Add(dtIndex)
                    Case "4"
                        slot4List.Add(dtIndex)
                End Select

                dtIndex += 1
            Next

            ' A slot is written only while its combo is visible, so a slot hidden by disableSlot4
            ' keeps its existing rows in _scmConfigDS unchanged.
            If comboSCMConfig_slot1.Visible Then
                Dim sensorConversion As String = ""
                If Not String.IsNullOrEmpty(_fixedConversionFactor_slot1) Then
                    sensorConversion = _fixedConversionFactor_slot1
                End If
                ' The magnelab ratio goes in as a string, and the trimmed combo text becomes the
                ' configuration value that fillSCMConfigDataSet looks up in _dtDroplist.
                fillSCMConfigDataSet("1", slot1List, txtBoxSensorOutRating_slot1.Text, txtBoxSensorInRating_slot1.Text, _sensorRatio_slot1, _magnelab_ratio_slot1.ToString, _fixedConversionFactor_slot1, comboSCMConfig_slot1.Text.Trim)
            End If

            If comboSCMConfig_slot2.Visible Then
                Dim sensorConversion As String = ""
                If Not String.IsNullOrEmpty(_fixedConversionFactor_slot2) Then
                    sensorConversion = _fixedConversionFactor_slot2
                End If
                fillSCMConfigDataSet("2", slot2List, txtBoxSensorOutRating_slot2.Text, txtBoxSensorInRating_slot2.Text, _sensorRatio_slot2, _magnelab_ratio_slot2.ToString, _fixedConversionFactor_slot2, comboSCMConfig_slot2.Text.Trim)
            End If

            If comboSCMConfig_slot3.Visible Then
                Dim sensorConversion As String = ""
                If Not String.IsNullOrEmpty(_fixedConversionFactor_slot3) Then
                    sensorConversion = _fixedConversionFactor_slot3
                End If
                fillSCMConfigDataSet("3", slot3List, txtBoxSensorOutRating_slot3.Text, txtBoxSensorInRating_slot3.Text, _sensorRatio_slot3, _magnelab_ratio_slot3.ToString, _fixedConversionFactor_slot3, comboSCMConfig_slot3.Text.Trim)
            End If

            If comboSCMConfig_slot4.Visible Then
                Dim sensorConversion As String = ""
                If Not String.IsNullOrEmpty(_fixedConversionFactor_slot4) Then
                    sensorConversion = _fixedConversionFactor_slot4
                End If
                fillSCMConfigDataSet("4", slot4List, txtBoxSensorOutRating_slot4.Text, txtBoxSensorInRating_slot4.Text, _sensorRatio_slot4, _magnelab_ratio_slot4.ToString, _fixedConversionFactor_slot4, comboSCMConfig_slot4.Text.Trim)
            End If
            'here we check that there are no active use ratings or channel items that have an alarm value greater than the sensor rating.
            Dim slotOverrange As String = ""
            ' The overrange check runs on _scmConfigDS after all slots are filled. The slot names
            ' in the message come from slotOverrange as it stands after the call.
            Dim scmIF As New Global.belmemex.util.SCMInterfaces(_pdl, _ui)

            ' On overrange, Exit Sub leaves the form open and nothing is saved or queued.
            ' _scmConfigDS still holds the edited slot values.
            If scmIF.doesEAMTestSetupHaveOverrange(_scmConfigDS, slotOverrange) = True Then
                MessageBox.Show(MultiLang.Translate("Improper SCM configuration on the following Slots : ") & slotOverrange, MultiLang.Translate("Improper SCM Configuration"))
                Exit Sub
            End If

            'make screen and test setup the same
            updateParentForm()

            'Add eam_configuration_history record
            addEAMConfigurationHistory(_scmConfigDS)

            ' In test-setup mode only the in-memory test setup changes. It gets a copy, so later
            ' edits to _scmConfigDS do not reach it. No database write or task queueing happens in
            ' this branch, although the history record was already added above.
            If _correctTestSetupData Then
                _refs.UI.activeselection.test.test_setup = _scmConfigDS.Copy
                MessageBox.Show(MultiLang.Translate("SCM Configuration updated for test"))

                Me.Close()
            Else
                ' last_upd_db_site is read from the first channel item row. If the table is empty,
                ' this throws and the error box appears before the task is queued.
                _pdl.editChannelInfoDataset(_scmConfigDS, _scmConfigDS.Tables("q_belmemex_channel_items").Rows(0)("last_upd_db_site"))
                ' The returned UUID is not checked. An exception from addToEACTaskQueue goes to
                ' the error box below instead of "Saved".
                addToEACTaskQueue()
                MessageBox.Show(MultiLang.Translate("SCM Configuration Saved"))
                Me.Close()
            End If

        Catch ex As Exception
            ' Any failure in the steps above ends here with the full exception text, and the form
            ' stays open.
            MessageBox.Show(ex.ToString, MultiLang.Translate("Failed to Save"))
        End Try
    End Sub

    ''' <summary>
    '''   Adds EAM configuration history records for the new configuration.
    ''' </summary>
    ''' <param name="configuration_dataset">Dataset of the new configuration</param>
    ''' <remarks></remarks>
    Private Sub addEAMConfigurationHistory(configuration_dataset As DataSet)
        ' Errors are shown through DisplayError and not rethrown. btnSave_Click therefore
        ' continues and can still report a successful save when no history row was created.
        Try
            Dim configurationHistoryTemplate As New DataSet
            Dim configurationHistoryResp As New DataSet

            Dim eamDS As DataSet = PdO.getEAMOnSegment(_ui.activeSelection.segment.segment_uuid)
            Dim eam_uuid As String = eamDS.Tables(0).Rows(0)("eam_uuid").ToString

            configurationHistoryTemplate = _pdl.getEAMConfigurationHistoryTemplate

            ' Looks up connection info by EAM UUID, passing an empty first argument. The first row
            ' of "q_belmemex_segment_connection_info" supplies multi_mode.
            Dim connectionInfoDS As DataSet = PdO.getSegmentConnectionInfo("", eam_uuid)

            Dim connectionInfoRow As DataRow = connectionInfoDS.Tables("q_belmemex_segment_connection_info").Rows(0)
            ' A null or non-numeric multi_mode leaves multiMode at 0, which takes the
            ' single-record path.
            Dim multiMode As Integer = 0
            If Not IsDBNull(connectionInfoRow("multi_mode")) Then
                Integer.TryParse(connectionInfoRow("multi_mode").ToString, multiMode)
            End If
            ' In mode 3, one history row is created for each row of Tables(0), using that row's
            ' segment_uuid. Each create call is made inside the loop, and its result is not
            ' checked.
            If multiMode = 3 Then
                For Each row As DataRow In connectionInfoDS.Tables(0).Rows
                    ' A fresh template is fetched on each pass, so each create call carries
                    ' exactly one new row.
                    configurationHistoryTemplate = _pdl.getEAMConfigurationHistoryTemplate

                    Dim newConfigurationRow As DataRow = configurationHistoryTemplate.Tables(0).NewRow
                    newConfigurationRow("eam_uuid") = eam_uuid
                    newConfigurationRow("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
                    newConfigurationRow("data_value") = configuration_dataset.GetXml
                    newConfigurationRow("segment_uuid") = row("segment_uuid").ToString
                    configurationHistoryTemplate.Tables(0).Rows.Add(newConfigurationRow)

                    _pdl.createEAMConfigurationHistory(configurationHistoryTemplate, configurationHistoryResp)
                Next
            Else
                ' Outside mode 3, a single row is built for the active segment and created after
                ' the If block.
                Dim newConfigurationRow As DataRow = configurationHistoryTemplate.Tables(0).NewRow
                newConfigurationRow("eam_uuid") = eam_uuid
                newConfigurationRow("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
                newConfigurationRow("data_value") = configuration_dataset.GetXml
                newConfigurationRow("segment_uuid") = _ui.activeSelection.segment.segment_uuid
                configurationHistoryTemplate.Tables(0).Rows.Add(newConfigurationRow)
            End If

            ' The multiMode <> 3 test keeps the loop's rows from being created a second time. A
            ' False result is turned into an exception, which the Catch below reports.
            If multiMode <> 3 AndAlso _pdl.createEAMConfigurationHistory(configurationHistoryTemplate, configurationHistoryResp) = False Then Throw New Exception("Unknown error in createEAMConfigurationHistory")

        Catch ex As Exception
            DisplayError(ex, "Could not create EAM Configuration History")
        End Try
    End Sub

    ''' <summary>
    ''' Writes one slot's settings into each "q_belmemex_channel_items" row whose position is in
    ''' slot_index_list. An empty list changes nothing.
    ''' </summary>
    Private Sub fillSCMConfigDataSet(ByVal slot_number As String, ByVal slot_index_list As List(Of Integer), ByVal sensor_output_rating As String, ByVal sensor_input_rating As String, sensor_ratio As String, magnelab_ratio As String, ByVal slot_fixed_conversion_factor As String, ByVal scm_physical_configuration_value As String)

        For e As Integer = 0 To slot_index_list.Count - 1

            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list(e))("sensor_output_rating") = sensor_output_rating
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list(e))("sensor_input_rating") = sensor_input_rating
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list(e))("sensor_ratio") = sensor_ratio
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list(e))("magnelab_ratio") = magnelab_ratio

            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list(e))("scm_physical_configuration_value") = scm_physical_configuration_value

            ' An empty or Nothing factor leaves the row's existing fixed_conversion_factor as it
            ' is.
            If Not String.IsNullOrEmpty(slot_fixed_conversion_factor) Then
                _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list(e))("fixed_conversion_factor") = slot_fixed_conversion_factor
            End If
            'if any position = 20 then put the scm_physical_configuration in the magnelab_input_rating column

            'Get the msu type from _dtSCMOnChannel
            Dim scmRow As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object)().Where(Function(x) x("scm_physical_position").ToString = slot_number).FirstOrDefault
            ' For physical type "20", the configuration value is also copied into
            ' magnelab_input_rating.
            If scmRow("scm_physical_type").ToString.Trim = "20" Then
                'msu_type will be 20 for msu's
                _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list(e))("magnelab_input_rating") = scm_physical_configuration_value
            End If

            'Get the scm_physical_configuration from _dtDroplist
            Dim droplistRow As DataRow = _dtDroplist.Rows.Cast(Of Object)().Where(Function(x) x("droplist_visible_text").ToString = scm_physical_configuration_value AndAlso x("droplist_list_name").ToString = "SCM_Type_or_Config").FirstOrDefault()
            'if it does not exist, search for it's name instead of it's visible text.
            If IsNothing(droplistRow) Then
                ' Falls back to matching droplist_name when no "SCM_Type_or_Config" entry has the
                ' value as its visible text.
                droplistRow = _dtDroplist.Rows.Cast(Of Object)().Where(Function(x) x("droplist_name").ToString = scm_physical_configuration_value AndAlso x("droplist_list_name").ToString = "SCM_Type_or_Config").FirstOrDefault()
            End If
            ' The lookup value is copied from the matching droplist row. If neither search finds a
            ' row, droplistRow is Nothing and this line throws.
            _scmConfigDS.Tables("q_belmemex_channel_items").Rows(slot_index_list(e))("scm_physical_configuration") = droplistRow("scm_physical_configuration")

        Next
    End Sub

End Class
