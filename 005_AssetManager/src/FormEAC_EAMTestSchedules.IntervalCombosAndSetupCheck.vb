' Keeps each save-interval list consistent with its test-interval choice, switches the
' schedule-editing controls on or off together, and checks whether the segment's channel setup
' supports the tests being scheduled. The three test-interval handlers each rebuild their paired
' save-interval combo and select its first entry. The setup check loads channel items into
' _channelItemsDS once and keeps them for later calls, filters those items by slot when the
' segment's multi mode asks for it, and then tests each scheduled test type against the reference
' application types. The test types come from the stored schedule XML when a schedule exists, and
' otherwise from the strings built by getTestTypeAndSectionList. The stored schedule is also kept
' in _existingSchedDS after its first load.
Imports System.Data.SqlClient
Imports System.IO
Imports AssetManager.UserControls
Imports AssetManager.UserControls.UserControlEAMSchedule
Imports Microsoft.SqlServer.Server
Imports belmemex.util

Partial Public Class FormEAC_EAMTestSchedules
    Inherits Global.belmemex.util.BelmemexForm

#Region "UI EVENTS"
    ''' <summary>
    ''' Rebuilds the Power save-interval list so it holds only intervals equal to or longer than the
    ''' chosen test interval, shortest first. For example, choosing "1x/ Hour" leaves Hour, Day,
    ''' Week and Month. Matching is on the exact combo text, including the space after the slash.
    ''' </summary>
    Private Sub comboTestInterval_Power_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboTestInterval_Power.SelectedIndexChanged
        Select Case comboTestInterval_Power.Text
            Case "1x/ 6min"
                comboSaveInterval_Power.Items.Clear()
                comboSaveInterval_Power.Items.Add("1x/ 6min")
                comboSaveInterval_Power.Items.Add("1x/ 15min")
                comboSaveInterval_Power.Items.Add("1x/ 30min")
                comboSaveInterval_Power.Items.Add("1x/ Hour")
                comboSaveInterval_Power.Items.Add("1x/ Day")
                comboSaveInterval_Power.Items.Add("1x/ Week")
                comboSaveInterval_Power.Items.Add("1x/ Month")

            Case "1x/ 15min"
                comboSaveInterval_Power.Items.Clear()
                comboSaveInterval_Power.Items.Add("1x/ 15min")
                comboSaveInterval_Power.Items.Add("1x/ 30min")
                comboSaveInterval_Power.Items.Add("1x/ Hour")
                comboSaveInterval_Power.Items.Add("1x/ Day")
                comboSaveInterval_Power.Items.Add("1x/ Week")
                comboSaveInterval_Power.Items.Add("1x/ Month")

            Case "1x/ 30min"
                comboSaveInterval_Power.Items.Clear()
                comboSaveInterval_Power.Items.Add("1x/ 30min")
                comboSaveInterval_Power.Items.Add("1x/ Hour")
                comboSaveInterval_Power.Items.Add("1x/ Day")
                comboSaveInterval_Power.Items.Add("1x/ Week")
                comboSaveInterval_Power.Items.Add("1x/ Month")

            Case "1x/ Hour"
                comboSaveInterval_Power.Items.Clear()
                comboSaveInterval_Power.Items.Add("1x/ Hour")
                comboSaveInterval_Power.Items.Add("1x/ Day")
                comboSaveInterval_Power.Items.Add("1x/ Week")
                comboSaveInterval_Power.Items.Add("1x/ Month")

            Case "1x/ Day"
                comboSaveInterval_Power.Items.Clear()
                comboSaveInterval_Power.Items.Add("1x/ Day")
                comboSaveInterval_Power.Items.Add("1x/ Week")
                comboSaveInterval_Power.Items.Add("1x/ Month")

            Case "1x/ Week"
                comboSaveInterval_Power.Items.Clear()
                comboSaveInterval_Power.Items.Add("1x/ Week")
                comboSaveInterval_Power.Items.Add("1x/ Month")

            Case "1x/ Month"
                comboSaveInterval_Power.Items.Clear()
                comboSaveInterval_Power.Items.Add("1x/ Month")

            ' Any text that matches no case, such as an empty selection, gets the full list. The
            ' sub-hour entries are added only in diagnostic mode, so outside it the list starts at
            ' "1x/ Hour".
            Case Else
                comboSaveInterval_Power.Items.Clear()
                If UI.isDiagnosticMode Then
                    comboSaveInterval_Power.Items.Add("1x/ 6min")
                    comboSaveInterval_Power.Items.Add("1x/ 15min")
                    comboSaveInterval_Power.Items.Add("1x/ 30min")
                End If
                comboSaveInterval_Power.Items.Add("1x/ Hour")
                comboSaveInterval_Power.Items.Add("1x/ Day")
                comboSaveInterval_Power.Items.Add("1x/ Week")
                comboSaveInterval_Power.Items.Add("1x/ Month")
        End Select
        ' When the test-interval combo is hidden, its text is ignored and the list built by the
        ' Select is replaced with the same default list as the Case Else branch.
        If (Not comboTestInterval_Power.Visible) Then
            comboSaveInterval_Power.Items.Clear()
            If UI.isDiagnosticMode Then
                comboSaveInterval_Power.Items.Add("1x/ 6min")
                comboSaveInterval_Power.Items.Add("1x/ 15min")
                comboSaveInterval_Power.Items.Add("1x/ 30min")
            End If
            comboSaveInterval_Power.Items.Add("1x/ Hour")
            comboSaveInterval_Power.Items.Add("1x/ Day")
            comboSaveInterval_Power.Items.Add("1x/ Week")
            comboSaveInterval_Power.Items.Add("1x/ Month")
        End If
        ' Every branch adds at least "1x/ Month", so the list is never empty and index 0 is always
        ' valid. Index 0 is the shortest allowed interval, e.g. "1x/ 15min" after choosing "1x/
        ' 15min".
        comboSaveInterval_Power.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Uses the same interval mapping as the Power handler, applied to the Eccen combo pair. A
    ''' change to the interval strings or their order must be made in all three handlers, or the
    ''' lists will differ between test types.
    ''' </summary>
    Private Sub comboTestInterval_Eccen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboTestInterval_Eccen.SelectedIndexChanged
        Select Case comboTestInterval_Eccen.Text
            Case "1x/ 6min"
                comboSaveInterval_Eccen.Items.Clear()
                comboSaveInterval_Eccen.Items.Add("1x/ 6min")
                comboSaveInterval_Eccen.Items.Add("1x/ 15min")
                comboSaveInterval_Eccen.Items.Add("1x/ 30min")
                comboSaveInterval_Eccen.Items.Add("1x/ Hour")
                comboSaveInterval_Eccen.Items.Add("1x/ Day")
                comboSaveInterval_Eccen.Items.Add("1x/ Week")
                comboSaveInterval_Eccen.Items.Add("1x/ Month")

            Case "1x/ 15min"
                comboSaveInterval_Eccen.Items.Clear()
                comboSaveInterval_Eccen.Items.Add("1x/ 15min")
                comboSaveInterval_Eccen.Items.Add("1x/ 30min")
                comboSaveInterval_Eccen.Items.Add("1x/ Hour")
                comboSaveInterval_Eccen.Items.Add("1x/ Day")
                comboSaveInterval_Eccen.Items.Add("1x/ Week")
                comboSaveInterval_Eccen.Items.Add("1x/ Month")

            Case "1x/ 30min"
                comboSaveInterval_Eccen.Items.Clear()
                comboSaveInterval_Eccen.Items.Add("1x/ 30min")
                comboSaveInterval_Eccen.Items.Add("1x/ Hour")
                comboSaveInterval_Eccen.Items.Add("1x/ Day")
                comboSaveInterval_Eccen.Items.Add("1x/ Week")
                comboSaveInterval_Eccen.Items.Add("1x/ Month")

            Case "1x/ Hour"
                comboSaveInterval_Eccen.Items.Clear()
                comboSaveInterval_Eccen.Items.Add("1x/ Hour")
                comboSaveInterval_Eccen.Items.Add("1x/ Day")
                comboSaveInterval_Eccen.Items.Add("1x/ Week")
                comboSaveInterval_Eccen.Items.Add("1x/ Month")

            Case "1x/ Day"
                comboSaveInterval_Eccen.Items.Clear()
                comboSaveInterval_Eccen.Items.Add("1x/ Day")
                comboSaveInterval_Eccen.Items.Add("1x/ Week")
                comboSaveInterval_Eccen.Items.Add("1x/ Month")

            Case "1x/ Week"
                comboSaveInterval_Eccen.Items.Clear()
                comboSaveInterval_Eccen.Items.Add("1x/ Week")
                comboSaveInterval_Eccen.Items.Add("1x/ Month")

            Case "1x/ Month"
                comboSaveInterval_Eccen.Items.Clear()
                comboSaveInterval_Eccen.Items.Add("1x/ Month")

            ' Used for unmatched or empty text. The first three entries are present only in
            ' diagnostic mode.
            Case Else
                comboSaveInterval_Eccen.Items.Clear()
                If UI.isDiagnosticMode Then
                    comboSaveInterval_Eccen.Items.Add("1x/ 6min")
                    comboSaveInterval_Eccen.Items.Add("1x/ 15min")
                    comboSaveInterval_Eccen.Items.Add("1x/ 30min")
                End If
                comboSaveInterval_Eccen.Items.Add("1x/ Hour")
                comboSaveInterval_Eccen.Items.Add("1x/ Day")
                comboSaveInterval_Eccen.Items.Add("1x/ Week")
                comboSaveInterval_Eccen.Items.Add("1x/ Month")
        End Select
        ' A hidden test-interval combo overrides whatever the Select produced and restores the
        ' default list.
        If (Not comboTestInterval_Eccen.Visible) Then
            comboSaveInterval_Eccen.Items.Clear()
            If UI.isDiagnosticMode Then
                comboSaveInterval_Eccen.Items.Add("1x/ 6min")
                comboSaveInterval_Eccen.Items.Add("1x/ 15min")
                comboSaveInterval_Eccen.Items.Add("1x/ 30min")
            End If
            comboSaveInterval_Eccen.Items.Add("1x/ Hour")
            comboSaveInterval_Eccen.Items.Add("1x/ Day")
            comboSaveInterval_Eccen.Items.Add("1x/ Week")
            comboSaveInterval_Eccen.Items.Add("1x/ Month")
        End If
        ' Picks the shortest interval the rebuilt list allows, which is always present.
        comboSaveInterval_Eccen.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Uses the same mapping as the Power and Eccen handlers, for the RotorEval combo pair. For
    ''' example, "1x/ Week" leaves Week and Month, and Week is then selected.
    ''' </summary>
    Private Sub comboTestInterval_RotorEval_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboTestInterval_RotorEval.SelectedIndexChanged
        Select Case comboTestInterval_RotorEval.Text
            Case "1x/ 6min"
                comboSaveInterval_RotorEval.Items.Clear()
                comboSaveInterval_RotorEval.Items.Add("1x/ 6min")
                comboSaveInterval_RotorEval.Items.Add("1x/ 15min")
                comboSaveInterval_RotorEval.Items.Add("1x/ 30min")
                comboSaveInterval_RotorEval.Items.Add("1x/ Hour")
                comboSaveInterval_RotorEval.Items.Add("1x/ Day")
                comboSaveInterval_RotorEval.Items.Add("1x/ Week")
                comboSaveInterval_RotorEval.Items.Add("1x/ Month")

            Case "1x/ 15min"
                comboSaveInterval_RotorEval.Items.Clear()
                comboSaveInterval_RotorEval.Items.Add("1x/ 15min")
                comboSaveInterval_RotorEval.Items.Add("1x/ 30min")
                comboSaveInterval_RotorEval.Items.Add("1x/ Hour")
                comboSaveInterval_RotorEval.Items.Add("1x/ Day")
                comboSaveInterval_RotorEval.Items.Add("1x/ Week")
                comboSaveInterval_RotorEval.Items.Add("1x/ Month")

            Case "1x/ 30min"
                comboSaveInterval_RotorEval.Items.Clear()
                comboSaveInterval_RotorEval.Items.Add("1x/ 30min")
                comboSaveInterval_RotorEval.Items.Add("1x/ Hour")
                comboSaveInterval_RotorEval.Items.Add("1x/ Day")
                comboSaveInterval_RotorEval.Items.Add("1x/ Week")
                comboSaveInterval_RotorEval.Items.Add("1x/ Month")

            Case "1x/ Hour"
                comboSaveInterval_RotorEval.Items.Clear()
                comboSaveInterval_RotorEval.Items.Add("1x/ Hour")
                comboSaveInterval_RotorEval.Items.Add("1x/ Day")
                comboSaveInterval_RotorEval.Items.Add("1x/ Week")
                comboSaveInterval_RotorEval.Items.Add("1x/ Month")

            Case "1x/ Day"
                comboSaveInterval_RotorEval.Items.Clear()
                comboSaveInterval_RotorEval.Items.Add("1x/ Day")
                comboSaveInterval_RotorEval.Items.Add("1x/ Week")
                comboSaveInterval_RotorEval.Items.Add("1x/ Month")

            Case "1x/ Week"
                comboSaveInterval_RotorEval.Items.Clear()
                comboSaveInterval_RotorEval.Items.Add("1x/ Week")
                comboSaveInterval_RotorEval.Items.Add("1x/ Month")

            Case "1x/ Month"
                comboSaveInterval_RotorEval.Items.Clear()
                comboSaveInterval_RotorEval.Items.Add("1x/ Month")

            ' Used for unmatched or empty text. The sub-hour entries appear only in diagnostic
            ' mode.
            Case Else
                comboSaveInterval_RotorEval.Items.Clear()
                If UI.isDiagnosticMode Then
                    comboSaveInterval_RotorEval.Items.Add("1x/ 6min")
                    comboSaveInterval_RotorEval.Items.Add("1x/ 15min")
                    comboSaveInterval_RotorEval.Items.Add("1x/ 30min")
                End If
                comboSaveInterval_RotorEval.Items.Add("1x/ Hour")
                comboSaveInterval_RotorEval.Items.Add("1x/ Day")
                comboSaveInterval_RotorEval.Items.Add("1x/ Week")
                comboSaveInterval_RotorEval.Items.Add("1x/ Month")
        End Select
        ' As in the other handlers, hiding the test-interval combo forces the default list
        ' regardless of its text.
        If (Not comboTestInterval_RotorEval.Visible) Then
            comboSaveInterval_RotorEval.Items.Clear()
            If UI.isDiagnosticMode Then
                comboSaveInterval_RotorEval.Items.Add("1x/ 6min")
                comboSaveInterval_RotorEval.Items.Add("1x/ 15min")
                comboSaveInterval_RotorEval.Items.Add("1x/ 30min")
            End If
            comboSaveInterval_RotorEval.Items.Add("1x/ Hour")
            comboSaveInterval_RotorEval.Items.Add("1x/ Day")
            comboSaveInterval_RotorEval.Items.Add("1x/ Week")
            comboSaveInterval_RotorEval.Items.Add("1x/ Month")
        End If
        ' Safe to index because at least one entry was always added above.
        comboSaveInterval_RotorEval.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Sets the Enabled state of every per-test control group (Power, Eccen, RotorEval, Demod), the
    ''' shared buttons and combos, and btnSave, all to the same value.
    ''' </summary>
    Private Sub enableInterfaces(enable_interface As Boolean)
        testMode_power.Enabled = enable_interface
        datePickStart_Power.Enabled = enable_interface
        datePickEnd_Power.Enabled = enable_interface
        btnClearDate_power.Enabled = enable_interface
        comboTestInterval_Power.Enabled = enable_interface
        comboSaveInterval_Power.Enabled = enable_interface
        comboAlert_power.Enabled = enable_interface

        testMode_Eccen.Enabled = enable_interface
        datePickStart_Eccen.Enabled = enable_interface
        datePickEnd_Eccen.Enabled = enable_interface
        btnClearDate_Eccen.Enabled = enable_interface
        comboTestInterval_Eccen.Enabled = enable_interface
        comboSaveInterval_Eccen.Enabled = enable_interface
        comboAlert_Eccen.Enabled = enable_interface

        testMode_RotorEval.Enabled = enable_interface
        datePickStart_RotorEval.Enabled = enable_interface
        datePickEnd_RotorEval.Enabled = enable_interface
        btnClearDate_RotorEval.Enabled = enable_interface
        comboTestInterval_RotorEval.Enabled = enable_interface
        comboSaveInterval_RotorEval.Enabled = enable_interface
        comboAlert_RotorEval.Enabled = enable_interface

        testMode_Demod.Enabled = enable_interface
        datePickStart_Demod.Enabled = enable_interface
        datePickEnd_Demod.Enabled = enable_interface
        btnClearDate_Demod.Enabled = enable_interface
        comboTestInterval_Demod.Enabled = enable_interface
        comboSaveInterval_Demod.Enabled = enable_interface
        comboAlert_Demod.Enabled = enable_interface

        Button4.Enabled = enable_interface
        ComboBox11.Enabled = enable_interface
        CheckBox1.Enabled = enable_interface
        Button1.Enabled = enable_interface
        btnSave.Enabled = enable_interface
        ' In trio mode, setAutoPreTriggerCB is left untouched, so it keeps whatever Enabled state
        ' it had before this call.
        If _eamModeTrioMode = False Then
            setAutoPreTriggerCB.Enabled = enable_interface
        End If
    End Sub
    ''' <summary>
    ''' Builds one "testTypeID,sectionID" string for each test whose mode combo counts as scheduled,
    ''' in the order Power, Eccen, RotorEval, Demod. All entries share _testSectionID. For example,
    ''' if only Power and Demod are scheduled, the result has two entries. The result is empty when
    ''' nothing is scheduled.
    ''' </summary>
    Private Function getTestTypeAndSectionList() As List(Of String)
        Dim test_type_and_section As New List(Of String)
        If isTestTypeSetForActualSchedule(testMode_power) Then
            ' The comma joins the two IDs, and doesTheSCMSetupMeetScheduleTest splits them on it
            ' again. An ID containing a comma would therefore shift the pieces.
            test_type_and_section.Add(_powerTestTypeID & "," & _testSectionID)
        End If
        If isTestTypeSetForActualSchedule(testMode_Eccen) Then
            test_type_and_section.Add(_eccenTestTypeID & "," & _testSectionID)
        End If
        If isTestTypeSetForActualSchedule(testMode_RotorEval) Then
            test_type_and_section.Add(_rotorEvalTestTypeID & "," & _testSectionID)
        End If
        If isTestTypeSetForActualSchedule(testMode_Demod) Then
            test_type_and_section.Add(_demodTestTypeID & "," & _testSectionID)
        End If
        Return test_type_and_section
    End Function
    ''' <summary>
    ''' A test-mode combo counts as scheduled when its text is anything other than "Not Scheduled"
    ''' or empty.
    ''' </summary>
    Private Function isTestTypeSetForActualSchedule(test_mode_combobox As ComboBox) As Boolean
        If test_mode_combobox.Text <> "Not Scheduled" AndAlso test_mode_combobox.Text <> "" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns False only when some scheduled test type has no valid application type among the
    ''' allowed channel items. It returns True when no channel items are available or no test types
    ''' are listed. An exception anywhere is caught, and the value of is_valid at that moment is
    ''' returned.
    ''' </summary>
    Private Function doesTheSCMSetupMeetScheduleTest() As Boolean
        Dim is_valid = True
        Try
            ' Loads the channel items once, using the channel_uuid from the first row of the
            ' segment connection data. Single quotes are doubled before the value goes into the
            ' where clause. Later calls reuse the cached dataset.
            If _channelItemsDS Is Nothing Then
                _channelItemsDS = _refs.Pdo.getTableDataList("channel_items", , "where channel_uuid='" & _segmentConnInfoDS.Tables(0).Rows(0)("channel_uuid").ToString.Replace("'", "''") & "'")
            End If
            ' If the load still gave Nothing, the check is skipped and True is returned.
            If Not _channelItemsDS Is Nothing Then
                'DataSet for Application Type
                Dim reference_application_types_ds As New DataSet
                ' This reference dataset is passed to every hasValidApplicationType call below.
                reference_application_types_ds = _refs.Pdo.getChannelTestSetupDatasetBySegment(_segmentUUID)
                'Channel Items with Only Valid SCM Application Types
                Dim validChannelItems As DataTable = Nothing
                Dim channelItemTable As DataTable = _channelItemsDS.Tables("channel_items")
                ' Clone copies only the table's schema, so validChannelItems starts empty and
                ' receives just the rows that pass the slot filter.
                validChannelItems = channelItemTable.Clone
                'Check if General tab of segment has Collection to Trigger
                Dim checkForSlot = False
                ' By default slots 1 to 4 are all allowed. This matters only when checkForSlot is
                ' True.
                Dim allowed_collection_to_trigger As HashSet(Of Integer) = New HashSet(Of Integer)({1, 2, 3, 4})
                If Not _segmentConnInfoDS Is Nothing AndAlso _segmentConnInfoDS.Tables.Count > 0 AndAlso _segmentConnInfoDS.Tables(0).Rows.Count > 0 Then
                    Dim dr As DataRow = _segmentConnInfoDS.Tables(0).Rows(0)
                    Dim multi_mode As Integer = 0
                    Dim collection_to_trigger As Integer = 0
                    If Not IsDBNull(dr("multi_mode")) Then
                        Integer.TryParse(dr("multi_mode").ToString, multi_mode)
                    End If
                    ' Slot filtering applies only when multi_mode is 3. A null or unparsable
                    ' multi_mode stays 0 and skips it.
                    If (multi_mode = 3) Then
                        checkForSlot = True
                        If (Not IsDBNull(dr("channel_on_seg_asset_assignment"))) Then
                            Integer.TryParse(dr("channel_on_seg_asset_assignment").ToString, collection_to_trigger)
                        End If
                        'Set up allowed slots depending on the Collection mode selected
                        allowed_collection_to_trigger.Clear()
                        allowed_collection_to_trigger.Add(1) 'slot1
                        Select Case collection_to_trigger
                            Case 1
                                allowed_collection_to_trigger.Add(2) 'slot2
                            Case 2
                                allowed_collection_to_trigger.Add(3) 'slot3
                            Case 3
                                allowed_collection_to_trigger.Add(4) 'slot4
                            ' Any other value, including 0 from a null or unparsable field, allows
                            ' all four slots and turns filtering off.
                            Case Else 'All slot
                                allowed_collection_to_trigger = New HashSet(Of Integer)(New Integer() {1, 2, 3, 4}) 'Allow all slot
                                checkForSlot = False
                        End Select
                    End If
                End If
                'Check if slot exists
                Dim hasValidSlot = channelItemTable.Columns.Contains("slot")
                ' When filtering is on and the table has a slot column, rows with a null or
                ' non-integer slot are dropped. Otherwise every row is copied.
                For Each dr As DataRow In channelItemTable.Rows
                    If checkForSlot AndAlso hasValidSlot Then
                        If Not IsDBNull(dr("slot")) Then
                            Dim slot_num As Integer
                            If Integer.TryParse(dr("slot").ToString, slot_num) Then
                                If allowed_collection_to_trigger.Contains(slot_num) Then
                                    validChannelItems.ImportRow(dr)
                                End If
                            End If
                        End If
                    Else
                        validChannelItems.ImportRow(dr)
                    End If

                Next
                ' For an existing schedule, the stored schedule XML is loaded once into
                ' _existingSchedDS and then read from its first row's data_value. It is passed to
                ' updateScheduleDataSetBasedOnSelectedInterfaces before the check.
                If _schedExists Then
                    If _existingSchedDS Is Nothing Then
                        _existingSchedDS = _pdl.getEAMScheduleOnSegmentWithDataValue("", _segmentUUID)
                    End If
                    Dim eamSchedDS As New DataSet
                    eamSchedDS.ReadXml(New StringReader(_existingSchedDS.Tables(0).Rows(0)("data_value").ToString))
                    updateScheduleDataSetBasedOnSelectedInterfaces(eamSchedDS)
                    ' Each row of the "config" table supplies a test_type_id and a
                    ' belmemex_as_sect_id, which are checked against the filtered channel items.
                    For Each dr As DataRow In eamSchedDS.Tables("config").Rows
                        Dim test_type_valid_for_app_type As DataTable = General.hasValidApplicationType(dr("test_type_id"), dr("belmemex_as_sect_id"), validChannelItems, reference_application_types_ds)
                        ' The loop stops at the first test type with no matching row, leaving
                        ' False. A passing row resets is_valid to True, so the result is True only
                        ' if every row passes or the table has no rows.
                        If (test_type_valid_for_app_type.Rows.Count = 0) Then
                            is_valid = False
                            Exit For
                        End If
                        is_valid = True
                    Next
                Else
                    ' With no existing schedule, the test types come from the current form
                    ' selections instead. An empty list leaves is_valid at its initial True.
                    Dim list_of_test_type_and_section = getTestTypeAndSectionList()
                    For Each test_type_and_section In list_of_test_type_and_section
                        ' pieces(0) is the test type ID and pieces(1) is the section ID, in the
                        ' order getTestTypeAndSectionList wrote them.
                        Dim pieces As String() = test_type_and_section.Split(",")
                        Dim test_type_valid_for_app_type As DataTable = General.hasValidApplicationType(pieces(0), pieces(1), validChannelItems, reference_application_types_ds)
                        ' As in the existing-schedule branch, the first unsupported test type ends
                        ' the loop with False.
                        If (test_type_valid_for_app_type.Rows.Count = 0) Then
                            is_valid = False
                            Exit For
                        End If
                        is_valid = True
                    Next
                End If
            Else
                is_valid = True
            End If
        Catch ex As Exception

        End Try
        ' Returns the value of is_valid, which is also what is returned after an exception was
        ' caught.
        Return is_valid
    End Function

#End Region
End Class
