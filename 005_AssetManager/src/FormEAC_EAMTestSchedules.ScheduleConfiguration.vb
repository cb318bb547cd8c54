' Builds and edits schedule-configuration rows in a DataSet from the form's per-test controls,
' stores a single pre-trigger flag in its own table, and queues a sync task that is then announced
' over the message bus. Each test has an end-date picker whose CustomFormat doubles as state: " "
' or "Never" means no end date. The clear buttons set that marker, the ValueChanged handlers
' remove it, and the add and update routines read it when writing gmt_end_date. The test-mode and
' test-interval handlers keep the interval combos consistent, so the listed save intervals start
' at the chosen test interval.
Imports System.Windows.Forms
Imports belmemex.util
Imports eacDefinitions
Imports AssetManager.belmemex.assetmanager

Partial Public Class FormEAC_EAMTestSchedules
    Inherits BelmemexForm

#Region "EAM -> Schedule Configuration"
    ''' <summary>
    ''' Appends one row to the "config" table, keyed by a fresh GUID, with the section id, test type
    ''' and order passed through. The start date is always written as a UTC string. The end date is
    ''' blank when the picker holds the no-end-date marker. The active flag is left as "" and the
    ''' broadcast flag as "0". Unlike updateSchedConfigEntry, this sets test_order, and it does not
    ''' check whether a row for the test type already exists.
    ''' </summary>
    Private Sub addNewSchedConfigEntry(ByRef sched_config_dataset As DataSet,
                                       ByVal test_type_id As String,
                                       ByVal belmemex_as_sect_id As String,
                                       ByVal test_order As String,
                                       ByVal test_mode_combobox As ComboBox,
                                       ByVal start_date_picker As DateTimePicker,
                                       ByVal end_date_picker As DateTimePicker,
                                       ByVal test_interval_combobox As ComboBox,
                                       ByVal save_interval_combobox As ComboBox)


        Dim curRow As DataRow = sched_config_dataset.Tables("config").NewRow

        curRow.Item("sched_config_section_uuid") = System.Guid.NewGuid
        curRow.Item("belmemex_as_sect_id") = belmemex_as_sect_id
        curRow.Item("test_type_id") = test_type_id
        curRow.Item("test_order") = test_order
        curRow.Item("test_mode") = getTestModeFromCombo(test_mode_combobox.Text)

        ' The picker's Value is used, so this does not depend on the current culture. The local
        ' time is then shifted to UTC before formatting.
        curRow.Item("gmt_start_date") = convertTestDateTimeStandardFormat(start_date_picker.Value.ToUniversalTime, 0)

        ' A CustomFormat of " " or "Never" is the only signal for "no end date"; the picker's
        ' Value is ignored in that case.
        If end_date_picker.CustomFormat = " " Or end_date_picker.CustomFormat = "Never" Then
            curRow.Item("gmt_end_date") = ""
        Else
            curRow.Item("gmt_end_date") = convertTestDateTimeStandardFormat(end_date_picker.Value.ToUniversalTime, 0)
        End If

        ' Both intervals are read from the combo text, such as "1x/ Day", rather than from an
        ' index, so the item strings must match what getHoursFromCombo recognises.
        curRow.Item("test_interval_in_hours") = getHoursFromCombo(test_interval_combobox.Text)
        curRow.Item("save_interval_in_hours") = getHoursFromCombo(save_interval_combobox.Text)
        curRow.Item("active") = ""
        curRow.Item("broadcast_when_end_date_expired") = "0"
        sched_config_dataset.Tables("config").Rows.Add(curRow)

    End Sub


    ''' <summary>
    ''' Finds rows by test type and rewrites only the first match; when no row matches, nothing is
    ''' written and no row is created. The integer is quoted in the filter, so test type 3 gives
    ''' "test_type_id='3'".
    ''' </summary>
    Private Sub updateSchedConfigEntry(ByRef sched_config_dataset As DataSet,
                                        ByVal test_type_id As Integer,
                                        ByVal belmemex_as_sect_id As String,
                                        ByVal test_mode_combobox As ComboBox,
                                        ByVal start_date_picker As DateTimePicker,
                                        ByVal end_date_picker As DateTimePicker,
                                        ByVal test_interval_combobox As ComboBox,
                                        ByVal save_interval_combobox As ComboBox)

        Dim rows() As DataRow = sched_config_dataset.Tables("config").Select("test_type_id='" & test_type_id & "'")

        If rows.Length > 0 Then
            rows(0).Item("belmemex_as_sect_id") = belmemex_as_sect_id
            rows(0).Item("test_mode") = getTestModeFromCombo(test_mode_combobox.Text)

            rows(0).Item("gmt_start_date") = convertTestDateTimeStandardFormat(start_date_picker.Value.ToUniversalTime, 0)

            ' With no end date the schedule is always marked active ("1") and gmt_end_date is
            ' cleared.
            If end_date_picker.CustomFormat = " " Or end_date_picker.CustomFormat = "Never" Then
                rows(0).Item("gmt_end_date") = ""
                rows(0).Item("active") = "1"
            Else
                ' The active flag compares the end date with the current time in UTC. An end date
                ' of yesterday gives "0", while one of tomorrow, or exactly now, gives "1".
                rows(0).Item("gmt_end_date") = convertTestDateTimeStandardFormat(end_date_picker.Value.ToUniversalTime, 0)

                ' if the end date is earler than the current date, then set the row's active status to 0 (i.e. inactive)
                If end_date_picker.Value.ToUniversalTime < DateTime.Parse(Date.Now).ToUniversalTime Then
                    rows(0).Item("active") = "0"
                Else
                    rows(0).Item("active") = "1"
                End If

            End If

            ' These steps run whichever branch set active, so the intervals and the reset
            ' broadcast flag are refreshed on every update.
            rows(0).Item("test_interval_in_hours") = getHoursFromCombo(test_interval_combobox.Text)
            rows(0).Item("save_interval_in_hours") = getHoursFromCombo(save_interval_combobox.Text)
            rows(0).Item("broadcast_when_end_date_expired") = "0"
        End If

    End Sub

    ''' <summary>
    ''' Removes every "config" row for the test type, not just the first, so a test that has
    ''' duplicate rows is fully cleared.
    ''' </summary>
    Private Sub removeTestFromSchedConfig(ByRef sched_config_dataset As DataSet,
                                           ByVal test_type_id As Integer)

        ' removed everything with the same test_type_id
        Dim rows() As DataRow = sched_config_dataset.Tables("config").Select("test_type_id='" & test_type_id & "'")

        If rows.Length > 0 Then

            ' Select returns an array of rows, so removing them from the table does not disturb
            ' this loop.
            For Each row In rows
                sched_config_dataset.Tables("config").Rows.Remove(row)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Reports the stored pre-trigger flag for the form's checkbox. The result is True only when
    ''' the "eam_auto_config_settings" table exists, has a row, and that first row's value equals
    ''' "1"; a missing table, an empty table or any exception yields False.
    ''' </summary>
    Private Function getAutConfigSetupCheckBoxBasedOnEAMSettings(ByVal schedule_config_dataset As DataSet) As Boolean
        Dim enablePretriggerCheckBox As Boolean = False

        Try
            Dim tbl_name As String = "eam_auto_config_settings"
            Dim col_name As String = "enable_pre_trigger"

            If schedule_config_dataset.Tables.Contains(tbl_name) Then
                If schedule_config_dataset.Tables(tbl_name).Rows.Count > 0 Then
                    If schedule_config_dataset.Tables(tbl_name).Rows(0).Item(col_name) = "1" Then
                        enablePretriggerCheckBox = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Return enablePretriggerCheckBox
    End Function

    ''' <summary>
    ''' Stores the pre-trigger flag as 1 or 0 in the first row of "eam_auto_config_settings". The
    ''' table, with its single column, is created if absent, so calling this repeatedly overwrites
    ''' one row and never adds more.
    ''' </summary>
    Private Sub appendAutConfigSetupToDataSet(ByRef schedule_config_dataset As DataSet,
                                              ByVal enable_pretrigger_mode As Boolean)

        Dim tbl_name As String = "eam_auto_config_settings"
        Dim col_name As String = "enable_pre_trigger"

        Try
            Dim pretrigger_status As Integer = 0 ' defaults to false/disabled

            If enable_pretrigger_mode = True Then pretrigger_status = 1

            ' add table into collection if it doesn't exist
            If schedule_config_dataset.Tables.Contains(tbl_name) = False Then
                Dim tbl As New DataTable("eam_auto_config_settings")
                tbl.Columns.Add(col_name)
                schedule_config_dataset.Tables.Add(tbl)
            End If

            ' An existing first row is overwritten; otherwise a new row is added. Either way the
            ' table ends with exactly one row when it starts with at most one.
            If schedule_config_dataset.Tables(tbl_name).Rows.Count > 0 Then
                schedule_config_dataset.Tables(tbl_name).Rows(0).Item(col_name) = pretrigger_status
            Else
                Dim row As DataRow = schedule_config_dataset.Tables(tbl_name).NewRow
                row.Item(col_name) = pretrigger_status
                schedule_config_dataset.Tables(tbl_name).Rows.Add(row)
            End If

            ' AcceptChanges here applies to the whole DataSet, so pending edits in the "config"
            ' table are also marked unchanged at this point.
            schedule_config_dataset.AcceptChanges()
        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Queues one task record for this controller and then notifies the cloud side to sync. It
    ''' returns the id reported back by createEACTaskQueue, or "" when _eamUUID is empty, when no id
    ''' comes back, or when any step throws.
    ''' </summary>
    Private Function addToEACTaskQueue() As String
        If _eamUUID = "" Then Return ""

        Dim eac_action_id As String = ""
        Dim eac_task_queue As DataSet = New DataSet
        Dim ds_ref As DataSet = New DataSet
        Dim now_date As DateTime
        Dim now_date_str As String = ""
        Dim data_value As String = ""

        Try
            now_date = DateTime.Now.ToUniversalTime
            ' The same UTC timestamp string is used for both gmt_request_time and
            ' gmt_last_updated.
            now_date_str = convertTestDateTimeStandardFormat(now_date.ToString, 0)

            eac_task_queue = _pdl.getEACTaskQueue(, , , , , , , , , True, )
            ' Only the table layout of the fetched queue is kept. The rows are cleared and then
            ' accepted, so the insert below is the only change that createEACTaskQueue sees.
            eac_task_queue.Tables(0).Rows.Clear()
            eac_task_queue.AcceptChanges()

            ' add record into eac_task_queue table called - sync status
            Dim eac_record As DataRow = eac_task_queue.Tables(0).NewRow

            eac_record.Item("eac_uuid") = _eacUUID
            eac_record.Item("gmt_request_time") = now_date_str
            eac_record.Item("org_agent_site") = _ui.activeSelection.Agent.agent_org_site
            eac_record.Item("agent_uuid") = _ui.activeSelection.Agent.agent_uuid
            eac_record.Item("priority") = "1"
            eac_record.Item("completed") = "0"
            eac_record.Item("gmt_last_updated") = now_date_str
            eac_record.Item("last_upd_db_site") = _ui.activeSelection.segment.segment_site
            eac_record.Item("last_upd_db_id") = "1"
            eac_record.Item("rstat_type_code") = "1"
            eac_record.Item("lc_isPending") = "1"
            ' data_value carries an empty processEAMScheduleUpdate envelope. The record marks the
            ' schedule change without embedding the schedule itself.
            eac_record.Item("eam_action_type") = "12"

            ' json 
            data_value = "{  ""processEAMScheduleUpdate"": {""dataArea"": {""process"": { },""eamScheduleUpdate"": {} } } }"

            eac_record.Item("data_value") = data_value
            eac_task_queue.Tables(0).Rows.Add(eac_record)

            Dim tempBodInterface As bodInterface

            _pdl.createEACTaskQueue(eac_task_queue, ds_ref)

            ' The action id is taken from the first cell of the first row that createEACTaskQueue
            ' puts in ds_ref.
            If ds_ref.Tables(0).Rows.Count > 0 Then
                eac_action_id = ds_ref.Tables(0).Rows(0)(0).ToString
            End If

            ' sends eac task queue ack to cloud server for any new tasks added to the eac_task_queue tables
            tempBodInterface = New bodInterface("syncTaskOnly", "9.0", "1.0", _ui.activeSelection.Agent.agent_uuid, "", _eacUUID, "", "", "", """message"" : ""sync status""", False)
            AzureBus.SendMessage(tempBodInterface.getJsonString)
        Catch ex As Exception
            eac_action_id = ""
        End Try

        Return eac_action_id
    End Function

    ''' <summary>
    ''' Picking any date replaces the no-end-date marker with a real display format, so later saves
    ''' write the picked date instead of a blank.
    ''' </summary>
    Private Sub datePickEnd_Power_ValueChanged(sender As Object, e As EventArgs) Handles datePickEnd_Power.ValueChanged
        If datePickEnd_Power.CustomFormat = " " Or datePickEnd_Power.CustomFormat = "Never" Then
            datePickEnd_Power.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"
        End If
    End Sub

    Private Sub datePickEnd_Eccen_ValueChanged(sender As Object, e As EventArgs) Handles datePickEnd_Eccen.ValueChanged
        If datePickEnd_Eccen.CustomFormat = " " Or datePickEnd_Eccen.CustomFormat = "Never" Then
            datePickEnd_Eccen.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"
        End If
    End Sub

    Private Sub datePickEnd_RotorEval_ValueChanged(sender As Object, e As EventArgs) Handles datePickEnd_RotorEval.ValueChanged
        If datePickEnd_RotorEval.CustomFormat = " " Or datePickEnd_RotorEval.CustomFormat = "Never" Then
            datePickEnd_RotorEval.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"
        End If
    End Sub

    Private Sub datePickEnd_Demod_ValueChanged(sender As Object, e As EventArgs) Handles datePickEnd_Demod.ValueChanged
        If datePickEnd_Demod.CustomFormat = " " Or datePickEnd_Demod.CustomFormat = "Never" Then
            datePickEnd_Demod.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"
        End If
    End Sub


    ''' <summary>
    ''' Setting the "Never" format is all it takes to clear the end date; the picker's Value is left
    ''' unchanged, and the save routines skip it.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles btnClearDate_power.Click
        datePickEnd_Power.CustomFormat = "Never"
    End Sub

    Private Sub btnClearDate_Eccen_Click(sender As Object, e As EventArgs) Handles btnClearDate_Eccen.Click
        datePickEnd_Eccen.CustomFormat = "Never"
    End Sub

    Private Sub btnClearDate_RotorEval_Click(sender As Object, e As EventArgs) Handles btnClearDate_RotorEval.Click
        datePickEnd_RotorEval.CustomFormat = "Never"
    End Sub

    Private Sub btnClearDate_Demod_Click(sender As Object, e As EventArgs) Handles btnClearDate_Demod.Click
        datePickEnd_Demod.CustomFormat = "Never"
    End Sub

    ''' <summary>
    ''' Opens the live status form for this controller; the form receives _eacUUID before
    ''' getAllLiveEAMStatus is called.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim frm As FormEAC_EAMTestSchedulesStatus = New FormEAC_EAMTestSchedulesStatus(_refs)
        frm.setAssemblyLocationRef = References.Location
        frm.init(True)
        frm._eacUUID = _eacUUID
        frm.getAllLiveEAMStatus()
        frm.Show(False)
    End Sub


    ''' <summary>
    ''' In "Survelliance" mode the test interval is forced to the last item and hidden, so it is
    ''' still saved but cannot be edited. Leaving that mode shows the combo again and resets both
    ''' intervals to their first items.
    ''' </summary>
    Private Sub testMode_power_SelectedIndexChanged(sender As Object, e As EventArgs) Handles testMode_power.SelectedIndexChanged
        If testMode_power.Text = "Survelliance" Then
            comboTestInterval_Power.SelectedIndex = comboTestInterval_Power.Items.Count - 1
            comboTestInterval_Power.Visible = False
            comboSaveInterval_Power.SelectedIndex = 0
        Else
            comboTestInterval_Power.Visible = True
            comboTestInterval_Power.SelectedIndex = 0
            comboSaveInterval_Power.SelectedIndex = 0
        End If
    End Sub

    Private Sub testMode_Eccen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles testMode_Eccen.SelectedIndexChanged
        If testMode_Eccen.Text = "Survelliance" Then
            comboTestInterval_Eccen.SelectedIndex = comboTestInterval_Eccen.Items.Count - 1
            comboTestInterval_Eccen.Visible = False
            comboSaveInterval_Eccen.SelectedIndex = 0
        Else
            comboTestInterval_Eccen.Visible = True
            comboTestInterval_Eccen.SelectedIndex = 0
            comboSaveInterval_Eccen.SelectedIndex = 0
        End If
    End Sub


    ''' <summary>
    ''' The same mode rule applies to the rotor evaluation controls.
    ''' </summary>
    Private Sub testMode_RotorEval_SelectedIndexChanged(sender As Object, e As EventArgs) Handles testMode_RotorEval.SelectedIndexChanged
        If testMode_RotorEval.Text = "Survelliance" Then
            comboTestInterval_RotorEval.SelectedIndex = comboTestInterval_RotorEval.Items.Count - 1
            comboTestInterval_RotorEval.Visible = False
            comboSaveInterval_RotorEval.SelectedIndex = 0
        Else
            comboTestInterval_RotorEval.Visible = True
            comboTestInterval_RotorEval.SelectedIndex = 0
            comboSaveInterval_RotorEval.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' For Demod, changing comboTestInterval_Demod's index raises its handler, which rebuilds the
    ''' save-interval list before SelectedIndex 0 is applied here.
    ''' </summary>
    Private Sub testMode_Demod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles testMode_Demod.SelectedIndexChanged
        If testMode_Demod.Text = "Survelliance" Then
            comboTestInterval_Demod.SelectedIndex = comboTestInterval_Demod.Items.Count - 1
            comboTestInterval_Demod.Visible = False
            comboSaveInterval_Demod.SelectedIndex = 0
        Else
            comboTestInterval_Demod.Visible = True
            comboTestInterval_Demod.SelectedIndex = 0
            comboSaveInterval_Demod.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the save-interval choices so that none is shorter than the selected test interval.
    ''' For example, "1x/ Hour" leaves Hour, Day, Week and Month.
    ''' </summary>
    Private Sub comboTestInterval_Demod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboTestInterval_Demod.SelectedIndexChanged
        Select Case comboTestInterval_Demod.Text
            Case "1x/ 6min"
                comboSaveInterval_Demod.Items.Clear()

                comboSaveInterval_Demod.Items.Add("1x/ 6min")
                comboSaveInterval_Demod.Items.Add("1x/ 15min")
                comboSaveInterval_Demod.Items.Add("1x/ 30min")
                comboSaveInterval_Demod.Items.Add("1x/ Hour")
                comboSaveInterval_Demod.Items.Add("1x/ Day")
                comboSaveInterval_Demod.Items.Add("1x/ Week")
                comboSaveInterval_Demod.Items.Add("1x/ Month")

            Case "1x/ 15min"
                comboSaveInterval_Demod.Items.Clear()

                comboSaveInterval_Demod.Items.Add("1x/ 15min")
                comboSaveInterval_Demod.Items.Add("1x/ 30min")
                comboSaveInterval_Demod.Items.Add("1x/ Hour")
                comboSaveInterval_Demod.Items.Add("1x/ Day")
                comboSaveInterval_Demod.Items.Add("1x/ Week")
                comboSaveInterval_Demod.Items.Add("1x/ Month")

            Case "1x/ 30min"
                comboSaveInterval_Demod.Items.Clear()

                comboSaveInterval_Demod.Items.Add("1x/ 30min")
                comboSaveInterval_Demod.Items.Add("1x/ Hour")
                comboSaveInterval_Demod.Items.Add("1x/ Day")
                comboSaveInterval_Demod.Items.Add("1x/ Week")
                comboSaveInterval_Demod.Items.Add("1x/ Month")

            Case "1x/ Hour"
                comboSaveInterval_Demod.Items.Clear()

                comboSaveInterval_Demod.Items.Add("1x/ Hour")
                comboSaveInterval_Demod.Items.Add("1x/ Day")
                comboSaveInterval_Demod.Items.Add("1x/ Week")
                comboSaveInterval_Demod.Items.Add("1x/ Month")

            Case "1x/ Day"
                comboSaveInterval_Demod.Items.Clear()

                comboSaveInterval_Demod.Items.Add("1x/ Day")
                comboSaveInterval_Demod.Items.Add("1x/ Week")
                comboSaveInterval_Demod.Items.Add("1x/ Month")

            Case "1x/ Week"
                comboSaveInterval_Demod.Items.Clear()

                comboSaveInterval_Demod.Items.Add("1x/ Week")
                comboSaveInterval_Demod.Items.Add("1x/ Month")

            Case "1x/ Month"
                comboSaveInterval_Demod.Items.Clear()

                comboSaveInterval_Demod.Items.Add("1x/ Month")

            ' Any unlisted test interval offers the full list. The sub-hour choices appear only in
            ' diagnostic mode.
            Case Else
                comboSaveInterval_Demod.Items.Clear()
                If UI.isDiagnosticMode Then
                    comboSaveInterval_Demod.Items.Add("1x/ 6min")
                    comboSaveInterval_Demod.Items.Add("1x/ 15min")
                    comboSaveInterval_Demod.Items.Add("1x/ 30min")
                End If
                comboSaveInterval_Demod.Items.Add("1x/ Hour")
                comboSaveInterval_Demod.Items.Add("1x/ Day")
                comboSaveInterval_Demod.Items.Add("1x/ Week")
                comboSaveInterval_Demod.Items.Add("1x/ Month")
        End Select

        ' While the test interval is hidden, as in "Survelliance" mode, its value is not used to
        ' limit the save choices, and the full list replaces whatever the Select Case built.
        If comboTestInterval_Demod.Visible = False Then
            comboSaveInterval_Demod.Items.Clear()
            If UI.isDiagnosticMode Then
                comboSaveInterval_Demod.Items.Add("1x/ 6min")
                comboSaveInterval_Demod.Items.Add("1x/ 15min")
                comboSaveInterval_Demod.Items.Add("1x/ 30min")
            End If
            comboSaveInterval_Demod.Items.Add("1x/ Hour")
            comboSaveInterval_Demod.Items.Add("1x/ Day")
            comboSaveInterval_Demod.Items.Add("1x/ Week")
            comboSaveInterval_Demod.Items.Add("1x/ Month")
        End If
        ' After every rebuild the first, shortest allowed save interval is selected. This requires
        ' the list to be non-empty, which holds because every branch adds at least one item.
        comboSaveInterval_Demod.SelectedIndex = 0
    End Sub

End Class
