' Lays out a test history in FarPoint spread grids, one column per test event and one row per
' field. A label step writes the row labels and row tags first: fixed rows 0 to 6 for date, time,
' location, user, serial, MTAP ID and baseline, then number rows, an optional blank separator,
' scalar rows and, for test type 15, five-row demod groups. That step advances a shared row
' counter, and a sizing step then sets the sheet to that many rows. For each entry, a fill method
' writes the fixed rows and then passes a running row index to the number, scalar and demod
' writers, which find their rows through the tags the label step set. The interactive fills also
' gather distinct trimmed location names into a combobox and into right_tab_attribs. The report
' fill keeps at most four entries around the latest baseline.
Imports belmemex.util
Imports ProcessLayerDef
Imports AssetManager.belmemex.assetmanager

''' <summary>
''' Keeps no per-fill state besides its cell types and the baseline flag. The spread, event package
''' and combobox are passed to each public method, so one instance can fill several grids in turn.
''' </summary>
Public Class HistorySpreadGenerationObj

    Private _util As New Util
    ''' <summary>
    ''' Holds the platform objects behind _pdo and _ui. Those properties read through it on every
    ''' access, so the object given to the constructor must already hold them when a fill method
    ''' runs.
    ''' </summary>
    Private refs As ReferenceObjects
    ''' <summary>
    ''' Late-bound. Only its TimeZone is read here, to turn gmt_event into a display time when an
    ''' entry's display_gmt_event is blank.
    ''' </summary>
    Private ReadOnly Property _pdo As Object
        Get
            Return refs.Pdo
        End Get
    End Property
    ''' <summary>
    ''' Late-bound. Supplies the date-time display format, the temperature display preference, and
    ''' the active selection whose test type ids gate the EAC fill.
    ''' </summary>
    Private ReadOnly Property _ui As Object
        Get
            Return refs.UI
        End Get
    End Property
    Private ReadOnly Property _aa As Object
        Get
            Return refs.GetComponentRef("Alert Alarm")
        End Get
    End Property

    ''' <summary>
    ''' addScalarDataToTheChart replaces this with a new instance before every numeric scalar cell,
    ''' so the instance created here is not put into any cell.
    ''' </summary>
    Private _num As New FarPoint.Win.Spread.CellType.NumberCellType
    ''' <summary>
    ''' One shared text cell type, set on every scalar cell whose lc_status is 0, 1, 2, 3 or 5.
    ''' </summary>
    Private _txt As New FarPoint.Win.Spread.CellType.TextCellType
    ''' <summary>
    ''' Starts True and is not changed anywhere in this class, so both addTestLocToComboBox
    ''' overloads reset the combobox selection to index 0 whenever update_test_loc is true.
    ''' </summary>
    Private _isBaselineCalculated As Boolean = True
    ''' <summary>
    ''' Only stores the reference object; nothing is read from it until a fill method runs.
    ''' </summary>
    Public Sub New(ByVal references_objects As ReferenceObjects)
        refs = references_objects
    End Sub
    ''' <summary>
    ''' Fills sheet 0 with one column per entry of testEventEntries, then rebuilds the location
    ''' combobox when update_test_loc is true, and always sets the location list in
    ''' right_tab_attribs. Labels must come before sizing: addSpreadLabels moves def_row past the
    ''' last label row, and addSpreadSheets sets RowCount to that value. Any exception ends the
    ''' method in the outer Catch, and every later step is left undone, including showing and
    ''' docking the spread.
    ''' </summary>
    Public Sub addDataToWorkBook(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef test_history_event_package As TestHistory.TestHistoryEventPackage,
                                 ByVal right_tab_attribs As belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean, ByRef combobox_test_location As ComboBox, Optional ByVal non_eac As Boolean = True)
        ' Row 7 is the first row after the seven fixed rows 0 to 6. Example: three number fields
        ' and two scalar fields give number rows 7 to 9, separator 10 and scalar rows 11 and 12,
        ' leaving def_row at 13, which becomes RowCount.
        Dim def_row As Integer = 7
        Try
            addSpreadLabels(fp_spread, test_history_event_package, right_tab_attribs, def_row, non_eac)
            ' Sets ColumnCount to the entry count, so the column for entry n exists before the
            ' loop writes into it.
            addSpreadSheets(fp_spread, test_history_event_package, def_row, right_tab_attribs)
            Dim prevSelection As String = combobox_test_location.SelectedItem 'preserve this value for later use.

            ' The combobox is emptied only when it is about to be rebuilt; otherwise its items and
            ' text stay as they were.
            If update_test_loc Then
                combobox_test_location.Items.Clear()
                combobox_test_location.Text = ""
            End If
            If right_tab_attribs.test_type_id = _ui.activeSelection.testHistory.test_type_id Then
            End If
            ' Layout stays suspended for the whole column loop and is resumed before the combobox
            ' is changed.
            fp_spread.SuspendLayout()
            Dim spreadColCounter As Integer = 1
            Dim spread_for_parallel As FarPoint.Win.Spread.FpSpread = fp_spread
            Dim combobox_of_test_locations = combobox_test_location
            ' Distinct trimmed location names in first-seen order. The loop only collects them;
            ' they go into the combobox in one call after ResumeLayout.
            Dim test_loc_name_list = New List(Of String)
            ' The three-argument body gets each entry's position in testEventEntries as
            ' currentSpreadCol, so column n always holds entry n. One entry is filled at a time, on
            ' the calling thread, because the spread, the window and DoEvents belong to that thread.
            If Threading.Tasks.Parallel.ForEach(test_history_event_package.testEventEntries, New Threading.Tasks.ParallelOptions With {.MaxDegreeOfParallelism = 1},
                                                    Sub(currentTestHistoryEventItem, state, currentSpreadCol)
                                                        ' Rows 0 to 6 receive date, time, location, user,
                                                        ' serial, MTAP ID and baseline, in the same order as
                                                        ' the labels addSpreadLabels wrote.
                                                        Dim rowIndex As Integer = 0 'row 0 is the date row
                                                        ' The name list is read and changed under this
                                                        ' lock. Names enter it in entry order.
                                                        SyncLock test_loc_name_list
                                                            If Not test_loc_name_list.Contains(currentTestHistoryEventItem.testEventDataVal.test_loc_name.Trim) Then
                                                                test_loc_name_list.Add(currentTestHistoryEventItem.testEventDataVal.test_loc_name.Trim)
                                                            End If
                                                        End SyncLock
                                                        ' The display time is computed once and stored back
                                                        ' on the entry, so later fills of the same package
                                                        ' reuse it instead of converting gmt_event again.
                                                        If String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.display_gmt_event) Then currentTestHistoryEventItem.testEventDataVal.display_gmt_event = General.getDisplayTimeViaTZ(currentTestHistoryEventItem.testEventDataVal.gmt_event, _pdo.TimeZone)

                                                        ' Splits the stored display time, using the UI's
                                                        ' date-time format, into a date string for row 0
                                                        ' (element 0) and a time string for row 1 (element
                                                        ' 1).
                                                        Dim timeSplitArray As String() = BelmemexTimeZoneInformation.FormatDisplayDateTimeSplit(CType(currentTestHistoryEventItem.testEventDataVal.display_gmt_event, DateTime), _ui.DateTimeFormat)
                                                        Dim displayDateString As String = timeSplitArray(0)
                                                        Dim displayTimeString As String = timeSplitArray(1)
                                                        ' Each data column gets width 100 and centered text.
                                                        spread_for_parallel.Sheets(0).Cells(rowIndex, currentSpreadCol).Column.Width = 100
                                                        spread_for_parallel.Sheets(0).Cells(rowIndex, currentSpreadCol).Column.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                                                        fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, displayDateString)
                                                        ' The date cell's Tag keeps the raw gmt_event for
                                                        ' this column, separate from the formatted text
                                                        ' shown.
                                                        spread_for_parallel.Sheets(0).Cells(rowIndex, currentSpreadCol).Tag = currentTestHistoryEventItem.testEventDataVal.gmt_event
                                                        If Not spread_for_parallel.Sheets(0).Cells(rowIndex, currentSpreadCol).Tag = currentTestHistoryEventItem.testEventDataVal.gmt_event Then
                                                            spread_for_parallel.Sheets(0).Cells(rowIndex, currentSpreadCol).Tag = currentTestHistoryEventItem.testEventDataVal.gmt_event
                                                        End If
                                                        rowIndex += 1
                                                        fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, displayTimeString)
                                                        rowIndex += 1
                                                        ' Row 2 shows the location name untrimmed, while the
                                                        ' name list above uses the trimmed form.
                                                        spread_for_parallel.Sheets(0).Cells(rowIndex, currentSpreadCol).Text = currentTestHistoryEventItem.testEventDataVal.test_loc_name
                                                        rowIndex += 1
                                                        ' A blank logon is written as a single space, so row
                                                        ' 3 always gets a non-empty value.
                                                        If String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.logon) Then
                                                            fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, " ")

                                                        Else
                                                            fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, currentTestHistoryEventItem.testEventDataVal.logon)
                                                        End If
                                                        rowIndex += 1
                                                        ' Row 4 is cleared before the serial number goes in,
                                                        ' so a blank serial leaves an empty cell rather than
                                                        ' whatever text the cell held.
                                                        fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, "")
                                                        If Not String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.serial_number) Then fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, currentTestHistoryEventItem.testEventDataVal.serial_number)
                                                        rowIndex += 1
                                                        ' Row 5, the MTAP ID, follows the same
                                                        ' clear-then-fill rule as the serial row.
                                                        fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, "")
                                                        If Not String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.mtap_id) Then fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, currentTestHistoryEventItem.testEventDataVal.mtap_id)
                                                        rowIndex += 1
                                                        ' Row 6 shows "Baseline" in blue only for baseline
                                                        ' entries and is empty for all others.
                                                        fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, "")
                                                        If currentTestHistoryEventItem.testEventDataVal.baseline Then
                                                            fillFPSpreadWithValue(spread_for_parallel, rowIndex, currentSpreadCol, "Baseline")
                                                            spread_for_parallel.Sheets(0).Cells(rowIndex, currentSpreadCol).ForeColor = Color.Blue
                                                        End If
                                                        rowIndex += 1
                                                        ' addNumDataToTheChart takes rowIndex by reference.
                                                        ' It returns it on the first row at or after its
                                                        ' last value whose label trims to empty, normally
                                                        ' the separator row. The increment below then
                                                        ' reaches the first scalar row. Example: number rows
                                                        ' 7 to 9 and separator 10 give 10, then 11.
                                                        addNumDataToTheChart(spread_for_parallel, currentTestHistoryEventItem, currentSpreadCol, rowIndex)
                                                        rowIndex += 1 'to distinguish the num data from scalar data
                                                        ' addScalarDataToTheChart returns rowIndex on the
                                                        ' first row whose tag has no belmemex_mloc_id. For
                                                        ' test type 15 that is the blank row of the first
                                                        ' demod group, and the increment below moves onto
                                                        ' that group's name row.
                                                        addScalarDataToTheChart(spread_for_parallel, currentTestHistoryEventItem, currentSpreadCol, rowIndex)
                                                        If right_tab_attribs.test_type_id = 15 Then 'Only do this when it's an MTAP test.
                                                            rowIndex += 1 'to distinguish the num data from demod data
                                                            addDemodDataToTheChart(spread_for_parallel, currentTestHistoryEventItem.testDemodData, currentSpreadCol, rowIndex)
                                                        End If
                                                        System.Threading.Interlocked.Increment(spreadColCounter)
                                                        System.Windows.Forms.Application.DoEvents()
                                                    End Sub).IsCompleted Then
            End If

            fp_spread.ResumeLayout()
            ' With update_test_loc false, the overload adds nothing and leaves the selection
            ' alone.
            addTestLocToComboBox(combobox_of_test_locations, update_test_loc, test_loc_name_list)
            ' "All Tests" is appended after the distinct names and selected, so its index equals
            ' the number of names. Example: locations "A ", "B" and "A" give items A, B, All Tests
            ' and SelectedIndex 2.
            If combobox_test_location.Items.Count > 0 And update_test_loc Then
                Dim string_all_test As String = MultiLang.Translate("All Tests")
                combobox_test_location.Items.Add(string_all_test)
                combobox_test_location.SelectedIndex = combobox_test_location.Items.IndexOf(string_all_test)
            End If

            ' right_tab_attribs receives a copy of the combobox items and its selected index. With
            ' no items the array is set to Nothing, and the copy loop runs zero times, so the
            ' Nothing array is never indexed.
            If update_test_loc Then
                If combobox_test_location.Items.Count > 0 Then
                    right_tab_attribs.test_loc_names = New String(combobox_test_location.Items.Count - 1) {}
                    combobox_test_location.Visible = True
                Else
                    right_tab_attribs.test_loc_names = Nothing
                    combobox_test_location.Visible = False
                End If
                right_tab_attribs.testLocSelectedIndex = combobox_test_location.SelectedIndex
                For i As Integer = 0 To combobox_test_location.Items.Count - 1
                    right_tab_attribs.test_loc_names(i) = combobox_test_location.Items(i)
                Next
            Else
                ' When there is no combobox to rebuild, a temporary ComboBox that is never shown
                ' removes duplicate trimmed names in entry order and appends "All Tests". This
                ' gives right_tab_attribs the same list and selected index the combobox path
                ' builds. With no entries the list is Nothing and testLocSelectedIndex keeps its
                ' earlier value.
                If test_history_event_package.testEventEntries.Count > 0 Then
                    Dim tmpCmbBox As New ComboBox
                    tmpCmbBox.Items.Clear()
                    tmpCmbBox.Text = ""
                    For j As Integer = 0 To test_history_event_package.testEventEntries.Count - 1 'The Test History should be sorted acsending order by date (not super important since they are not displayed to user)(should still do it)
                        If Not tmpCmbBox.Items.Contains(test_history_event_package.testEventEntries(j).testEventDataVal.test_loc_name.Trim) Then
                            tmpCmbBox.Items.Add(test_history_event_package.testEventEntries(j).testEventDataVal.test_loc_name.Trim)
                        End If
                    Next
                    tmpCmbBox.Items.Add(MultiLang.Translate("All Tests"))
                    right_tab_attribs.test_loc_names = New String(tmpCmbBox.Items.Count - 1) {}
                    For i As Integer = 0 To tmpCmbBox.Items.Count - 1
                        right_tab_attribs.test_loc_names(i) = tmpCmbBox.Items(i)
                    Next
                    ' "All Tests" is always the last item, so the stored selected index is one
                    ' past the last distinct name.
                    tmpCmbBox.SelectedIndex = tmpCmbBox.Items.IndexOf(MultiLang.Translate("All Tests"))
                    right_tab_attribs.testLocSelectedIndex = tmpCmbBox.Items.IndexOf(MultiLang.Translate("All Tests"))
                Else
                    right_tab_attribs.test_loc_names = Nothing
                End If
            End If

            ' The spread is shown and docked only after every step above has completed.
            fp_spread.Visible = True
            fp_spread.Dock = DockStyle.Fill

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes text into one cell of sheet 0. Exceptions are discarded here, so one failing cell
    ''' does not stop the rest of the column from being written.
    ''' </summary>
    Private Sub fillFPSpreadWithValue(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByVal row_index As Integer, ByVal column_index As Integer, ByVal value_to_insert As String)
        Try
            fp_spread.Sheets(0).Cells(row_index, column_index).Text = value_to_insert
            If Not fp_spread.Sheets(0).Cells(row_index, column_index).Text = value_to_insert Then fp_spread.Sheets(0).Cells(row_index, column_index).Text = value_to_insert

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same layout as addDataToWorkBook, but each entry's location name reaches the combobox as
    ''' that entry is filled.
    ''' </summary>
    Public Sub addDataToWorkBook_non_parallel(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef test_history_event_package As TestHistory.TestHistoryEventPackage,
                                 ByVal right_tab_attribs As belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean, ByRef combobox_test_location As ComboBox, Optional ByVal non_eac As Boolean = True)
        Dim def_row As Integer = 7
        ' Each entry takes the next column. The row counter returns to 0, the date row, after each
        ' column is finished.
        Dim currentSpreadCol As Integer = 0
        Dim currentSpreadRow As Integer = 0
        Try
            addSpreadLabels(fp_spread, test_history_event_package, right_tab_attribs, def_row, non_eac)
            addSpreadSheets(fp_spread, test_history_event_package, def_row, right_tab_attribs)
            Dim prevSelection As String = combobox_test_location.SelectedItem 'preserve this value for later use.

            If update_test_loc Then
                combobox_test_location.Items.Clear()
                combobox_test_location.Text = ""
            End If
            If right_tab_attribs.test_type_id = _ui.activeSelection.testHistory.test_type_id Then
            End If

            ' Entries are written in list order on the calling thread, without suspending layout.
            For Each currentTestHistoryEventItem In test_history_event_package.testEventEntries
                addTestLocToComboBox(combobox_test_location, update_test_loc, currentTestHistoryEventItem.testEventDataVal.test_loc_name.Trim)
                If String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.display_gmt_event) Then currentTestHistoryEventItem.testEventDataVal.display_gmt_event = General.getDisplayTimeViaTZ(currentTestHistoryEventItem.testEventDataVal.gmt_event, _pdo.TimeZone)

                Dim timeSplitArray As String() = BelmemexTimeZoneInformation.FormatDisplayDateTimeSplit(CType(currentTestHistoryEventItem.testEventDataVal.display_gmt_event, DateTime), _ui.DateTimeFormat)
                Dim displayDateString As String = timeSplitArray(0)
                Dim displayTimeString As String = timeSplitArray(1)
                fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Column.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Column.Width = 100
                fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = displayDateString
                fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Tag = currentTestHistoryEventItem.testEventDataVal.gmt_event

                currentSpreadRow += 1
                fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = displayTimeString
                currentSpreadRow += 1
                fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = currentTestHistoryEventItem.testEventDataVal.test_loc_name
                currentSpreadRow += 1
                If String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.logon) Then
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = " "
                Else
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = currentTestHistoryEventItem.testEventDataVal.logon

                End If
                currentSpreadRow += 1
                fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = ""
                If Not String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.serial_number) Then fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = currentTestHistoryEventItem.testEventDataVal.serial_number
                currentSpreadRow += 1
                ' Row 5 is cleared by fixed index. At this point currentSpreadRow is also 5, so
                ' this clears the cell the MTAP ID then goes into.
                fp_spread.Sheets(0).Cells(5, currentSpreadCol).Text = ""
                If Not String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.mtap_id) Then fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = currentTestHistoryEventItem.testEventDataVal.mtap_id
                currentSpreadRow += 1
                fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = ""
                If currentTestHistoryEventItem.testEventDataVal.baseline Then
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = "Baseline"
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).ForeColor = Color.Blue
                End If
                currentSpreadRow += 1
                ' currentSpreadRow is passed by reference and comes back on the separator row
                ' after the number values, ready for the step onto the scalar rows.
                addNumDataToTheChart(fp_spread, currentTestHistoryEventItem, currentSpreadCol, currentSpreadRow)
                currentSpreadRow += 1 'to distinguish the num data from scalar data
                addScalarDataToTheChart(fp_spread, currentTestHistoryEventItem, currentSpreadCol, currentSpreadRow)
                If right_tab_attribs.test_type_id = 15 Then 'Only do this when it's an MTAP test.
                    currentSpreadRow += 1 'to distinguish the num data from demod data
                    addDemodDataToTheChart(fp_spread, currentTestHistoryEventItem.testDemodData, currentSpreadCol, currentSpreadRow)
                    ' The spread is repainted after each column of a test type 15 history, once
                    ' its demod rows are written.
                    fp_spread.Refresh()
                End If
                currentSpreadCol += 1
                currentSpreadRow = 0
            Next

            ' From here on, the combobox and right_tab_attribs are built exactly as in
            ' addDataToWorkBook, from the names added per entry in the loop.
            If combobox_test_location.Items.Count > 0 And update_test_loc Then
                Dim string_all_test As String = MultiLang.Translate("All Tests")
                combobox_test_location.Items.Add(string_all_test)
                combobox_test_location.SelectedIndex = combobox_test_location.Items.IndexOf(string_all_test)
            End If

            If update_test_loc Then
                If combobox_test_location.Items.Count > 0 Then
                    right_tab_attribs.test_loc_names = New String(combobox_test_location.Items.Count - 1) {}
                    combobox_test_location.Visible = True
                Else
                    right_tab_attribs.test_loc_names = Nothing
                    combobox_test_location.Visible = False
                End If
                right_tab_attribs.testLocSelectedIndex = combobox_test_location.SelectedIndex
                For i As Integer = 0 To combobox_test_location.Items.Count - 1
                    right_tab_attribs.test_loc_names(i) = combobox_test_location.Items(i)
                Next
            Else
                If test_history_event_package.testEventEntries.Count > 0 Then
                    Dim tmpCmbBox As New ComboBox
                    tmpCmbBox.Items.Clear()
                    tmpCmbBox.Text = ""
                    For j As Integer = 0 To test_history_event_package.testEventEntries.Count - 1 'The Test History should be sorted acsending order by date (not super important since they are not displayed to user)(should still do it)
                        If Not tmpCmbBox.Items.Contains(test_history_event_package.testEventEntries(j).testEventDataVal.test_loc_name.Trim) Then
                            tmpCmbBox.Items.Add(test_history_event_package.testEventEntries(j).testEventDataVal.test_loc_name.Trim)
                        End If
                    Next
                    tmpCmbBox.Items.Add(MultiLang.Translate("All Tests"))
                    right_tab_attribs.test_loc_names = New String(tmpCmbBox.Items.Count - 1) {}
                    For i As Integer = 0 To tmpCmbBox.Items.Count - 1
                        right_tab_attribs.test_loc_names(i) = tmpCmbBox.Items(i)
                    Next
                    tmpCmbBox.SelectedIndex = tmpCmbBox.Items.IndexOf(MultiLang.Translate("All Tests"))
                    right_tab_attribs.testLocSelectedIndex = tmpCmbBox.Items.IndexOf(MultiLang.Translate("All Tests"))
                Else
                    right_tab_attribs.test_loc_names = Nothing
                End If
            End If

            fp_spread.Visible = True
            fp_spread.Dock = DockStyle.Fill

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grid only when right_tab_attribs.test_type_id equals the test type of the active
    ''' selection's test. Otherwise addSpreadSheetsEAC leaves zero columns and only the labels
    ''' appear. While filling, it maps each entry's gmt_event to its test_event_uuid and stores that
    ''' map on the active selection's test history. right_tab_attribs is taken by reference here,
    ''' unlike the other fills.
    ''' </summary>
    Public Sub addDataToWorkBookForEAC(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef test_history_event_package As TestHistory.TestHistoryEventPackage,
                                   ByRef right_tab_attribs As belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean)

        Dim def_row As Integer = 7
        Dim currentSpreadCol As Integer = 0
        Dim currentSpreadRow As Integer = 0
        Try
            ' False selects the non_eac=False label for the serial row.
            addSpreadLabels(fp_spread, test_history_event_package, right_tab_attribs, def_row, False)
            addSpreadSheetsEAC(fp_spread, test_history_event_package, def_row, right_tab_attribs)
            If right_tab_attribs.test_type_id = _ui.activeSelection.test.test_type_id Then 'This is an alarm band test so get the locations info.

                ' Keyed by gmt_event. Dictionary.Add throws on a repeated key, which ends the
                ' method in the outer Catch before the map is stored or the spread is shown.
                Dim alarm_band_location_list As New Dictionary(Of String, String)
                For Each currentTestHistoryEventItem In test_history_event_package.testEventEntries
                    If String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.display_gmt_event) Then currentTestHistoryEventItem.testEventDataVal.display_gmt_event = General.getDisplayTimeViaTZ(currentTestHistoryEventItem.testEventDataVal.gmt_event, _pdo.TimeZone)
                    Dim timeSplitArray As String() = BelmemexTimeZoneInformation.FormatDisplayDateTimeSplit(CType(currentTestHistoryEventItem.testEventDataVal.display_gmt_event, DateTime), _ui.DateTimeFormat)
                    Dim displayDateString As String = timeSplitArray(0)
                    Dim displayTimeString As String = timeSplitArray(1)
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Column.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Column.Width = 100
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = displayDateString
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Tag = currentTestHistoryEventItem.testEventDataVal.gmt_event
                    alarm_band_location_list.Add(currentTestHistoryEventItem.testEventDataVal.gmt_event, currentTestHistoryEventItem.testEventDataVal.test_event_uuid)
                    currentSpreadRow += 1

                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = displayTimeString
                    currentSpreadRow += 1
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = currentTestHistoryEventItem.testEventDataVal.test_loc_name
                    currentSpreadRow += 1
                    If String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.logon) Then
                        fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = " "
                    Else
                        fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = currentTestHistoryEventItem.testEventDataVal.logon

                    End If
                    currentSpreadRow += 1
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = ""
                    If Not String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.serial_number) Then fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = currentTestHistoryEventItem.testEventDataVal.serial_number
                    currentSpreadRow += 1
                    fp_spread.Sheets(0).Cells(5, currentSpreadCol).Text = ""
                    If Not String.IsNullOrWhiteSpace(currentTestHistoryEventItem.testEventDataVal.mtap_id) Then fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = currentTestHistoryEventItem.testEventDataVal.mtap_id
                    currentSpreadRow += 1
                    fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = ""
                    If currentTestHistoryEventItem.testEventDataVal.baseline Then
                        fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).Text = "Baseline"
                        fp_spread.Sheets(0).Cells(currentSpreadRow, currentSpreadCol).ForeColor = Color.Blue
                    End If
                    currentSpreadRow += 1
                    addNumDataToTheChart(fp_spread, currentTestHistoryEventItem, currentSpreadCol, currentSpreadRow)
                    currentSpreadRow += 1 'to distinguish the num data from scalar data
                    addScalarDataToTheChart(fp_spread, currentTestHistoryEventItem, currentSpreadCol, currentSpreadRow)
                    If right_tab_attribs.test_type_id = 15 Then 'Only do this when it's an MTAP test.
                        currentSpreadRow += 1 'to distinguish the num data from demod data
                        addDemodDataToTheChart(fp_spread, currentTestHistoryEventItem.testDemodData, currentSpreadCol, currentSpreadRow)
                        fp_spread.Refresh()
                    End If
                    currentSpreadCol += 1
                    currentSpreadRow = 0
                Next

                ' The map replaces testEventUUIDs on the active test history only after every
                ' entry has been written.
                _ui.activeSelection.testhistory.testEventUUIDs = alarm_band_location_list
                If update_test_loc Then
                Else
                    ' The location list is built from the entries only when update_test_loc is
                    ' false. currentSpreadCol is reused as the loop counter because the column
                    ' walk is finished.
                    If test_history_event_package.testEventEntries.Count > 0 Then
                        Dim tmpCmbBox As New ComboBox
                        tmpCmbBox.Items.Clear()
                        tmpCmbBox.Text = ""

                        For currentSpreadCol = 0 To test_history_event_package.testEventEntries.Count - 1 'The Test History should be sorted acsending order by date (not super important since they are not displayed to user)(should still do it)
                            If Not tmpCmbBox.Items.Contains(test_history_event_package.testEventEntries(currentSpreadCol).testEventDataVal.test_loc_name.Trim) Then
                                tmpCmbBox.Items.Add(test_history_event_package.testEventEntries(currentSpreadCol).testEventDataVal.test_loc_name.Trim)
                            End If
                        Next
                        tmpCmbBox.Items.Add(MultiLang.Translate("All Tests"))
                        right_tab_attribs.test_loc_names = New String(tmpCmbBox.Items.Count - 1) {}
                        For currentSpreadCol = 0 To tmpCmbBox.Items.Count - 1
                            right_tab_attribs.test_loc_names(currentSpreadCol) = tmpCmbBox.Items(currentSpreadCol)
                        Next
                        tmpCmbBox.SelectedIndex = tmpCmbBox.Items.IndexOf(MultiLang.Translate("All Tests"))
                        right_tab_attribs.testLocSelectedIndex = tmpCmbBox.Items.IndexOf(MultiLang.Translate("All Tests"))
                    Else
                        right_tab_attribs.test_loc_names = Nothing
                    End If
                End If
            End If

            fp_spread.Visible = True
            fp_spread.Dock = DockStyle.Fill

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes the interactive grid's row header labels and row tags, and moves def_row, which is
    ''' passed by reference, past the last label row. Number rows carry belmemex_mloc_id and
    ''' belmemex_mloc_type_id so addNumDataToTheChart can place values by type id. Scalar rows carry
    ''' the mloc id that addScalarDataToTheChart uses to find where they end. Any exception stops
    ''' the labelling with def_row wherever it had reached.
    ''' </summary>
    Private Sub addSpreadLabels(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef test_history_event_package As TestHistory.TestHistoryEventPackage,
                                ByRef right_tab_attribs As belmemexTechSummaryAttribs, ByRef def_row As Integer, Optional ByVal non_eac As Boolean = True)
        Try
            ' The sheet is set up read-only, with column headers shown and a 150-wide row header
            ' column holding the labels.
            Spreads.defaultGridSetup(fp_spread, FarPoint.Win.Spread.OperationMode.ReadOnly)
            fp_spread.Sheets(0).ColumnHeaderVisible = True
            fp_spread.Sheets(0).SetColumnWidth(0, 18)
            fp_spread.Sheets(0).RowHeader.Columns(0).Width = 150
            fp_spread.Sheets(0).RowHeaderVisible = True

            Dim rowtag As New RowTag
            rowtag.AllowHide = False
            rowtag.rowType = RowType.HeaderInfo
            fp_spread.Sheets(0).RowHeader.Cells(0, 0).Text = MultiLang.Translate("Test Date")
            fp_spread.Sheets(0).Rows(1).Tag = rowtag

            rowtag = New RowTag
            rowtag.AllowHide = False
            rowtag.rowType = RowType.HeaderInfo
            fp_spread.Sheets(0).RowHeader.Cells(1, 0).Text = MultiLang.Translate("Test Time")
            fp_spread.Sheets(0).Rows(2).Tag = rowtag

            rowtag = New RowTag
            rowtag.AllowHide = False
            rowtag.rowType = RowType.HeaderInfo
            fp_spread.Sheets(0).RowHeader.Cells(2, 0).Text = MultiLang.Translate("Test Location")
            fp_spread.Sheets(0).Rows(0).Tag = rowtag

            rowtag = New RowTag
            rowtag.AllowHide = False
            rowtag.rowType = RowType.HeaderInfo
            fp_spread.Sheets(0).RowHeader.Cells(3, 0).Text = MultiLang.Translate("User")
            fp_spread.Sheets(0).Rows(2).Tag = rowtag

            rowtag = New RowTag
            rowtag.AllowHide = False
            rowtag.rowType = RowType.HeaderInfo
            ' Row 4's label depends on non_eac; the EAC fill passes False and the other fills use
            ' the default True.
            If non_eac Then
                fp_spread.Sheets(0).RowHeader.Cells(4, 0).Text = MultiLang.Translate("Tester Serial")
            Else
                fp_spread.Sheets(0).RowHeader.Cells(4, 0).Text = MultiLang.Translate("PdMAEYE Serial")
            End If
            fp_spread.Sheets(0).Rows(2).Tag = rowtag

            rowtag = New RowTag
            rowtag.AllowHide = False
            rowtag.rowType = RowType.HeaderInfo
            fp_spread.Sheets(0).RowHeader.Cells(5, 0).Text = MultiLang.Translate("MTAP ID")
            fp_spread.Sheets(0).Rows(2).Tag = rowtag

            ' Row 6 is the baseline marker row. Its label is a single space and, unlike the fixed
            ' rows before it, its tag allows hiding.
            rowtag = New RowTag
            rowtag.AllowHide = True
            rowtag.rowType = RowType.baseline
            fp_spread.Sheets(0).RowHeader.Cells(6, 0).Text = " "
            fp_spread.Sheets(0).Rows(3).Tag = rowtag

            Dim currentTestEventField As TestHistory.testEventTemplateFields
            For Each currentTestEventField In test_history_event_package.testEventNumTemplate
                rowtag = New RowTag
                rowtag.AllowHide = True
                rowtag.rowType = RowType.test_event
                rowtag.belmemex_mloc_id = currentTestEventField.belmemex_mloc_id
                rowtag.belmemex_mloc_type_id = currentTestEventField.belmemex_mloc_type_id
                ' The Motor Temp label follows SpecialTempDisplay: 1 shows °F, while 0 and every
                ' other value show °C. This matches the value conversion in addNumDataToTheChart.
                If currentTestEventField.belmemex_ml_name = "Motor Temp" Then
                    Dim tempType As String = "Motor Temp"
                    Select Case CInt(Int(_ui.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
                        Case 0
                            tempType = "Motor Temp °C"
                        Case 1
                            tempType = "Motor Temp °F"
                        Case Else
                            tempType = "Motor Temp °C"
                    End Select
                    fp_spread.Sheets(0).RowHeader.Cells(def_row, 0).Text = tempType
                Else
                    fp_spread.Sheets(0).RowHeader.Cells(def_row, 0).Text = currentTestEventField.belmemex_ml_name
                End If
                fp_spread.Sheets(0).Rows(def_row).Tag = rowtag
                def_row += 1
            Next

            ' The separator row exists only when both templates have fields. Its single-space
            ' label is what addNumDataToTheChart's trailing scan looks for when moving to the
            ' scalar rows.
            If test_history_event_package.testEventNumTemplate.Count > 0 And test_history_event_package.testEventScalarTemplate.Count > 0 Then
                rowtag = New RowTag
                rowtag.AllowHide = True
                rowtag.rowType = RowType.blank
                fp_spread.Sheets(0).RowHeader.Cells(def_row, 0).Text = " "
                fp_spread.Sheets(0).Rows(def_row).Tag = rowtag
                def_row += 1
            End If

            ' Scalar rows are tagged test_scalar with their mloc id. The first row after them
            ' without an mloc id marks their end for addScalarDataToTheChart.
            For Each currentTestEventField In test_history_event_package.testEventScalarTemplate
                rowtag = New RowTag
                rowtag.AllowHide = True
                rowtag.rowType = RowType.test_scalar
                rowtag.belmemex_mloc_id = currentTestEventField.belmemex_mloc_id
                rowtag.belmemex_mloc_type_id = currentTestEventField.belmemex_mloc_type_id
                fp_spread.Sheets(0).RowHeader.Cells(def_row, 0).Text = currentTestEventField.belmemex_ml_name
                fp_spread.Sheets(0).Rows(def_row).Tag = rowtag
                def_row += 1
            Next
            If right_tab_attribs.test_type_id = 15 Then 'Only do this when it's an MTAP test.
                AddDemodAlarmTags(fp_spread, def_row, test_history_event_package.testEventEntries)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sizes sheet 0 to one column per entry and def_row rows, locks every column, and records the
    ''' entry count in right_tab_attribs when one is given. def_row is taken by value here, so the
    ''' caller's counter is not moved.
    ''' </summary>
    Private Sub addSpreadSheets(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef test_history_event_package As TestHistory.TestHistoryEventPackage, ByVal def_row As Integer, Optional ByRef right_tab_attribs As belmemexTechSummaryAttribs = Nothing)
        Try
            Dim history_record_count As Integer = test_history_event_package.testEventEntries.Count

            If history_record_count > 0 Then
                fp_spread.Sheets(0).ColumnCount = history_record_count
                fp_spread.Sheets(0).RowCount = def_row
            Else
                fp_spread.Sheets(0).ColumnCount = 0
                fp_spread.Sheets(0).RowCount = def_row
            End If


            Dim currentSpreadCol As Integer = 0
            For currentSpreadCol = 0 To fp_spread.Sheets(0).ColumnCount - 1
                Dim currentColumn As FarPoint.Win.Spread.Column = fp_spread.Sheets(0).Columns(currentSpreadCol)
                currentColumn.Locked = True
            Next
            Spreads.SetPreferredRowWidthAndColumnHeight(fp_spread)
            If Not right_tab_attribs Is Nothing Then right_tab_attribs.numberOfTests = history_record_count

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sizes the sheet like addSpreadSheets, except that the column count and numberOfTests are 0
    ''' whenever right_tab_attribs.test_type_id differs from the active selection's test type.
    ''' </summary>
    Private Sub addSpreadSheetsEAC(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef test_history_event_package As TestHistory.TestHistoryEventPackage, ByVal def_row As Integer, Optional ByRef right_tab_attribs As belmemexTechSummaryAttribs = Nothing)
        Try
            Dim history_record_count As Integer
            If right_tab_attribs.test_type_id <> _ui.activeSelection.test.test_type_id Then
                history_record_count = 0
            Else
                history_record_count = test_history_event_package.testEventEntries.Count
            End If
            If history_record_count > 0 Then
                fp_spread.Sheets(0).ColumnCount = history_record_count
                fp_spread.Sheets(0).RowCount = def_row
            Else
                fp_spread.Sheets(0).ColumnCount = 0
                fp_spread.Sheets(0).RowCount = def_row
            End If


            Dim currentSpreadCol As Integer = 0
            For currentSpreadCol = 0 To fp_spread.Sheets(0).ColumnCount - 1
                Dim currentColumn As FarPoint.Win.Spread.Column = fp_spread.Sheets(0).Columns(currentSpreadCol)
                currentColumn.Locked = True
            Next
            Spreads.SetPreferredRowWidthAndColumnHeight(fp_spread)
            If Not right_tab_attribs Is Nothing Then right_tab_attribs.numberOfTests = history_record_count

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For each demod item of the first entry, adds a five-row label group: blank, demod name,
    ''' Alarm Level, Peak Level, Peak Freq. The first entry's list is the row template for every
    ''' column. def_row moves by reference, five rows per item. Example: def_row 13 and two items
    ''' give rows 13 to 22 and leave def_row at 23. With no entries it returns at once with def_row
    ''' unchanged.
    ''' </summary>
    Private Sub AddDemodAlarmTags(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef def_row As Integer, ByRef test_event_item_list As List(Of TestHistory.testHistoryEventItem))
        If test_event_item_list.Count = 0 Then Exit Sub
        For Each currentDemodData In test_event_item_list(0).testDemodData
            'Make sure that we don't exceed the list limits.
            Dim tmpRowTag As RowTag
            ' When the five-row group would run past the current row count, rows are added at
            ' the end so the sheet holds the whole group.
            If def_row + 5 > fp_spread.Sheets(0).Rows.Count Then
                Dim tmpRowIdx As Integer = fp_spread.Sheets(0).Rows.Count
                ' Example: a sheet of 15 rows and def_row 13 adds three rows at index 15, giving
                ' 18 rows, enough for rows 13 to 17.
                fp_spread.Sheets(0).Rows.Add(tmpRowIdx, def_row + 5 - tmpRowIdx)
            End If

            tmpRowTag = New RowTag
            tmpRowTag.AllowHide = True
            tmpRowTag.rowType = RowType.demodblank
            fp_spread.Sheets(0).RowHeader.Cells(def_row, 0).Text = " "
            fp_spread.Sheets(0).Rows(def_row).Tag = tmpRowTag
            def_row += 1

            tmpRowTag = New RowTag
            tmpRowTag.AllowHide = True
            tmpRowTag.rowType = RowType.alarm_reg
            fp_spread.Sheets(0).RowHeader.Cells(def_row, 0).Text = currentDemodData.name
            fp_spread.Sheets(0).Rows(def_row).Tag = tmpRowTag
            def_row += 1

            tmpRowTag = New RowTag
            tmpRowTag.AllowHide = True
            tmpRowTag.rowType = RowType.alarm_reg
            fp_spread.Sheets(0).RowHeader.Cells(def_row, 0).Text = MultiLang.Translate("Alarm Level")
            fp_spread.Sheets(0).Rows(def_row).Tag = tmpRowTag
            def_row += 1

            tmpRowTag = New RowTag
            tmpRowTag.AllowHide = True
            tmpRowTag.rowType = RowType.alarm_reg
            fp_spread.Sheets(0).RowHeader.Cells(def_row, 0).Text = MultiLang.Translate("Peak Level")
            fp_spread.Sheets(0).Rows(def_row).Tag = tmpRowTag
            def_row += 1

            tmpRowTag = New RowTag
            tmpRowTag.AllowHide = True
            tmpRowTag.rowType = RowType.alarm_reg
            fp_spread.Sheets(0).RowHeader.Cells(def_row, 0).Text = MultiLang.Translate("Peak Freq")
            fp_spread.Sheets(0).Rows(def_row).Tag = tmpRowTag
            def_row += 1
        Next
    End Sub

    ''' <summary>
    ''' Returns the alarm color when the peak level exceeds the demod max amplitude,
    ''' the alert color when it exceeds the alert max amplitude, and white otherwise.
    ''' </summary>
    Private Function getDemodAlertAlarmColor(ByVal demod_max_amplitude As String, ByVal lc_alert_max_amplitude As String, ByVal peak_level As String, ByVal alarm_color As String, ByVal alert_color As String) As Color
        Dim rgb_color As Integer
        Dim peak_value As Double
        ' A peak level that does not parse as a number fails both comparisons below, so the result
        ' is white.
        Dim has_peak_value As Boolean = Double.TryParse(peak_level, peak_value)
        ' The alarm check runs first, so a peak above both limits gets the alarm color, and a
        ' limit of 0 or less skips its check. Example: an alarm limit of 2.0 and an alert limit of
        ' 1.0 give the alert color for a peak of 1.5 and the alarm color for 2.5.
        If Not demod_max_amplitude Is DBNull.Value Then
            If CType(demod_max_amplitude, Double) > 0 Then

                If has_peak_value AndAlso peak_value > CType(demod_max_amplitude, Double) Then
                    rgb_color = _util.convertRGBStringToInteger(alarm_color)
                    Return ColorTranslator.FromWin32(rgb_color)
                End If
            End If
        End If
        If Not lc_alert_max_amplitude Is DBNull.Value Then
            If CType(lc_alert_max_amplitude, Double) > 0 Then
                If has_peak_value AndAlso peak_value > CType(lc_alert_max_amplitude, Double) Then
                    rgb_color = _util.convertRGBStringToInteger(alert_color)
                    Return ColorTranslator.FromWin32(rgb_color)
                End If
            End If
        End If
        ' White is the result whenever neither limit is exceeded.
        rgb_color = _util.convertRGBStringToInteger("255,255,255") 'make sure you enter in the string version of the rgb value.
        Return ColorTranslator.FromWin32(rgb_color)
    End Function

    ''' <summary>
    ''' Adds one location name when update_test_loc is true and the name is not already present, so
    ''' the items stay unique. update_test_loc is declared as String, while the callers pass a
    ''' Boolean. Visual Basic converts it on the way in and back again for the And tests.
    ''' </summary>
    Public Sub addTestLocToComboBox(ByRef combobox_test_location As ComboBox, ByVal update_test_loc As String, ByVal test_loc_name As String)

        If Not combobox_test_location.Items.Contains(test_loc_name) And update_test_loc Then
            combobox_test_location.Items.Add(test_loc_name)
        End If

        ' With update_test_loc true, the selection is reset to the first item after each call. Any
        ' error raised by the selection change is discarded.
        If _isBaselineCalculated And update_test_loc Then
            Try
                combobox_test_location.SelectedIndex = 0 'This will trigger the "searchBaseline" function in the "BaselineStat" class.  All remaining baselines will be calculated via a program thread.
            Catch ex As Exception
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Applies the same rule to a whole list, in list order, resetting the selection to index 0
    ''' after each name. An empty list adds nothing and leaves the selection untouched.
    ''' </summary>
    Public Sub addTestLocToComboBox(ByRef combobox_test_location As ComboBox, ByVal update_test_loc As String, ByVal test_loc_name_list As List(Of String))
        For Each tl_element As String In test_loc_name_list
            If Not combobox_test_location.Items.Contains(tl_element) And update_test_loc Then
                combobox_test_location.Items.Add(tl_element)
            End If

            If _isBaselineCalculated And update_test_loc Then
                Try
                    combobox_test_location.SelectedIndex = 0 'This will trigger the "searchBaseline" function in the "BaselineStat" class.  All remaining baselines will be calculated via a program thread.
                Catch ex As Exception
                End Try
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes the entry's number values into column current_spread_col. For each value it searches
    ''' down from the current row for the first row whose tag has the same belmemex_mloc_type_id,
    ''' and writes there; if none matches, it writes at the current row. The row then moves one past
    ''' the written row, so matching only moves downward and values are expected in template order.
    ''' current_spread_row returns by reference.
    ''' </summary>
    Public Sub addNumDataToTheChart(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef current_test_history_event_item As TestHistory.testHistoryEventItem, ByRef current_spread_col As Integer, ByRef current_spread_row As Integer)
        For Each currentTestEventNumData In current_test_history_event_item.testEventNumDataVal
            Try
                Dim fpSpreadNumericDecimalPlaces As Integer = 13 'This is the decimal places we are displaying on a QUERY.

                ' 0 means no match was found. Every caller starts the search at row 7 or later,
                ' below the fixed rows, so 0 is never a real match.
                Dim row_for_cell As Integer = 0

                For i As Integer = current_spread_row To fp_spread.Sheets(0).RowCount - 1
                    Dim rowTag As Object
                    Try
                        ' Tags are read late-bound. A tag without belmemex_mloc_type_id, such as a
                        ' string tag, throws, and the inner Catch skips that row.
                        rowTag = fp_spread.Sheets(0).Cells(i, 0).Row.Tag
                        If Not rowTag Is Nothing Then
                            If rowTag.belmemex_mloc_type_id = currentTestEventNumData.belmemex_mloc_type_id Then
                                row_for_cell = i
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next i
                If row_for_cell = 0 Then
                Else
                    current_spread_row = row_for_cell
                End If
                ' A non-blank ts_caption is shown in place of the value.
                If String.IsNullOrWhiteSpace(currentTestEventNumData.ts_caption) Then
                    If currentTestEventNumData.belmemex_ml_name = "Motor Temp" Then
                        Dim tempValue As String = "0"
                        ' SpecialTempDisplay 1 passes the value through
                        ' ConvertCelsiusToFahrenheit; 0 or any other setting writes it unchanged.
                        ' This matches the °C or °F row label. A value that is not numeric throws,
                        ' and the value is skipped.
                        Select Case CInt(Int(_ui.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
                            Case 0
                                tempValue = currentTestEventNumData.data_value
                            Case 1
                                tempValue = General.ConvertCelsiusToFahrenheit(Convert.ToDouble(currentTestEventNumData.data_value)).ToString
                            Case Else
                                tempValue = currentTestEventNumData.data_value
                        End Select
                        fillFPSpreadWithValue(fp_spread, current_spread_row, current_spread_col, tempValue)
                    Else
                        Dim thisValue As String = currentTestEventNumData.data_value
                        ' Values for mloc ids 2102 and 2126 are rounded to three decimals when
                        ' they parse, so 1.23456 becomes 1.235. Text that does not parse is
                        ' written as it is.
                        If currentTestEventNumData.belmemex_mloc_id = 2102 Or currentTestEventNumData.belmemex_mloc_id = 2126 Then
                            Dim tmpValue As Double
                            If Double.TryParse(thisValue, tmpValue) Then
                                thisValue = Math.Round(tmpValue, 3).ToString
                            End If
                        End If
                        fillFPSpreadWithValue(fp_spread, current_spread_row, current_spread_col, thisValue)
                    End If
                Else
                    fillFPSpreadWithValue(fp_spread, current_spread_row, current_spread_col, currentTestEventNumData.ts_caption)
                End If

            Catch ex As Exception
            End Try
            ' The row advances even when writing the value above failed, so one bad value still
            ' moves the next search down.
            current_spread_row += 1
        Next
        ' After the values, the row moves to the first row at or below it whose label trims to
        ' empty, normally the separator row. If there is none, or a label cannot be read, the row
        ' stays where the last value left it.
        For i As Integer = current_spread_row To fp_spread.Sheets(0).RowCount - 1
            Try
                If fp_spread.Sheets(0).Cells(i, 0).Row.Label.Trim = "" Then
                    current_spread_row = i
                    Exit For
                End If
            Catch ex As Exception
                Exit For
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Writes scalar values down the rows from current_spread_row_index, taking them by position
    ''' from testEventScalarDataVal (the first row gets item 0, and so on) rather than by id. It
    ''' stops at the first row whose tag has no belmemex_mloc_id and returns that row by reference;
    ''' reaching the end leaves it equal to RowCount. An error, such as fewer scalar items than
    ''' scalar rows, is reported through Debug.DisplayError and leaves the index on the row being
    ''' filled.
    ''' </summary>
    Public Sub addScalarDataToTheChart(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef current_test_history_event_item As TestHistory.testHistoryEventItem, ByRef current_spread_col_index As Integer, ByRef current_spread_row_index As Integer)
        Dim row_for_cell As Integer
        Try
            Dim current_test_event_scalar_data As TestHistory.testScalarData
            Dim current_scalar_data_index As Integer = 0
            For row_for_cell = current_spread_row_index To fp_spread.Sheets(0).RowCount - 1
                Dim rowTag = fp_spread.Sheets(0).Rows(row_for_cell).Tag
                If rowTag.belmemex_mloc_id Is Nothing Then
                    Exit For
                End If
                current_test_event_scalar_data = current_test_history_event_item.testEventScalarDataVal(current_scalar_data_index)
                ' Status 0, 1, 2, 3 and 5 show displayText as plain text. Every other status uses
                ' a number cell with the item's own decimal places. Both paths color the cell
                ' background from display_color.
                Select Case current_test_event_scalar_data.lc_status.ToString
                    Case "1", "2", "3", "5", "0"

                        Dim scalar_data_color As String = ""
                        fp_spread.Sheets(0).Cells(row_for_cell, current_spread_col_index).CellType = _txt
                        fillFPSpreadWithValue(fp_spread, row_for_cell, current_spread_col_index, current_test_event_scalar_data.displayText)
                        scalar_data_color = _util.convertRGBStringToInteger(current_test_event_scalar_data.display_color)
                        fp_spread.Sheets(0).Cells(row_for_cell, current_spread_col_index).BackColor = ColorTranslator.FromWin32(scalar_data_color)
                    Case Else
                        Dim no_color As String = ""
                        ' Each numeric scalar cell gets its own number cell type, so it keeps its
                        ' value's decimal places.
                        _num = New FarPoint.Win.Spread.CellType.NumberCellType
                        _num.DecimalPlaces = current_test_event_scalar_data.spreadSheetNumericDecimalPlaces
                        fp_spread.Sheets(0).Cells(row_for_cell, current_spread_col_index).CellType = _num
                        fillFPSpreadWithValue(fp_spread, row_for_cell, current_spread_col_index, current_test_event_scalar_data.displayText)
                        no_color = _util.convertRGBStringToInteger(current_test_event_scalar_data.display_color)
                        fp_spread.Sheets(0).Cells(row_for_cell, current_spread_col_index).BackColor = ColorTranslator.FromWin32(no_color)
                End Select
                current_scalar_data_index += 1
                ' DoEvents after each scalar row lets the window handle pending messages during a
                ' long fill.
                System.Windows.Forms.Application.DoEvents()
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        current_spread_row_index = row_for_cell
    End Sub

    ''' <summary>
    ''' Writes each demod item into the five-row groups laid out by AddDemodAlarmTags, starting at
    ''' the first group's name row. Row and column are taken by value, so the caller's counter is
    ''' not moved. Example: with groups at rows 13 to 17 and 18 to 22, the call gets row 14. It
    ''' clears 14 and 15, writes alarm level, peak level and peak frequency at 15 to 17, clears 18
    ''' and 19, then writes the second item at 20 to 22.
    ''' </summary>
    Public Sub addDemodDataToTheChart(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef current_demod_data_list As List(Of TestHistory.DemodData), ByVal current_col_index As Integer, ByVal current_row_index As Integer)
        Dim gmt_date As String
        fillFPSpreadWithValue(fp_spread, current_row_index, current_col_index, "")
        current_row_index += 1
        fillFPSpreadWithValue(fp_spread, current_row_index, current_col_index, "")
        ' One four-decimal number cell type is shared by an item's three value cells.
        Dim demod_data_cell_type As FarPoint.Win.Spread.CellType.NumberCellType
        For i As Integer = 0 To current_demod_data_list.Count - 1
            Dim current_demod_alarm As TestHistory.DemodData = current_demod_data_list(i)
            gmt_date = fp_spread.Sheets(0).Cells(0, current_col_index).Tag
            demod_data_cell_type = New FarPoint.Win.Spread.CellType.NumberCellType
            demod_data_cell_type.DecimalPlaces = 4
            fp_spread.Sheets(0).Cells(current_row_index, current_col_index).CellType = demod_data_cell_type
            ' The alarm level is always written, formatted to four decimals, so 1.5 becomes
            ' "1.5000".
            fillFPSpreadWithValue(fp_spread, current_row_index, current_col_index, Format(CDbl(current_demod_alarm.max_amplitude_alarm_level), "0.0000"))
            ' An empty peak_freq marks an item with no peak: its peak level cell turns white, and
            ' neither peak value is written.
            If current_demod_alarm.peak_freq = "" Then
                fp_spread.Sheets(0).Cells(current_row_index + 1, current_col_index).BackColor = Color.White
            Else
                fp_spread.Sheets(0).Cells(current_row_index + 1, current_col_index).BackColor = getDemodAlertAlarmColor(current_demod_alarm.max_amplitude_alarm_level, current_demod_alarm.lc_alert_max_amplitude, current_demod_alarm.peak_level, current_demod_alarm.alarm_color, current_demod_alarm.alert_color)
            End If
            fp_spread.Sheets(0).Cells(current_row_index + 1, current_col_index).CellType = demod_data_cell_type

            If Not current_demod_alarm.peak_freq = "" Then
                fillFPSpreadWithValue(fp_spread, current_row_index + 1, current_col_index, Format(CDbl(current_demod_alarm.peak_level), "0.0000"))
                fillFPSpreadWithValue(fp_spread, current_row_index + 2, current_col_index, Format(CDbl(current_demod_alarm.peak_freq), "0.0000"))
            End If
            fp_spread.Sheets(0).Cells(current_row_index + 2, current_col_index).CellType = demod_data_cell_type

            ' The next group's blank and name rows are cleared only between items, so nothing
            ' below the last group is written.
            If i < current_demod_data_list.Count - 1 Then
                fillFPSpreadWithValue(fp_spread, current_row_index + 3, current_col_index, "")
                fillFPSpreadWithValue(fp_spread, current_row_index + 4, current_col_index, "")
            End If
            current_row_index += 5
        Next i

    End Sub

    ''' <summary>
    ''' Builds a report grid with labels in column 0 and at most four entry columns. These are the
    ''' latest baseline entry followed by up to three entries after it, or the last four entries
    ''' when there is no baseline. Examples with 10 entries: a baseline at 4 gives columns for 4, 7,
    ''' 8 and 9; at 8 gives 8 and 9; at 9 gives only 9; no baseline gives 6 to 9.
    ''' </summary>
    Public Sub CreatTestHistorySpreadForDetailedReport(ByRef fp_spread As FarPoint.Win.Spread.FpSpread,
       ByRef test_history_event_package As TestHistory.TestHistoryEventPackage, ByVal report_chart_info As methodInterfaceObjects.ChartInfoForReport)
        Dim def_row As Integer = 7
        ' Column 0 holds the labels, so entry columns start at 1.
        Dim spread_col As Integer = 1
        Dim max_data_collection As Integer = -1
        Dim max_data_collection_index As Integer = 0
        Dim max_history_count As Integer = 4
        Try
            addReportsSpreadLabels(fp_spread, test_history_event_package, def_row, CInt(report_chart_info.TestTypeID), True, True, True)
            addSpreadSheets(fp_spread, test_history_event_package, def_row)
            If test_history_event_package.testEventEntries.Count > 0 Then
                ' The scan runs from the end, so the last baseline in list order is the one used.
                For i As Integer = test_history_event_package.testEventEntries.Count - 1 To 0 Step -1
                    If test_history_event_package.testEventEntries(i).testEventDataVal.baseline Then
                        max_data_collection = i
                        Exit For
                    End If
                Next

                If max_data_collection > -1 Then
                    max_history_count = 3

                    ' Counts the entries after the baseline. The start index always lies after the
                    ' baseline, so the baseline entry never gets a second column.
                    Dim baseline_difference As Integer = test_history_event_package.testEventEntries.Count - 1 - max_data_collection
                    If baseline_difference > 0 Then
                        If baseline_difference > max_history_count Then
                            max_data_collection_index = test_history_event_package.testEventEntries.Count - max_history_count
                        Else
                            max_data_collection_index = test_history_event_package.testEventEntries.Count - baseline_difference
                        End If
                    Else
                        max_data_collection_index = test_history_event_package.testEventEntries.Count

                    End If
                Else
                    If test_history_event_package.testEventEntries.Count > max_history_count Then
                        max_data_collection_index = test_history_event_package.testEventEntries.Count - max_history_count
                    Else
                        max_data_collection_index = 0
                    End If

                End If

                If max_data_collection > -1 Then
                    addDetailReportEntry(fp_spread, test_history_event_package.testEventEntries(max_data_collection), spread_col, CInt(report_chart_info.TestTypeID))
                    spread_col += 1
                End If

                For i As Integer = max_data_collection_index To test_history_event_package.testEventEntries.Count - 1
                    addDetailReportEntry(fp_spread, test_history_event_package.testEventEntries(i), spread_col, CInt(report_chart_info.TestTypeID))
                    spread_col += 1
                Next i
            End If
            fp_spread.Visible = True
            fp_spread.Dock = DockStyle.Fill

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new column at current_spread_col, shifting later columns right. It fills the
    ''' column with the same layout as the interactive fills: fixed rows 0 to 6, number values,
    ''' scalar values and, for test type 15, demod values.
    ''' </summary>
    Private Sub addDetailReportEntry(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByVal current_test_history_event_item As TestHistory.testHistoryEventItem, ByVal current_spread_col As Integer, ByVal test_type_id As Integer)

        fp_spread.Sheets(0).Columns.Add(current_spread_col, 1)
        Dim current_spread_row = 0
        If String.IsNullOrWhiteSpace(current_test_history_event_item.testEventDataVal.display_gmt_event) Then current_test_history_event_item.testEventDataVal.display_gmt_event = General.getDisplayTimeViaTZ(current_test_history_event_item.testEventDataVal.gmt_event, _pdo.TimeZone)
        Dim timeSplitArray As String() = BelmemexTimeZoneInformation.FormatDisplayDateTimeSplit(CType(current_test_history_event_item.testEventDataVal.display_gmt_event, DateTime), _ui.DateTimeFormat)
        Dim displayDateString As String = timeSplitArray(0)
        Dim displayTimeString As String = timeSplitArray(1)
        fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Column.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Column.Width = 100
        fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = displayDateString
        fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Tag = current_test_history_event_item.testEventDataVal.gmt_event

        current_spread_row += 1
        fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = displayTimeString
        current_spread_row += 1
        fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = current_test_history_event_item.testEventDataVal.test_loc_name
        current_spread_row += 1
        If String.IsNullOrWhiteSpace(current_test_history_event_item.testEventDataVal.logon) Then
            fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = " "
        Else
            fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = current_test_history_event_item.testEventDataVal.logon

        End If
        current_spread_row += 1
        fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = ""
        If Not String.IsNullOrWhiteSpace(current_test_history_event_item.testEventDataVal.serial_number) Then fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = current_test_history_event_item.testEventDataVal.serial_number
        current_spread_row += 1
        ' Row 5 is cleared by fixed index, which is also the row current_spread_row holds at this
        ' point.
        fp_spread.Sheets(0).Cells(5, current_spread_col).Text = ""
        If Not String.IsNullOrWhiteSpace(current_test_history_event_item.testEventDataVal.mtap_id) Then fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = current_test_history_event_item.testEventDataVal.mtap_id
        current_spread_row += 1
        fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = ""
        If current_test_history_event_item.testEventDataVal.baseline Then
            fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).Text = "Baseline"
            fp_spread.Sheets(0).Cells(current_spread_row, current_spread_col).ForeColor = Color.Blue
        End If
        current_spread_row += 1
        addNumDataToTheChart(fp_spread, current_test_history_event_item, current_spread_col, current_spread_row)
        current_spread_row += 1 'to distinguish the num data from scalar data
        addScalarDataToTheChart(fp_spread, current_test_history_event_item, current_spread_col, current_spread_row)
        If test_type_id = 15 Then 'Only do this when it's an MTAP test.
            current_spread_row += 1 'to distinguish the num data from demod data
            addDemodDataToTheChart(fp_spread, current_test_history_event_item.testDemodData, current_spread_col, current_spread_row)
            fp_spread.Refresh()
        End If

    End Sub
    ''' <summary>
    ''' Labels the report grid in column 0 cells, with row headers hidden. Fixed rows get string
    ''' tags such as "date" and "time", number and scalar rows get their template field, and
    ''' def_row_index moves by reference past the last label row, as in addSpreadLabels. The Tester
    ''' Serial and MTAP ID labels are written only when their flags are set.
    ''' </summary>
    Private Sub addReportsSpreadLabels(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef test_history_event_package As TestHistory.TestHistoryEventPackage,
                                       ByRef def_row_index As Integer, ByVal test_type_id As Integer, Optional display_tester_id As Boolean = True,
                                       Optional display_mtap_id As Boolean = True, Optional bypass_panel_height As Boolean = True)
        Dim temp_sheet_view As New FarPoint.Win.Spread.SheetView
        Dim tempCellType As New FarPoint.Win.Spread.CellType.TextCellType

        Try

            'Define the default cell type
            temp_sheet_view.Columns.Default.CellType = tempCellType
            temp_sheet_view.Columns.Count = 0

            fp_spread.Sheets.Add(temp_sheet_view)

            ' A label column is inserted at index 0, centered both ways and 150 wide, and tagged
            ' "header".
            fp_spread.Sheets(0).Columns.Add(0, 1)
            fp_spread.Sheets(0).Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            fp_spread.Sheets(0).Columns(0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            fp_spread.Sheets(0).ColumnHeaderVisible = False
            fp_spread.Sheets(0).SetColumnWidth(0, 18)
            fp_spread.Sheets(0).Columns(0).Width = 150
            fp_spread.Sheets(0).RowHeaderVisible = False
            fp_spread.Sheets(0).Columns(0).Tag = "header"
            fp_spread.Sheets(0).Cells(0, 0).Text = MultiLang.Translate("Test Date")
            fp_spread.Sheets(0).Rows(0).Tag = "date"
            fp_spread.Sheets(0).Cells(1, 0).Text = MultiLang.Translate("Test Time")
            fp_spread.Sheets(0).Rows(1).Tag = "time"
            fp_spread.Sheets(0).Cells(2, 0).Text = MultiLang.Translate("Test Location")
            fp_spread.Sheets(0).Rows(2).Tag = "location"
            fp_spread.Sheets(0).Cells(3, 0).Text = MultiLang.Translate("User")
            fp_spread.Sheets(0).Rows(3).Tag = "user"
            If display_tester_id Then
                fp_spread.Sheets(0).Cells(4, 0).Text = MultiLang.Translate("Tester Serial")
                fp_spread.Sheets(0).Rows(4).Tag = "tester"
            End If
            If display_mtap_id Then
                fp_spread.Sheets(0).Cells(5, 0).Text = MultiLang.Translate("MTAP ID")
                fp_spread.Sheets(0).Rows(5).Tag = "mtap"
            End If
            fp_spread.Sheets(0).Cells(6, 0).Text = " "
            fp_spread.Sheets(0).Rows(6).Tag = "baseline"
            Dim current_test_event_field As TestHistory.testEventTemplateFields
            For Each current_test_event_field In test_history_event_package.testEventNumTemplate
                If current_test_event_field.belmemex_ml_name = "Motor Temp" Then
                    Dim tempType As String = "Motor Temp"
                    Select Case CInt(Int(_ui.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
                        Case 0
                            tempType = "Motor Temp °C"
                        Case 1
                            tempType = "Motor Temp °F"
                        Case Else
                            tempType = "Motor Temp °C"
                    End Select
                    fp_spread.Sheets(0).Cells(def_row_index, 0).Text = tempType
                Else
                    fp_spread.Sheets(0).Cells(def_row_index, 0).Text = current_test_event_field.belmemex_ml_name
                End If

                ' Number and scalar rows carry the template field itself as their tag.
                ' addNumDataToTheChart and addScalarDataToTheChart read belmemex_mloc_type_id and
                ' belmemex_mloc_id from it by late binding. String tags such as "date" fail that
                ' lookup, which is caught.
                fp_spread.Sheets(0).Rows(def_row_index).Tag = current_test_event_field
                def_row_index += 1
            Next

            ' A separator row tagged "blank" sits between the number and scalar rows only when
            ' both templates have fields.
            If test_history_event_package.testEventNumTemplate.Count > 0 And test_history_event_package.testEventScalarTemplate.Count > 0 Then
                fp_spread.Sheets(0).Cells(def_row_index, 0).Text = " "
                fp_spread.Sheets(0).Rows(def_row_index).Tag = "blank"
                def_row_index += 1
            End If

            For Each current_test_event_field In test_history_event_package.testEventScalarTemplate
                fp_spread.Sheets(0).Cells(def_row_index, 0).Text = current_test_event_field.belmemex_ml_name
                fp_spread.Sheets(0).Rows(def_row_index).Tag = current_test_event_field
                def_row_index += 1
            Next
            If test_type_id = 15 Then 'Only do this when it's an MTAP test.
                addReportsDemodAlarmLabels(fp_spread, def_row_index, test_history_event_package.testEventEntries)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds the same five-row groups as AddDemodAlarmTags for the report grid, writing the labels
    ''' into column 0. It adds them only for demod items of the first entry whose peak_freq is at
    ''' most 60, and moves def_row_index by reference five rows per group.
    ''' </summary>
    Private Sub addReportsDemodAlarmLabels(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef def_row_index As Integer, ByRef test_event_entries_list As List(Of TestHistory.testHistoryEventItem))
        If test_event_entries_list.Count = 0 Then Exit Sub
        For Each current_demod_data In test_event_entries_list(0).testDemodData
            'Make sure that we don't exceed the list limits.

            If current_demod_data.peak_freq <= 60 Then

                Dim tmpRowTag As RowTag
                ' Rows are appended at the end when the next group would run past the sheet, as in
                ' AddDemodAlarmTags.
                If def_row_index + 5 > fp_spread.Sheets(0).Rows.Count Then
                    Dim tmpRowIdx As Integer = fp_spread.Sheets(0).Rows.Count
                    fp_spread.Sheets(0).Rows.Add(tmpRowIdx, def_row_index + 5 - tmpRowIdx)
                End If

                tmpRowTag = New RowTag
                tmpRowTag.AllowHide = True
                tmpRowTag.rowType = RowType.demodblank
                fp_spread.Sheets(0).Cells(def_row_index, 0).Text = " "
                fp_spread.Sheets(0).Rows(def_row_index).Tag = tmpRowTag
                def_row_index += 1

                tmpRowTag = New RowTag
                tmpRowTag.AllowHide = True
                tmpRowTag.rowType = RowType.alarm_reg
                fp_spread.Sheets(0).Cells(def_row_index, 0).Text = current_demod_data.name
                fp_spread.Sheets(0).Rows(def_row_index).Tag = tmpRowTag
                def_row_index += 1

                tmpRowTag = New RowTag
                tmpRowTag.AllowHide = True
                tmpRowTag.rowType = RowType.alarm_reg
                fp_spread.Sheets(0).Cells(def_row_index, 0).Text = MultiLang.Translate("Alarm Level")
                fp_spread.Sheets(0).Rows(def_row_index).Tag = tmpRowTag
                def_row_index += 1

                tmpRowTag = New RowTag
                tmpRowTag.AllowHide = True
                tmpRowTag.rowType = RowType.alarm_reg
                fp_spread.Sheets(0).Cells(def_row_index, 0).Text = MultiLang.Translate("Peak Level")
                fp_spread.Sheets(0).Rows(def_row_index).Tag = tmpRowTag
                def_row_index += 1

                tmpRowTag = New RowTag
                tmpRowTag.AllowHide = True
                tmpRowTag.rowType = RowType.alarm_reg
                fp_spread.Sheets(0).Cells(def_row_index, 0).Text = MultiLang.Translate("Peak Freq")
                fp_spread.Sheets(0).Rows(def_row_index).Tag = tmpRowTag
                def_row_index += 1
            End If
        Next
    End Sub
End Class
