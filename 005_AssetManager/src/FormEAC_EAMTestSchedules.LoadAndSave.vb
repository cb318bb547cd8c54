' Loads a saved test schedule into four groups of controls (Power, Eccen, RotorEval, Demod) and
' writes the edited schedule back. The schedule is stored as the XML of a DataSet in the
' data_value column of the first schedule row. That DataSet's "config" table holds at most one row
' per test type, matched by test_type_id. Load fills _existingSchedDS, _schedExists and the four
' config rows, and btnSave_Click relies on them to choose between creating a new schedule with
' segment links and editing the existing one, so Load must run first. The converter functions
' translate between stored numbers and combo box texts in both directions.
Imports belmemex.util
Imports belteDor.BelmemexService
Imports Util
Imports System.Resources


Partial Public Class FormEAC_EAMTestSchedules
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Prepares the controls, makes sure multi_mode 3 segments share a schedule, then loads the
    ''' stored schedule if one exists. Each early exit leaves _schedExists False, which later makes
    ''' btnSave_Click create a new schedule instead of editing one. The wait cursor is switched off
    ''' on every return path.
    ''' </summary>
    Private Sub FormEAC_EAMTestSchedules_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not UI.isDiagnosticMode Then
            ' Outside diagnostic mode, three entries are dropped from each interval combo. Each
            ' RemoveAt shifts the later items down, so three calls at index 4 remove the items
            ' that started at indices 4, 5 and 6. Each combo needs at least seven items or
            ' RemoveAt throws.
            comboSaveInterval_Power.Items.RemoveAt(4)
            comboSaveInterval_Power.Items.RemoveAt(4)
            comboSaveInterval_Power.Items.RemoveAt(4)

            comboTestInterval_Power.Items.RemoveAt(4)
            comboTestInterval_Power.Items.RemoveAt(4)
            comboTestInterval_Power.Items.RemoveAt(4)

            comboSaveInterval_Eccen.Items.RemoveAt(4)
            comboSaveInterval_Eccen.Items.RemoveAt(4)
            comboSaveInterval_Eccen.Items.RemoveAt(4)

            comboTestInterval_Eccen.Items.RemoveAt(4)
            comboTestInterval_Eccen.Items.RemoveAt(4)
            comboTestInterval_Eccen.Items.RemoveAt(4)

            comboSaveInterval_RotorEval.Items.RemoveAt(4)
            comboSaveInterval_RotorEval.Items.RemoveAt(4)
            comboSaveInterval_RotorEval.Items.RemoveAt(4)

            comboTestInterval_RotorEval.Items.RemoveAt(4)
            comboTestInterval_RotorEval.Items.RemoveAt(4)
            comboTestInterval_RotorEval.Items.RemoveAt(4)

            comboSaveInterval_Demod.Items.RemoveAt(4)
            comboSaveInterval_Demod.Items.RemoveAt(4)
            comboSaveInterval_Demod.Items.RemoveAt(4)

            comboTestInterval_Demod.Items.RemoveAt(4)
            comboTestInterval_Demod.Items.RemoveAt(4)
            comboTestInterval_Demod.Items.RemoveAt(4)
        End If

        ' Every start and end picker shows dates as month/day/year with a 12-hour clock and AM/PM.
        datePickStart_Power.Format = DateTimePickerFormat.Custom
        datePickStart_Power.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"

        datePickEnd_Power.Format = DateTimePickerFormat.Custom
        datePickEnd_Power.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"

        datePickStart_Eccen.Format = DateTimePickerFormat.Custom
        datePickStart_Eccen.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"

        datePickEnd_Eccen.Format = DateTimePickerFormat.Custom
        datePickEnd_Eccen.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"

        datePickStart_RotorEval.Format = DateTimePickerFormat.Custom
        datePickStart_RotorEval.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"

        datePickEnd_RotorEval.Format = DateTimePickerFormat.Custom
        datePickEnd_RotorEval.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"

        datePickStart_Demod.Format = DateTimePickerFormat.Custom
        datePickStart_Demod.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"

        datePickEnd_Demod.Format = DateTimePickerFormat.Custom
        datePickEnd_Demod.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"

        ' Setting the end pickers' format to "Never" makes them show that literal word, since it
        ' holds no date format codes. fillGUIWithConfigSelection keeps this display when a test
        ' has no end date.
        datePickEnd_Power.CustomFormat = "Never"
        datePickEnd_Eccen.CustomFormat = "Never"
        datePickEnd_RotorEval.CustomFormat = "Never"
        datePickEnd_Demod.CustomFormat = "Never"


        ' Runs before the schedule lookup, so a multi_mode 3 segment without a schedule is first
        ' linked to the shared one and can then be found by the query below.
        createMissingSegmentScheduleForMultiModeEAM()

        If _existingSchedDS Is Nothing Then
            ' Only queried when the form was not already given a dataset.
            _existingSchedDS = _pdl.getEAMScheduleOnSegmentWithDataValue("", _segmentUUID)
        End If

        If _existingSchedDS Is Nothing Then
            Application.UseWaitCursor = False
            Exit Sub
        End If

        If _existingSchedDS.Tables(0).Rows.Count = 0 Then
            Application.UseWaitCursor = False
            Exit Sub
        End If

        _schedExists = True

        ' Only the first schedule row is read, and its data_value is the XML of a whole DataSet.
        Dim schedDataSetString As String = _existingSchedDS.Tables(0).Rows(0)("data_value").ToString
        Dim tempDS As New DataSet
        tempDS.ReadXml(New IO.StringReader(schedDataSetString))
        ' An empty "config" table is added when the XML has none, so the lookups below find no
        ' rows instead of failing.
        If Not tempDS.Tables.Contains("config") Then
            tempDS.Tables.Add(getScheduleConfigDataTable)
        End If

        ' Each lookup yields the config row whose test_type_id, converted to Double, equals the
        ' field's test type ID, or Nothing when there is none. Nothing later means "skip" when
        ' filling the controls and "add a new entry" when saving.
        _powerConfigDR = tempDS.Tables("config").Rows.Cast(Of Object)().Where(Function(x) CDbl(x("test_type_id")) = _powerTestTypeID).FirstOrDefault
        _eccenConfigDR = tempDS.Tables("config").Rows.Cast(Of Object)().Where(Function(x) CDbl(x("test_type_id")) = _eccenTestTypeID).FirstOrDefault
        _rotorEvalConfigDR = tempDS.Tables("config").Rows.Cast(Of Object)().Where(Function(x) CDbl(x("test_type_id")) = _rotorEvalTestTypeID).FirstOrDefault
        _demodConfigDR = tempDS.Tables("config").Rows.Cast(Of Object)().Where(Function(x) CDbl(x("test_type_id")) = _demodTestTypeID).FirstOrDefault

        ' The pre-trigger checkbox is restored from the loaded dataset before the mode checks
        ' below, which may then clear and disable it.
        setAutoPreTriggerCB.Checked = getAutConfigSetupCheckBoxBasedOnEAMSettings(tempDS)

        fillGUIWithConfigSelection(_powerTestTypeID, _powerConfigDR, testMode_power, datePickStart_Power, datePickEnd_Power, comboTestInterval_Power, comboSaveInterval_Power, comboAlert_power)
        fillGUIWithConfigSelection(_eccenTestTypeID, _eccenConfigDR, testMode_Eccen, datePickStart_Eccen, datePickEnd_Eccen, comboTestInterval_Eccen, comboSaveInterval_Eccen, comboAlert_Eccen)
        fillGUIWithConfigSelection(_rotorEvalTestTypeID, _rotorEvalConfigDR, testMode_RotorEval, datePickStart_RotorEval, datePickEnd_RotorEval, comboTestInterval_RotorEval, comboSaveInterval_RotorEval, comboAlert_RotorEval)
        fillGUIWithConfigSelection(_demodTestTypeID, _demodConfigDR, testMode_Demod, datePickStart_Demod, datePickEnd_Demod, comboTestInterval_Demod, comboSaveInterval_Demod, comboAlert_Demod)


        ' Runs after loading, so a multi_mode 3 EAM overrides the stored pre-trigger setting.
        disablePreTriggerCheckBoxBasedOnEAMMode()

        ' For this type ID the checkbox is always cleared and locked, overriding both the stored
        ' value and the mode check.
        If _belmemexAsTypeID = 8 Then
            setAutoPreTriggerCB.Enabled = False
            setAutoPreTriggerCB.Checked = False
        End If

        Application.UseWaitCursor = False
    End Sub


    ''' <summary>
    ''' Copies one config row into its control group; a Nothing row leaves the controls at their
    ''' defaults. Combo selections go through FindStringExact, so a stored value whose text is not
    ''' in the list gives index -1 and clears the selection.
    ''' </summary>
    Private Sub fillGUIWithConfigSelection(belmemex_test_type_id As String, ByRef config_datarow As DataRow, ByRef test_mode_combobox As ComboBox, ByRef start_date_picker As DateTimePicker, ByRef end_date_picker As DateTimePicker, ByRef test_interval_combobox As ComboBox, ByRef save_interval_combobox As ComboBox, ByRef alert_combobox As ComboBox)
        If config_datarow Is Nothing Then
            Exit Sub
        End If

        test_mode_combobox.SelectedIndex = test_mode_combobox.FindStringExact(getComboFromTestMode(config_datarow("test_mode")))

        ' Stored dates are GMT text with a literal ".000000000" fraction. ParseExact yields an
        ' unspecified-kind DateTime, which ToLocalTime treats as UTC and converts to local time. A
        ' value that does not match this exact pattern throws.
        start_date_picker.Value = DateTime.ParseExact((config_datarow("gmt_start_date")), "yyyy-MM-ddTHH:mm:ss.000000000",
                                                              Nothing).ToLocalTime

        ' An empty end date means the test never ends, so the picker keeps its "Never" display and
        ' its value is not set.
        If config_datarow("gmt_end_date").ToString = "" Then
            end_date_picker.CustomFormat = "Never"
        Else

            end_date_picker.Value = DateTime.ParseExact((config_datarow("gmt_end_date")), "yyyy-MM-ddTHH:mm:ss.000000000",
                                                              Nothing).ToLocalTime


        End If


        ' Interval hours are converted to combo text. For example, 0.25 becomes "1x/ 15min", and
        ' an unknown value such as 3 becomes "1x/ Day".
        test_interval_combobox.SelectedIndex = test_interval_combobox.FindStringExact(getComboFromHours(config_datarow("test_interval_in_hours")))
        save_interval_combobox.SelectedIndex = save_interval_combobox.FindStringExact(getComboFromHours(config_datarow("save_interval_in_hours")))
        alert_combobox.SelectedIndex = alert_combobox.FindStringExact(getComboFromAlertMode(config_datarow("broadcast_when_end_date_expired")))
    End Sub


    ''' <summary>
    ''' A multi_mode of "3" disables the pre-trigger checkbox and sets _eamModeTrioMode. Errors are
    ''' reported and leave the checkbox as it was.
    ''' </summary>
    Private Sub disablePreTriggerCheckBoxBasedOnEAMMode()
        Try
            ' An empty _eamUUID skips the check and leaves the checkbox as loaded.
            If _eamUUID <> "" Then

                ' Only the first EAM row is examined.
                Dim eamDS = _pdl.getEAMList(_eamUUID)
                If eamDS.Tables(0).Rows.Count > 0 Then
                    Dim eam_multi_mode = eamDS.Tables(0).Rows(0)("multi_mode")
                    If eam_multi_mode = "3" Then
                        setAutoPreTriggerCB.Checked = False
                        setAutoPreTriggerCB.Enabled = False
                        _eamModeTrioMode = True
                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Test Schedule"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Links each multi_mode 3 segment that has no schedule to the schedule of the first multi_mode
    ''' 3 segment that has one. Nothing is created when no such segment has a schedule, or when
    ''' there are fewer than two connections. Any exception is reported to the user.
    ''' </summary>
    Private Sub createMissingSegmentScheduleForMultiModeEAM()
        Try
            If _eamUUID <> "" Then

                ' Reads the segment connection rows for this EAM, with the first argument omitted.
                Dim segConInfoDS As DataSet = _pdl.getSegmentConnectionInfo(, _eamUUID)
                If segConInfoDS.Tables(0).Rows.Count > 1 Then

                    'check to see if segement 3 exists, if it doesn't add new segment.
                    Dim segment_3_dr__without_config = segConInfoDS.Tables(0).Select("multi_mode=3 and sched_config_uuid is null")

                    If segment_3_dr__without_config.Length > 0 Then
                        Dim segment_3_dr__with_config = segConInfoDS.Tables(0).Select("multi_mode=3 and sched_config_uuid is not null")

                        If segment_3_dr__with_config.Length > 0 Then
                            ' The sched_config_uuid of the first row returned by Select is shared
                            ' by every new link.
                            Dim sched_config_uuid As String = segment_3_dr__with_config(0)("sched_config_uuid").ToString
                            Dim missing_sched_on_segment_ds As DataSet = _pdl.getEAMScheduleOnSegmentTemplate
                            Dim new_sched_on_segment_dr As DataRow
                            For Each row As DataRow In segment_3_dr__without_config
                                new_sched_on_segment_dr = missing_sched_on_segment_ds.Tables("q_belmemex_eam_schedule_on_segment").NewRow()
                                new_sched_on_segment_dr("sched_config_uuid") = sched_config_uuid
                                ' Guid.Parse throws on a malformed segment_uuid. The handler then
                                ' reports the error, and nothing is saved because all rows are
                                ' sent in one call after the loop.
                                new_sched_on_segment_dr("segment_UUID") = Guid.Parse(row("segment_uuid").ToString)
                                new_sched_on_segment_dr("belmemex_as_type_id") = _belmemexAsTypeID
                                new_sched_on_segment_dr("multi_mode") = "3"

                                missing_sched_on_segment_ds.Tables("q_belmemex_eam_schedule_on_segment").Rows.Add(new_sched_on_segment_dr)
                            Next

                            _pdl.createEAMScheduleOnSegment(missing_sched_on_segment_ds)
                        End If

                    End If

                End If


            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, MultiLang.Translate("Test Schedule"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' 1 gives "Yes"; 0 and any other value give "No".
    ''' </summary>
    Public Function getComboFromAlertMode(mode As Integer) As String
        Select Case mode
            Case 1
                Return "Yes"
            Case 0
                Return "No"
        End Select
        Return "No"
    End Function

    ''' <summary>
    ''' Inverse of getComboFromAlertMode; unrecognised text counts as 0.
    ''' </summary>
    Public Function getAlertModeFromCombo(mode As String) As Integer
        Select Case mode
            Case "Yes"
                Return 1
            Case "No"
                Return 0
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' 1 and 0 map to the two schedule modes, and any other number shows "Not Scheduled". The text
    ''' "Survelliance" must match the combo item exactly for FindStringExact to find it.
    ''' </summary>
    Public Function getComboFromTestMode(mode As Integer) As String
        Select Case mode
            Case 1
                Return "Survelliance"
            Case 0
                Return "Scheduled"
        End Select
        Return "Not Scheduled"
    End Function

    ''' <summary>
    ''' Select Case compares the Double exactly, so only these seven values match. 0.1 hour is 6
    ''' minutes, 0.25 is 15 minutes and 730 hours is the month entry. Any other value shows as "1x/
    ''' Day".
    ''' </summary>
    Public Function getComboFromHours(hours As Double) As String
        Select Case hours
            Case 1
                Return "1x/ Hour"
            Case 24
                Return "1x/ Day"
            Case 168
                Return "1x/ Week"
            Case 730
                Return "1x/ Month"
            Case 0.1
                Return "1x/ 6min"
            Case 0.25
                Return "1x/ 15min"
            Case 0.5
                Return "1x/ 30min"
        End Select
        Return "1x/ Day"
    End Function

    ''' <summary>
    ''' Inverse of getComboFromHours for the seven known texts. Any other text returns 3 hours,
    ''' which has no combo text of its own and reads back as "1x/ Day".
    ''' </summary>
    Public Function getHoursFromCombo(interval As String) As Double
        Select Case interval
            Case "1x/ 6min"
                Return 0.1
            Case "1x/ 15min"
                Return 0.25
            Case "1x/ 30min"
                Return 0.5
            Case "1x/ Hour"
                Return 1
            Case "1x/ Day"
                Return 24
            Case "1x/ Week"
                Return 168
            Case "1x/ Month"
                Return 730
        End Select
        Return 3
    End Function

    ''' <summary>
    ''' "Not Scheduled" and unknown text both give 0, the same as "Scheduled". editSchedConfigEntry
    ''' decides removal from the combo text instead.
    ''' </summary>
    Public Function getTestModeFromCombo(mode As String) As Integer
        Select Case mode
            Case "Survelliance"
                Return 1
            Case "Scheduled"
                Return 0
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Builds an empty "config" table with the columns the schedule XML uses; all columns are
    ''' String typed because no type is given. The name must stay "config" because Load and save
    ''' look the table up by that name.
    ''' </summary>
    Private Function getScheduleConfigDataTable() As DataTable
        Dim scheduleDT As DataTable = New DataTable("config")
        scheduleDT.Columns.Add("sched_config_section_uuid")
        scheduleDT.Columns.Add("belmemex_as_sect_id")
        scheduleDT.Columns.Add("test_type_id")
        scheduleDT.Columns.Add("test_order")
        scheduleDT.Columns.Add("test_mode")
        scheduleDT.Columns.Add("gmt_start_date")
        scheduleDT.Columns.Add("gmt_end_date")
        scheduleDT.Columns.Add("test_interval_in_hours")
        scheduleDT.Columns.Add("save_interval_in_hours")
        scheduleDT.Columns.Add("active")
        scheduleDT.Columns.Add("broadcast_when_end_date_expired")

        Return scheduleDT
    End Function

    ''' <summary>
    ''' Checks the SCM setup, rebuilds the schedule XML from the controls, then creates a new
    ''' schedule or updates the existing one, queues a task and closes the form.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click


        ' When the test section check fails, nothing is saved and the form stays open.
        If Not doesTheSCMSetupMeetScheduleTest() Then
            MessageBox.Show(MultiLang.TranslateFormat("The Test Section selected in the Advanced SCM Configuration window is not properly configured to perform Surveillance testing.{0}Please re-configure the Test Section in the Advanced SCM Configuration window to the required Test Section for Surveillance testing of the selected asset.", Environment.NewLine), MultiLang.Translate("SCM Configuration"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        Dim currentScheduleDS As DataSet
        Dim schedule_configDS As New DataSet

        ' Without a loaded schedule, a template supplies the schedule tables, and a fresh
        ' "schedule_configuration" dataset with an empty config table is built. Otherwise the
        ' stored XML is parsed again, so entries for test types the user did not touch are kept.
        If _existingSchedDS Is Nothing OrElse _existingSchedDS.Tables(0).Rows.Count = 0 Then
            currentScheduleDS = _pdl.getEAMScheduleConfigurationTemplate
            schedule_configDS = New DataSet("schedule_configuration")
            schedule_configDS.Tables.Add(getScheduleConfigDataTable)
        Else
            currentScheduleDS = _existingSchedDS

            Dim oldSchedStrg As String = _existingSchedDS.Tables(0).Rows(0)("data_value").ToString
            schedule_configDS.ReadXml(New IO.StringReader(oldSchedStrg))

            If Not schedule_configDS.Tables.Contains("config") Then
                schedule_configDS.Tables.Add(getScheduleConfigDataTable)
            End If

        End If

        ' Entries are added, updated or removed per test type before the pre-trigger setting is
        ' appended; the result is serialised with GetXml below.
        updateScheduleDataSetBasedOnSelectedInterfaces(schedule_configDS)

        appendAutConfigSetupToDataSet(schedule_configDS, setAutoPreTriggerCB.Checked)


        If _existingSchedDS Is Nothing OrElse _existingSchedDS.Tables(0).Rows.Count = 0 Then

            ' One new GUID ties the schedule row to every segment link row created in the loop.
            Dim new_guid As Guid = Guid.NewGuid


            Dim newEAMScheduleDR As DataRow = currentScheduleDS.Tables("q_belmemex_eam_schedule").NewRow()
            newEAMScheduleDR("sched_config_uuid") = new_guid
            newEAMScheduleDR("gmt_creation_date") = General.convertTestDateTimeStandardFormat(Date.Now().ToString(), 0)
            newEAMScheduleDR("data_value") = schedule_configDS.GetXml
            newEAMScheduleDR("completed") = "0"


            currentScheduleDS.Tables("q_belmemex_eam_schedule").Rows.Add(newEAMScheduleDR)

            Dim newEAMScheduleOnSegmentDR As DataRow
            ' One link row is written for each connection in _segmentConnInfoDS, copying that
            ' connection's multi_mode, so all connected segments share this schedule.
            For Each row As DataRow In _segmentConnInfoDS.Tables(0).Rows
                newEAMScheduleOnSegmentDR = currentScheduleDS.Tables("q_belmemex_eam_schedule_on_segment").NewRow()
                newEAMScheduleOnSegmentDR("sched_config_uuid") = new_guid
                newEAMScheduleOnSegmentDR("segment_UUID") = Guid.Parse(row("segment_uuid").ToString)
                newEAMScheduleOnSegmentDR("multi_mode") = row("multi_mode")
                newEAMScheduleOnSegmentDR("belmemex_as_type_id") = _belmemexAsTypeID
                currentScheduleDS.Tables("q_belmemex_eam_schedule_on_segment").Rows.Add(newEAMScheduleOnSegmentDR)
            Next


            _pdl.createEAMScheduleConfiguration(currentScheduleDS)

        End If

        ' _schedExists is only set by Load, so this branch runs only for a schedule that was
        ' loaded, never right after creating one.
        If _schedExists Then

            ' Dropping and re-adding data_value makes it a String column that holds the XML text.
            ' AcceptChanges then marks the rows unchanged, so row 0 is sent as modified only by
            ' the two assignments below.
            currentScheduleDS.Tables(0).Columns.Remove("data_value")
            currentScheduleDS.Tables(0).Columns.Add("data_value")
            currentScheduleDS.AcceptChanges()
            currentScheduleDS.Tables(0).Rows(0)("data_value") = schedule_configDS.GetXml()
            ' completed is reset to "0" on every save, the same as for a new schedule.
            currentScheduleDS.Tables(0).Rows(0)("completed") = "0"
            _pdl.editEAMSchedule(currentScheduleDS)

        End If

        ' The task is queued only after the schedule has been written. An exception from the data
        ' calls above skips the queueing, the message and Close.
        addToEACTaskQueue()


        MessageBox.Show(MultiLang.Translate("Save Successful"))
        Me.Close()

    End Sub

    ''' <summary>
    ''' The test order passed for each type is fixed: Power "1", Eccen "2", RotorEval "3", Demod
    ''' "4".
    ''' </summary>
    Private Sub updateScheduleDataSetBasedOnSelectedInterfaces(ByRef sched_config_dataset As DataSet)
        editSchedConfigEntry(sched_config_dataset, _powerConfigDR, _powerTestTypeID, "1", testMode_power, datePickStart_Power, datePickEnd_Power, comboTestInterval_Power, comboSaveInterval_Power)
        editSchedConfigEntry(sched_config_dataset, _eccenConfigDR, _eccenTestTypeID, "2", testMode_Eccen, datePickStart_Eccen, datePickEnd_Eccen, comboTestInterval_Eccen, comboSaveInterval_Eccen)
        editSchedConfigEntry(sched_config_dataset, _rotorEvalConfigDR, _rotorEvalTestTypeID, "3", testMode_RotorEval, datePickStart_RotorEval, datePickEnd_RotorEval, comboTestInterval_RotorEval, comboSaveInterval_RotorEval)
        editSchedConfigEntry(sched_config_dataset, _demodConfigDR, _demodTestTypeID, "4", testMode_Demod, datePickStart_Demod, datePickEnd_Demod, comboTestInterval_Demod, comboSaveInterval_Demod)
    End Sub

    ''' <summary>
    ''' Decides using the combo and the row loaded at form load. When isTestTypeSetForActualSchedule
    ''' accepts the combo, it adds an entry if no row was loaded and updates it otherwise. "Not
    ''' Scheduled" with a loaded row removes the entry, and every other case leaves the dataset
    ''' unchanged.
    ''' </summary>
    Private Sub editSchedConfigEntry(ByRef sched_config_dataset As DataSet, test_config_datarow As DataRow, test_type_id As String, test_order As String, test_mode_combobox As ComboBox, start_date_picker As DateTimePicker, end_date_picker As DateTimePicker, test_interval_combobox As ComboBox, save_interval_combobox As ComboBox)
        If isTestTypeSetForActualSchedule(test_mode_combobox) Then
            If test_config_datarow Is Nothing Then 'add new
                addNewSchedConfigEntry(sched_config_dataset, test_type_id, _testSectionID, test_order, test_mode_combobox, start_date_picker, end_date_picker, test_interval_combobox, save_interval_combobox)
            Else 'update
                updateSchedConfigEntry(sched_config_dataset, CInt(test_type_id), _testSectionID, test_mode_combobox, start_date_picker, end_date_picker, test_interval_combobox, save_interval_combobox)
            End If
        ElseIf test_mode_combobox.Text = "Not Scheduled" And test_config_datarow IsNot Nothing Then 'remove
            removeTestFromSchedConfig(sched_config_dataset, CInt(test_type_id))
        End If
    End Sub

End Class
