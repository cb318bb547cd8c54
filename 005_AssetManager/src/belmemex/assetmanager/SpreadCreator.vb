Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects

Namespace belmemex.assetmanager
''' <summary>
''' Fills the FpSpread used for test history reports. Column 0 holds the row labels, and every test
''' gets its own column to the right; rows past index 23 are never filled.
''' </summary>
Public Class SpreadCreator
    ''' <summary>
    ''' ui is late-bound. addTestHeaderInformationToSpreadSheet reads ui.DateTimeFormat, so it must
    ''' be set before headers are built.
    ''' </summary>
    Public pdo As Object
    Public ui As Object
    Private utility As Util = New Util()
    Private Const MaxRowDragDrop As Short = 24
    Private Const MaxColDragDrop As Short = 4
    Private Const demodTestTypeID As Integer = 15

    'this class fills the FpSpread components used for the test history reports.
    'the row header holds the test information and the mounting locations the user dropped in the drag drop dataset,
    'each test gets a column with its data.

    '    ByRef fp_spread - spreadsheet display component, we use the FpSpred component because it offers features for disaply and natural data editing.
    '    chart_info_args() - this is an object holding the chartInfo subclass which contains properties to dipslay on the in spread header.
    '    drag_drop_dataset() - this dataset holds the rows that hold the information on what locations to show to the user for charts.
    '    scalar_data_dataset() - the data retrieved from the database.
    '    column_count - the number of columns that get displayed
    '    baseline_row_index - the location in which the baseline mark should be placed.
    '    baseline_row_show - used to determine if a baseline is present or not


    Private Sub initializeDetailedSpread(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByVal chart_info_args As Object, _
                                        ByVal drag_drop_dataset As System.Data.DataSet, ByVal scalar_data_dataset As System.Data.DataSet, _
                                        ByRef column_count As Integer, ByRef baseline_row_index As Integer, ByRef baseline_row_show As Boolean, _
                                        Optional ByVal display_tester_id As Boolean = True, Optional ByVal display_m_tap_id As Boolean = True, Optional ByVal bypass_panel_height As Boolean = True)
        ' This builds column 0 of a new sheet with the row labels. It resets column_count and
        ' baseline_row_show, and the row order follows the DragDrop table.
        Dim table_name As String
        Dim row_location As Integer
        Dim drag_drop_rows As Integer
        Dim sheet_view As New SheetView
        Dim text_type As New TextCellType
        Dim chart_info As ChartInfoForReport = chart_info_args

        ' DragDrop rows are consumed in order (baseline, event number data, blank, scalar data).
        ' row_location is both the spread row and the DragDrop row being matched, and no section
        ' goes past the DragDrop row count.
        drag_drop_rows = drag_drop_dataset.Tables("DragDrop").Rows.Count

        'we start at row zero
        row_location = 0

        column_count = 0
        baseline_row_show = False

        'initialize the worksheet to a default value of 0
        sheet_view.Columns.Count = 0
        sheet_view.Rows.Count = 0


        'the default text cell type is set to textType
        sheet_view.Columns.Default.CellType = text_type

        'we then add a sheetview to the spread component
        fp_spread.Sheets.Add(sheet_view)


        'we add the column to the worksheet
        fp_spread.Sheets(0).Columns.Add(0, 1)

        'then we add the rows
        fp_spread.Sheets(0).Rows.Add(0, baseline_row_index)

        'we make all columns in each sheet centered
        fp_spread.Sheets(0).Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center
        fp_spread.Sheets(0).Columns(0).VerticalAlignment = CellVerticalAlignment.Center

        'we make the column headers hidden
        fp_spread.Sheets(0).ColumnHeaderVisible = False

        'we set the column width to a default value 18
        fp_spread.Sheets(0).SetColumnWidth(0, 18)

        ' This replaces the width set just above, so column 0 ends up 150 wide.
        fp_spread.Sheets(0).Columns(0).Width = 150

        'then we make the row header hidden
        fp_spread.Sheets(0).RowHeaderVisible = False

        'we categorize column zero as the header
        fp_spread.Sheets(0).Columns(0).Tag = "header"

        'set row 2 to the 'Test Location'
        fp_spread.Sheets(0).Cells(2, 0).Text = MultiLang.Translate("Test Location")
        fp_spread.Sheets(0).Rows(2).Tag = "location"
        row_location = row_location + 1

        'set row 0 to the 'Test Date'
        fp_spread.Sheets(0).Cells(0, 0).Text = MultiLang.Translate("Test Date")
        fp_spread.Sheets(0).Rows(0).Tag = "date"
        row_location = row_location + 1

        'set row 1 to the 'Test Time'
        fp_spread.Sheets(0).Cells(1, 0).Text = MultiLang.Translate("Test Time")
        fp_spread.Sheets(0).Rows(1).Tag = "time"
        row_location = row_location + 1

        ' The fixed cells in rows 0 to 4 exist only because baseline_row_index rows were inserted
        ' earlier. That index must be at least 5 when the MTap row is shown, at least 4 with only
        ' the tester row, and at least 3 with neither.
        If display_tester_id = True Then
            'set row 3 to the 'Tester Serial'
            fp_spread.Sheets(0).Cells(3, 0).Text = MultiLang.Translate("Tester Serial")
            fp_spread.Sheets(0).Rows(3).Tag = "tester"
            row_location = row_location + 1
        End If

        If display_m_tap_id = True Then
            'set row 4 to the 'MTap ID'
            fp_spread.Sheets(0).Cells(4, 0).Text = MultiLang.Translate("MTap ID")
            fp_spread.Sheets(0).Rows(4).Tag = "mtap"
            row_location = row_location + 1
        End If

        'the baseline row is always shown in the left column
        If row_location < drag_drop_rows Then
            table_name = drag_drop_dataset.Tables("DragDrop").Rows(row_location)("row_type")


            If table_name = "baseline" Then
                fp_spread.Sheets(0).Rows.Add(row_location, 1)
                fp_spread.Sheets(0).Cells(baseline_row_index, 0).Text = " "
                ' The row is inserted at row_location, but its label and tag are written at
                ' baseline_row_index. Both refer to the same row when baseline_row_index equals
                ' the number of header rows counted above.
                fp_spread.Sheets(0).Rows(baseline_row_index).Tag = "baseline"
                baseline_row_show = True
                row_location = row_location + 1

            End If
        End If

        For Each row As DataRow In scalar_data_dataset.Tables("q_belmemex_test_event_num_data_tmp").Rows
            ' A label row is added only when the DragDrop row at row_location has this row_type
            ' and the same id as the dataset row. Non-matching dataset rows are skipped without
            ' moving row_location, so labels appear only where both orders agree.
            If row_location < drag_drop_rows Then

                If drag_drop_dataset.Tables("DragDrop").Rows(row_location)("row_type") = "belmemex_test_event_num_data" Then
                    If drag_drop_dataset.Tables("DragDrop").Rows(row_location)("id") = row.Item("belmemex_mloc_type_id") Then
                        fp_spread.Sheets(0).Rows.Add(row_location, 1)
                        fp_spread.Sheets(0).Cells(row_location, 0).Text = row.Item("belmemex_ml_name")
                        fp_spread.Sheets(0).Rows(row_location).Tag = row.Item("belmemex_mloc_type_id")
                        row_location = row_location + 1
                    End If
                End If
            End If
        Next

        'lets put a blank line in to separate the event numbers from the numbers in the left column
        If scalar_data_dataset.Tables("q_belmemex_test_scalar_data_tmp").Rows.Count > 0 And scalar_data_dataset.Tables("q_belmemex_test_event_num_data_tmp").Rows.Count > 0 Then
            ' The separator is added only when both event number and scalar rows exist, and only
            ' if the next DragDrop row is a blank.
            If row_location < drag_drop_rows Then
                If drag_drop_dataset.Tables("DragDrop").Rows(row_location)("row_type") = "blank" Then
                    fp_spread.Sheets(0).Rows.Add(row_location, 1)
                    fp_spread.Sheets(0).Cells(row_location, 0).Text = " "
                    fp_spread.Sheets(0).Rows(row_location).Tag = "blank"
                    row_location = row_location + 1
                End If
            End If
        End If

        For Each row As DataRow In scalar_data_dataset.Tables("q_belmemex_test_scalar_data_tmp").Rows
            If row_location < drag_drop_rows Then

                If drag_drop_dataset.Tables("DragDrop").Rows(row_location)("row_type") = "belmemex_test_scalar_data" Then
                    If drag_drop_dataset.Tables("DragDrop").Rows(row_location)("id") = row.Item("belmemex_mloc_type_id") Then
                        fp_spread.Sheets(0).Rows.Add(row_location, 1)
                        fp_spread.Sheets(0).Cells(row_location, 0).Text = row.Item("belmemex_ml_name")
                        fp_spread.Sheets(0).Rows(row_location).Tag = row.Item("belmemex_mloc_type_id")

                        row_location = row_location + 1
                    End If
                End If
            End If
        Next


        'the demodulation alert alarm table information is added for demodulation tests
        If chart_info.TestTypeID = 15 Then

            ' 24 is the value of MaxRowDragDrop, and 15 above is demodTestTypeID. Each alarm adds
            ' five rows, with the limit checked after every row, so the last group can be cut
            ' short; addDemodDataToTheChart stops at the same limit.
            If row_location < 24 Then
                ' panelHeight is read late-bound from chart_info_args and negated. For example, a
                ' panelHeight of -20 allows the demod rows only while row_location is below 20,
                ' unless bypass_panel_height is set.
                If row_location < (chart_info_args.panelHeight * -1) Or bypass_panel_height = True Then
                    For Each row As DataRow In scalar_data_dataset.Tables("q_belmemex_spa_alarm_reg").Rows

                        'we add a blank line in to separate each item
                        fp_spread.Sheets(0).Rows.Add(row_location, 1)
                        fp_spread.Sheets(0).Cells(row_location, 0).Text = " "
                        fp_spread.Sheets(0).Rows(row_location).Tag = "blank"

                        row_location = row_location + 1
                        If row_location >= 24 Then
                            Exit For
                        End If

                        'the name of the demodulation alarm
                        fp_spread.Sheets(0).Rows.Add(row_location, 1)
                        fp_spread.Sheets(0).Cells(row_location, 0).Text = row.Item("name")
                        fp_spread.Sheets(0).Rows(row_location).Tag = "DemodAlarm"

                        row_location = row_location + 1
                        If row_location >= 24 Then
                            Exit For
                        End If

                        'adds the alarm level row
                        fp_spread.Sheets(0).Rows.Add(row_location, 1)
                        fp_spread.Sheets(0).Cells(row_location, 0).Text = MultiLang.Translate("Alarm Level")
                        fp_spread.Sheets(0).Rows(row_location).Tag = "DemodAlarm"

                        row_location = row_location + 1
                        If row_location >= 24 Then
                            Exit For
                        End If

                        'adds the peak level row
                        fp_spread.Sheets(0).Rows.Add(row_location, 1)
                        fp_spread.Sheets(0).Cells(row_location, 0).Text = MultiLang.Translate("Peak Level")
                        fp_spread.Sheets(0).Rows(row_location).Tag = "DemodAlarm"

                        row_location = row_location + 1
                        If row_location >= 24 Then
                            Exit For
                        End If

                        'adds the peak frequency row
                        fp_spread.Sheets(0).Rows.Add(row_location, 1)
                        fp_spread.Sheets(0).Cells(row_location, 0).Text = MultiLang.Translate("Peak Freq")
                        fp_spread.Sheets(0).Rows(row_location).Tag = "DemodAlarm"

                        row_location = row_location + 1
                        If row_location >= 24 Then
                            Exit For
                        End If

                    Next
                End If

            End If
        End If


        ' Only the header column exists at this point, so column_count leaves here as 1.
        ' addTestHeaderInformationToSpreadSheet counts test columns on top of it.
        column_count = column_count + 1


        ' This locks the header column so its labels cannot be edited. Only column 0 exists when
        ' this runs.
        For i As Integer = 0 To fp_spread.Sheets(0).ColumnCount - 1

            Dim spread_column As Column = fp_spread.Sheets(0).Columns(i)
            spread_column.Locked = True

        Next
    End Sub

    'this method removes the entries of asset_test_event_datatable that are not displayed.
    'it keeps the maximum number of displayed tests starting at the given gmt_event and the baseline if present.


    '   ByRef asset_test_event_datatable - datatable containing a list of asset test events
    '    maximum_tests_displayed - the maximum number of tests to display
    '    gmt_event - the in parameter date time.
    Private Sub removeUnnecessaryTestEntries(ByRef asset_test_event_datatable As DataTable, _
                                             ByVal maximum_tests_displayed As Integer, _
                                            ByVal gmt_event As String)
        Dim start_index As Integer
        Dim end_index As Integer
        Dim baseline_index As Integer
        Dim indexAdded As Boolean

        ' The table is trimmed in place through ByRef. Any exception, such as a missing gmt_event
        ' or baseline column, is swallowed and leaves the table as far as it had been trimmed.
        Try
            baseline_index = -1
            'the indexAdded will be true if the baseline is after the end_index
            indexAdded = False

            'loop  through all the records in asset_test_event_datatable to find the in time
            '( assume we already ordered the dataset by gmt_event )
            For i As Integer = 0 To asset_test_event_datatable.Rows.Count - 1

                ' If gmt_event occurs more than once, the last match wins. If it is not found,
                ' start_index keeps its initial 0 and the window starts at the first row. Only the
                ' first row whose baseline text is "true" (any case) becomes baseline_index.
                If asset_test_event_datatable.Rows(i).Item("gmt_event") = gmt_event Then
                    start_index = i
                End If
                'if a record is a baseline and we haven't already found a baseline then set the baseline_index to the index of the record
                If asset_test_event_datatable.Rows(i).Item("baseline").ToString.ToLower = "true" And baseline_index = -1 Then
                    baseline_index = i
                End If
            Next

            'we get the end_index by taking the start_index add the maximum_tests_displayed (minus 1 since it start_index at 0)
            end_index = start_index + maximum_tests_displayed - 1

            ' The end index is clamped to the last row. For example, with 10 rows, start 6 and
            ' maximum 5, end 10 becomes 9.
            If end_index > asset_test_event_datatable.Rows.Count - 1 Then
                end_index = asset_test_event_datatable.Rows.Count - 1
            End If

            ' A baseline inside the window cuts the window off at the baseline. For example, with
            ' start 2, maximum 4 (end 5) and the baseline at 3, only rows 2 and 3 are kept.
            If baseline_index >= start_index And baseline_index <= end_index Then
                end_index = baseline_index
            End If

            ' A baseline after the window is kept in addition to the window. A baseline before
            ' start_index is removed with the other rows.
            If baseline_index > end_index Then
                indexAdded = True
            End If


            If start_index < 0 Then
                start_index = 0
            End If

            'if the row is not in the start_index and end_index window AND it is not the baseline, then remove the row
            For i As Integer = asset_test_event_datatable.Rows.Count - 1 To 0 Step -1
                Dim delete As Boolean = True

                'the baseline outside of the start_index and end_index is kept
                If i = baseline_index And indexAdded = True Then
                    delete = False
                ElseIf i >= start_index And i <= end_index Then  'the rows within the start_index and end_index are kept
                    delete = False
                End If

                If delete = True Then
                    asset_test_event_datatable.Rows.RemoveAt(i)
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub

    'this method adds the in spread header ( test date, test time, test location, tester id, and mtap id ) to
    'the spreadsheet component
    'it also marks the baseline if a baseline is found

    '   ByRef fp_spread - spreadsheet display component, we use the FpSpred component because it offers features for disaply and natural
    '    data editing.
    '    scalar_data_dataset - the data retrieved from the database.
    '    ByRef asset_test_event_datatable - datatable containing a list of asset test events
    '    data_loaded - boolean that determies if data was found for the given test event
    '   spread_tag - the string is obtained from the tag
    '    column_count - the number of columns that get displayed
    '    baseline_row_index - the location in which the baseline mark should be placed.
    '    baselines_found_rows - the array of rows for which baselines exist
    '    baseLine_in - boolean that determies if baseline was found for the given test event in the dataset.
    Private Sub addTestHeaderInformationToSpreadSheet(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, _
                                                      ByRef scalar_data_dataset As DataSet, _
                                                       ByRef asset_test_event_datatable As DataTable, _
                                                       ByRef data_loaded As Boolean, _
                                                       ByRef spread_tag As String, _
                                                       ByRef column_count As Integer, _
                                                       ByVal baseline_row_index As Integer, _
                                                       ByVal baselines_found_rows() As DataRow, _
                                                       ByRef baseLine_in As Boolean, _
                                                       Optional ByVal add_tester_id As Boolean = True, _
                                                       Optional ByVal add_m_tap_id As Boolean = True)
        Dim date_str As String()
        Dim display_date As String
        Dim display_time As String

        'for each test
        For i As Integer = 0 To asset_test_event_datatable.Rows.Count - 1

            'we add the column to the worksheet
            With asset_test_event_datatable.Rows(i)
                ' data_loaded is set only when the table has at least one row; otherwise it keeps
                ' the caller's value.
                data_loaded = True

                ' Every test is inserted at column 1, which pushes earlier tests right, so all
                ' writes below target column 1. The first table row ends up rightmost, and
                ' addTestDataToSpreadSheetFromDataSet relies on this when it fills columns from
                ' the right.
                fp_spread.Sheets(0).Columns.Add(1, 1)

                date_str = BelmemexTimeZoneInformation.FormatDisplayDateTimeSplit(.Item("display_gmt_event"), ui.DateTimeFormat)

                'we add the date and time and the location name to the spread header
                display_date = date_str(0)
                display_time = date_str(1)

                fp_spread.Sheets(0).Columns(1).Tag = .Item("gmt_event")

                fp_spread.Sheets(0).Cells(0, 1).Text = display_date
                fp_spread.Sheets(0).Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                fp_spread.Sheets(0).Cells(0, 1).Column.Width = 105
                fp_spread.Sheets(0).Cells(1, 1).Text = display_time
                fp_spread.Sheets(0).Cells(1, 1).HorizontalAlignment = CellHorizontalAlignment.Center


                'if the baseline row is shown the baseline cell is cleared
                If fp_spread.Sheets(0).Rows.Count > baseline_row_index Then
                    spread_tag = fp_spread.Sheets(0).Rows(baseline_row_index).Tag

                    If spread_tag = "baseline" Then
                        fp_spread.Sheets(0).Cells(baseline_row_index, 1).Text = ""
                        fp_spread.Sheets(0).Cells(baseline_row_index, 1).ForeColor = Color.Blue
                    End If
                End If

                fp_spread.Sheets(0).Cells(2, 1).Text = .Item("test_loc_name")
                fp_spread.Sheets(0).Cells(2, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                fp_spread.Sheets(0).Cells(0, 1).Tag = CStr(.Item("gmt_event"))

                If add_tester_id = True Then

                    fp_spread.Sheets(0).Cells(4, 1).Text = ""
                    If scalar_data_dataset.Tables("q_belmemex_test_event_by_asset").Columns.Contains("serial_number") Then
                        ' The column check is made on q_belmemex_test_event_by_asset, but the value
                        ' is read from the test row, so the test row is expected to carry the same
                        ' column.
                        If Not (.Item("serial_number") Is DBNull.Value) Then
                            fp_spread.Sheets(0).Cells(3, 1).Text = .Item("serial_number")
                            fp_spread.Sheets(0).Cells(3, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                        End If
                    End If
                End If

                If add_m_tap_id = True Then
                    fp_spread.Sheets(0).Cells(5, 1).Text = ""
                    If scalar_data_dataset.Tables("q_belmemex_test_event_by_asset").Columns.Contains("mtap_id") Then
                        If Not (.Item("mtap_id") Is DBNull.Value) Then
                            fp_spread.Sheets(0).Cells(4, 1).Text = .Item("mtap_id")
                            fp_spread.Sheets(0).Cells(4, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                        End If
                    End If
                End If

                ' baselines_found_rows must be an array, not Nothing. The For Each here and the
                ' Length check at 438 use it without a null check. An empty array skips both the
                ' marking and the fallback.
                For Each row As DataRow In baselines_found_rows
                    'if the date and time is the same as a baseline in the array of baselines then the gmt_event in the datatable is the baseline
                    If row("gmt_event") = .Item("gmt_event") Then
                        If fp_spread.Sheets(0).Rows.Count > baseline_row_index Then
                            spread_tag = fp_spread.Sheets(0).Rows(baseline_row_index).Tag

                            If spread_tag = "baseline" Then
                                fp_spread.Sheets(0).Cells(baseline_row_index, 1).Text = MultiLang.Translate("Baseline")
                                fp_spread.Sheets(0).Cells(baseline_row_index, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                            End If
                        End If

                        baseLine_in = True
                        column_count = column_count + 1

                        Exit For
                    End If
                Next


                ' A plain test adds 1, and a baseline test adds 2 because 423 already added one.
                ' If column_count enters at 1, the loop stops after four plain tests, or after one
                ' baseline and two plain tests.
                column_count = column_count + 1
                'we only display 3 reports perpage plus an optional baseline.
                If column_count >= 5 Then
                    Exit For
                End If
            End With
        Next
        'if no baseline was displayed the last baseline found is added
        If baseLine_in = False And baselines_found_rows.Length > 0 Then
            ' No column is inserted here. Column 1, the last test written, gets the baseline's
            ' header cells and tags, while the data cells below it are left as they are.
            Dim baselneRow As DataRow = baselines_found_rows(baselines_found_rows.Length - 1)

            fp_spread.Sheets(0).Columns(1).Tag = baselneRow("gmt_event")

            date_str = BelmemexTimeZoneInformation.FormatDisplayDateTimeSplit(baselneRow("display_gmt_event"), ui.DateTimeFormat)

            'we add the date and time and the location name to the spread header
            display_date = date_str(0)
            display_time = date_str(1)

            fp_spread.Sheets(0).Cells(0, 1).Text = display_date
            fp_spread.Sheets(0).Cells(0, 1).HorizontalAlignment = CellHorizontalAlignment.Center
            fp_spread.Sheets(0).Cells(0, 1).Column.Width = 100

            fp_spread.Sheets(0).Cells(1, 1).Text = display_time
            fp_spread.Sheets(0).Cells(1, 1).HorizontalAlignment = CellHorizontalAlignment.Center

            fp_spread.Sheets(0).Cells(2, 1).Text = baselneRow("test_loc_name")
            fp_spread.Sheets(0).Cells(2, 1).HorizontalAlignment = CellHorizontalAlignment.Center
            fp_spread.Sheets(0).Cells(0, 1).Tag = CStr(baselneRow("gmt_event"))

            'the baseline mark is set if the baseline row is shown
            If fp_spread.Sheets(0).Rows.Count > baseline_row_index Then
                spread_tag = fp_spread.Sheets(0).Rows(baseline_row_index).Tag

                If spread_tag = "baseline" Then
                    fp_spread.Sheets(0).Cells(baseline_row_index, 1).Text = MultiLang.Translate("Baseline")
                    fp_spread.Sheets(0).Cells(baseline_row_index, 1).ForeColor = Color.Blue
                    fp_spread.Sheets(0).Cells(baseline_row_index, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                End If
            End If
        End If
    End Sub

    'we add the data to the spread component FPSpread
    'we get the test information for each asset in the asset_test_event_datatable.


    '   ByRef fp_spread - spreadsheet display component, we use the FpSpred component because it offers features for disaply and natural
    '    data editing.
    '    ByRef alert_alarm_ref - used to determine if the reading is within the alert alarm ranges, it colors the text accordingly
    '    scalar_dataset - the raw data we get from the database.
    '    asset_aa_settings_dataset - used to determine if the reading is within the alert alarm ranges, it colors the text accordingly
    '    global_aa_settings_dataset - the global alert alarm settings
    '    ByRef asset_test_event_datatable - datatable containing a list of asset test events
    '   spread_tag - the string is obtained from the tag
    '    baseline_row_index - the location in which the baseline mark should be placed.
    '    baseline_row_show - used to determine if a baseline is present or not
    '    current_row_index - we incrementally move down the rows as we loop through the dataset
    '    current_column_index - the column were the data is displayed for each asset
    Private Sub addTestDataToSpreadSheetFromDataSet(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, _
                                                    ByRef alert_alarm_ref As Object, _
                                                    ByRef scalar_dataset As DataSet, _
                                                    ByRef asset_aa_settings_dataset As DataSet, _
                                                    ByRef global_aa_settings_dataset As DataSet, _
                                                    ByRef asset_test_event_datatable As DataTable, _
                                                    ByRef spread_tag As String, _
                                                    ByVal baseline_row_index As Integer, _
                                                    ByVal baseline_row_show As Boolean, _
                                                    ByRef current_row_index As Integer, _
                                                    ByRef current_column_index As Integer)
        Dim relation_index As Integer           'a counter used to incrementally loop through the child tables
        Dim event_index As Integer              'a counter used to incrementally loop through the datatable
        Dim dataRowsEvent() As DataRow    'the child rows of a test event

        Dim next_row_index As Integer
        Dim text_row As Integer
        Dim start_row_index As Integer          'the row that the loop starts on


        ' The first data row is the one after the baseline row when that row is shown. For
        ' example, with index 5 the data starts at 6 when shown and at 5 when not.
        If baseline_row_show = True Then
            'the data starts after the baseline row
            current_row_index = baseline_row_index + 1
            start_row_index = baseline_row_index + 1
        Else
            current_row_index = baseline_row_index
            start_row_index = baseline_row_index
        End If

        'we increment though each of the child tables
        For relation_index = asset_test_event_datatable.ChildRelations.Count - 1 To 0 Step -1

            ' The column is reset to the rightmost one for every relation, and events are walked
            ' in table order, so event 0 always fills the rightmost column, matching the header
            ' order.
            current_column_index = fp_spread.Sheets(0).Columns.Count - 1

            ' next_row_index is never reset, so each relation adds the offset reached by the
            ' previous relation's last event. For example, with the baseline shown at row 5 the
            ' first relation starts at 6; if its last event matched down to row 9 (start_row_index
            ' 3), the next relation starts at 6 + 3 = 9.
            next_row_index = next_row_index + start_row_index

            If fp_spread.Sheets(0).Rows.Count > current_row_index Then


                spread_tag = fp_spread.Sheets(0).Rows(current_row_index).Tag

                If spread_tag = "blank" Then
                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = ""
                    next_row_index = next_row_index + 1
                End If
            End If

            'we increment through the test events, each one has its own column
            For event_index = 0 To asset_test_event_datatable.Rows.Count - 1

                current_row_index = next_row_index

                start_row_index = 0

                'we get data rows by using the getChildRows() method in DataRow
                dataRowsEvent = asset_test_event_datatable.Rows(event_index).GetChildRows(asset_test_event_datatable.ChildRelations(relation_index))
                For Each event_row As DataRow In dataRowsEvent
                    If fp_spread.Sheets(0).Rows.Count > current_row_index Then

                        ' The search only moves forward from current_row_index. Child rows must
                        ' come in the same order as the label rows; a child whose row lies above
                        ' the current position is not written.
                        For y As Integer = current_row_index To fp_spread.Sheets(0).Rows.Count - 1
                            Dim tag As String = fp_spread.Sheets(0).Rows(y).Tag
                            Dim belmemex_mloc_type_id As String = event_row.Item("belmemex_mloc_type_id")
                            If tag = belmemex_mloc_type_id Then
                                Try
                                    fp_spread.Sheets(0).Cells(y, current_column_index).HorizontalAlignment = CellHorizontalAlignment.Center

                                Catch ex As Exception
                                    ' If the cell can't be reached, one row is appended at the end
                                    ' and the alignment is set again.
                                    fp_spread.Sheets(0).RowCount = fp_spread.Sheets(0).RowCount + 1
                                    fp_spread.Sheets(0).Cells(y, current_column_index).HorizontalAlignment = CellHorizontalAlignment.Center
                                End Try

                                'we add the data to the spreadheet
                                Try
                                    ' Relations are walked from last to first. Only relation 0
                                    ' gets alert/alarm colouring; the others show ts_caption when
                                    ' it is present, otherwise the raw data_value.
                                    If relation_index < 1 Then

                                        addSingleTestDataToSpread(fp_spread, event_row, scalar_dataset, current_column_index, y, asset_aa_settings_dataset, global_aa_settings_dataset, alert_alarm_ref)

                                    Else

                                        If event_row.Table.Columns.Contains("ts_caption") Then
                                            If event_row.Item("ts_caption") Is DBNull.Value Then
                                                fp_spread.Sheets(0).Cells(y, current_column_index).Text = event_row.Item("data_value")
                                            Else
                                                fp_spread.Sheets(0).Cells(y, current_column_index).HorizontalAlignment = CellHorizontalAlignment.Center
                                                fp_spread.Sheets(0).Cells(y, current_column_index).Text = event_row.Item("ts_caption")
                                            End If
                                        Else
                                            fp_spread.Sheets(0).Cells(y, current_column_index).Text = event_row.Item("data_value")
                                        End If

                                    End If
                                Catch ex As Exception

                                End Try

                                ' move the insertion row for the next iteration
                                text_row = y - current_row_index
                                ' current_row_index becomes y, not y + 1, so the next child row is
                                ' searched from the matched row itself. A following child with the
                                ' same mloc type id lands in the same cell.
                                current_row_index = current_row_index + text_row
                                start_row_index = start_row_index + text_row

                                Exit For
                            End If
                        Next
                    End If
                Next

                current_column_index = current_column_index - 1
            Next
        Next
    End Sub

    'we add the data to the spread component FPSpread for DemodAlarmTable
    'we get the peak information for each demodulation alarm and each test column.


    '   ByRef fp_spread - spreadsheet display component, we use the FpSpred component because it offers features for disaply and
    '   natural data editing.
    '   scalar_dataset - the raw data we get from the database.
    '   current_column_index - the column were the data is displayed for each asset
    '   current_row_index - we incrementally move down the rows as we loop through the dataset
    Private Sub addDemodDataToTheChart(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, _
                                       ByRef scalar_dataset As DataSet, _
                                       ByVal current_column_index As Integer, _
                                       ByVal current_row_index As Integer)
        Dim demodAlarmConfigRow As DataRow
        Dim min_col As Integer

        min_col = fp_spread.Sheets(0).Columns.Count - 1
        ' When current_row_index is the first alarm group's blank row, this +1 and the +1 at the
        ' top of the loop reach its Alarm Level row. For example, from 10 the values go to rows 12
        ' (alarm level), 13 (peak level) and 14 (peak freq).
        current_row_index = current_row_index + 1

        'for each test
        Dim foundRowExpression As String
        Dim spectra1_rows() As DataRow
        Dim column_tag As String
        For Each demodAlarmConfigRow In scalar_dataset.Tables("q_belmemex_spa_alarm_reg").Rows
            current_row_index = current_row_index + 1
            If current_row_index >= 24 Then
                Exit For
            End If
            ' min_col is the last column index, so every test column is covered and the header
            ' column 0 is skipped. The alarm level is the same configured value repeated in each
            ' column.
            For current_column_index = 1 To min_col
                column_tag = fp_spread.Sheets(0).Columns(current_column_index).Tag

                Dim number_cell_type As New NumberCellType
                number_cell_type.DecimalPlaces = 4
                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).CellType = number_cell_type
                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).HorizontalAlignment = CellHorizontalAlignment.Center
                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = Format(demodAlarmConfigRow("max_amplitude"), "0.0000")

                foundRowExpression = "( alarm_db_site = '" & demodAlarmConfigRow("alarm_db_site") & "' ) AND" & _
                                     " ( alarm_db_id = '" & demodAlarmConfigRow("alarm_db_id") & "' ) AND" & _
                                     " ( meas_loc_site = '" & demodAlarmConfigRow("meas_loc_site") & "' ) AND" & _
                                     " ( meas_loc_UUID = '" & demodAlarmConfigRow("meas_loc_UUID").ToString & "' ) AND" & _
                                     " ( ordering_seq = " & demodAlarmConfigRow("ordering_seq") & " ) AND" & _
                                     " ( gmt_event = '" & column_tag & "' )"
                ' gmt_event is matched against the column tag set in
                ' addTestHeaderInformationToSpreadSheet. ordering_seq is compared as a number, and
                ' only the first matching peak row is used.
                spectra1_rows = scalar_dataset.Tables("q_belmemex_spa_peak").Select(foundRowExpression)

                If current_row_index + 1 < 24 Then
                    'we use the demod alarm reg to set the color for the peak_level row

                    'get background color
                    If spectra1_rows.Length < 1 Then
                        ' With no peak, the Peak Level cell gets a white background and no new
                        ' text, and the Peak Freq cell gets only its cell type.
                        fp_spread.Sheets(0).Cells(current_row_index + 1, current_column_index).BackColor = Color.White
                    Else
                        'this gets the alarm color if the peak is above the alarm level and the alert color if it is above the alert level.
                        fp_spread.Sheets(0).Cells(current_row_index + 1, current_column_index).BackColor = getDemodAlertAlarmColor(demodAlarmConfigRow, spectra1_rows(0))
                    End If

                    fp_spread.Sheets(0).Cells(current_row_index + 1, current_column_index).CellType = number_cell_type
                    fp_spread.Sheets(0).Cells(current_row_index + 1, current_column_index).HorizontalAlignment = CellHorizontalAlignment.Center
                    If spectra1_rows.Length >= 1 Then

                        fp_spread.Sheets(0).Cells(current_row_index + 1, current_column_index).Text = Format(spectra1_rows(0)("peak_level"), "0.0000")

                        If current_row_index + 2 < 24 Then
                            fp_spread.Sheets(0).Cells(current_row_index + 2, current_column_index).CellType = number_cell_type
                            fp_spread.Sheets(0).Cells(current_row_index + 2, current_column_index).HorizontalAlignment = CellHorizontalAlignment.Center
                            fp_spread.Sheets(0).Cells(current_row_index + 2, current_column_index).Text = Format(spectra1_rows(0)("peak_freq"), "0.0000")
                        End If

                    Else
                        If current_row_index + 2 < 24 Then
                            fp_spread.Sheets(0).Cells(current_row_index + 2, current_column_index).CellType = number_cell_type
                            fp_spread.Sheets(0).Cells(current_row_index + 2, current_column_index).HorizontalAlignment = CellHorizontalAlignment.Center
                        End If
                    End If


                End If
            Next


            ' Each alarm group spans five rows (blank, name, alarm level, peak level, peak freq).
            ' This +4, plus the +1 at the top of the loop, moves one group down: from 12 to the
            ' next Alarm Level row at 17.
            current_row_index = current_row_index + 4
            If current_row_index >= 24 Then
                Exit For
            End If
        Next
    End Sub

    'this method returns the cell background color for a demodulation test based on the given alarm information and the
    'available peak value


    '   ByRef spa_alarm_reg_data_row - the alarm settings holding the alarm and alert levels and colors
    '   ByRef peak_data_row - the peak data for which the color is determined
    Private Function getDemodAlertAlarmColor(ByRef spa_alarm_reg_data_row As DataRow, ByRef peak_data_row As DataRow) As Color
        Dim rgbInt As Integer


        ' The alarm level is checked before the alert level, so a peak above both gets the alarm
        ' colour. A null or non-positive level disables that check, and a peak equal to a level
        ' doesn't trigger it. For example, with alarm 2.0 and alert 1.0, a peak of 1.5 or 2.0 gets
        ' the alert colour and 2.5 gets the alarm colour.
        If Not (spa_alarm_reg_data_row("max_amplitude") Is DBNull.Value) Then

            If spa_alarm_reg_data_row("max_amplitude") > 0 Then

                'check to see if the reading is above the alarm level
                If peak_data_row("peak_level") > spa_alarm_reg_data_row("max_amplitude") Then

                    rgbInt = utility.convertRGBStringToInteger(spa_alarm_reg_data_row("alarm_color"))
                    Return ColorTranslator.FromWin32(rgbInt)

                End If

            End If
        End If

        If Not (spa_alarm_reg_data_row("lc_alert_max_amplitude") Is DBNull.Value) Then

            If spa_alarm_reg_data_row("lc_alert_max_amplitude") > 0 Then

                'check to see if the reading is above the alert level
                If peak_data_row("peak_level") > spa_alarm_reg_data_row("lc_alert_max_amplitude") Then
                    rgbInt = utility.convertRGBStringToInteger(spa_alarm_reg_data_row("alert_color"))
                    Return ColorTranslator.FromWin32(rgbInt)

                End If

            End If
        End If


        'default to white ( the background color )
        rgbInt = utility.convertRGBStringToInteger("255,255,255")
        Return ColorTranslator.FromWin32(rgbInt)

    End Function

    'we add the data of a single test to the spread component FPSpread


    '   ByRef fp_spread - spreadsheet display component, we use the FpSpred component because it offers features for disaply and
    '   natural data editing.
    '   data_row_test - the test data for the test for which we are displaying the data
    '   scalar_data_dataset - the raw data we get from the database.
    '   current_column_index - the column were the data is displayed for each asset
    '   current_row_index - the row were the data is displayed
    '   asset_aa_settings_dataset - used to determine if the reading is within the alert alarm ranges, it colors the text accordingly
    '   global_aa_settings_dataset - the global alert alarm settings
    '   aalert_alarm_ref_object - we use this class to color the data based on the alert alarm calculations

    Private Sub addSingleTestDataToSpread(ByRef fp_spread As FpSpread, _
                                        ByRef data_row_test As DataRow, _
                                        ByRef scalar_data_dataset As DataSet, _
                                        ByVal current_column_index As Integer, _
                                        ByVal current_row_index As Integer, _
                                        ByVal asset_aa_settings_dataset As DataSet, _
                                        ByVal global_aa_settings_dataset As DataSet, _
                                        ByVal aalert_alarm_ref_object As Object)
        ' lc_status 1 shows the exception lookup's text and colour, and 2 shows the overrange
        ' lookup's text (index 0) and colour (index 1). Any other status goes through the
        ' alert/alarm calculation, optionally repeated against the latest earlier baseline.
        Dim severity_rank As Integer
        Dim rgbInt As Integer
        Dim CellTypeNumber As New NumberCellType          'the spreadsheet is set to a generic NumberCell for most assets.

        'set all background to white
        fp_spread.Sheets(0).Cells(current_row_index, current_column_index).HorizontalAlignment = CellHorizontalAlignment.Center
        ' display_color is reset on the data row itself, so a colour left from an earlier pass
        ' does not carry over. The branches below read the colour back from the row after the
        ' alert/alarm calls.
        data_row_test.Item("display_color") = "255,255,255"


        Select Case CInt(data_row_test.Item("lc_status"))

            Case 1

                Dim lookupException_result As String = ""
                Dim lookupException_value As String = aalert_alarm_ref_object.lookupException(data_row_test.Item("data_value"), lookupException_result)
                rgbInt = utility.convertRGBStringToInteger(lookupException_result)
                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = lookupException_value
                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).BackColor = ColorTranslator.FromWin32(rgbInt)

            Case 2

                Dim lookupOverange_array() As String = aalert_alarm_ref_object.lookupOverange(data_row_test.Item("data_value"), data_row_test.Item("lc_status"))
                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = lookupOverange_array(0)
                rgbInt = utility.convertRGBStringToInteger(lookupOverange_array(1))
                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).BackColor = ColorTranslator.FromWin32(rgbInt)

            Case Else
                'before we go into the alert alarm calculation we need to clean up undesired data and calculate a baseline if necessary
                aalert_alarm_ref_object.CalaTestHistoryAAByMloc(data_row_test, asset_aa_settings_dataset, data_row_test.Item("BelmeMex_Mloc_ID"), global_aa_settings_dataset)

                Dim foundRowExpression As String
                ' This selects baseline events strictly earlier than this test. Both this filter
                ' and the max search below compare gmt_event as text, so the values must sort
                ' chronologically as strings.
                foundRowExpression = "('" & data_row_test.Item("gmt_event") & "'" & " > gmt_event) AND ( baseline = True )"
                Dim foundRows() As DataRow
                foundRows = scalar_data_dataset.Tables("q_belmemex_test_event_by_asset").Select(foundRowExpression)
                Dim baseline_gmt_event As String
                Dim max_baseline_gemt_event As String = ""

                For Each row As DataRow In foundRows
                    baseline_gmt_event = row("gmt_event")
                    If baseline_gmt_event > max_baseline_gemt_event Then
                        max_baseline_gemt_event = baseline_gmt_event
                    End If
                Next

                'we format the value with its decimal point and give the cell the background color of its severity
                If data_row_test.Item("severity_rank") Is DBNull.Value Then
                    'set the number type of the cell to the specific decimal point type
                    CellTypeNumber.DecimalPlaces = data_row_test.Item("decimal_point")
                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).CellType = CellTypeNumber

                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = FormTestHistory.DecimalFormat(data_row_test.Item("data_value"), data_row_test.Item("decimal_point"))
                    'if severityRank is not found it is set to 0
                    severity_rank = 0

                    'give the background color to the cell
                    data_row_test.Item("severity_rank") = 0
                    rgbInt = utility.convertRGBStringToInteger(data_row_test.Item("display_color"))
                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).BackColor = ColorTranslator.FromWin32(rgbInt)
                Else
                    'if severityRank is found
                    'set the number type of the cell to the specific decimal point type
                    CellTypeNumber.DecimalPlaces = data_row_test.Item("decimal_point")
                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).CellType = CellTypeNumber

                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = FormTestHistory.DecimalFormat(data_row_test.Item("data_value"), data_row_test.Item("decimal_point"))

                    'give the severe background color to the cell
                    rgbInt = utility.convertRGBStringToInteger(data_row_test.Item("display_color"))
                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).BackColor = ColorTranslator.FromWin32(rgbInt)

                    severity_rank = data_row_test.Item("severity_rank")
                End If

                ' Rank 10 is painted directly and skips the baseline comparison. severity_rank
                ' can't be DBNull here because the null case was set to 0 above.
                If data_row_test.Item("severity_rank") = 10 Then
                    'set the number type of the cell to the specific decimal point type
                    CellTypeNumber.DecimalPlaces = data_row_test.Item("decimal_point")
                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).CellType = CellTypeNumber

                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = FormTestHistory.DecimalFormat(data_row_test.Item("data_value"), data_row_test.Item("decimal_point"))

                    'give the severe background color to the cell
                    rgbInt = utility.convertRGBStringToInteger(data_row_test.Item("display_color"))
                    fp_spread.Sheets(0).Cells(current_row_index, current_column_index).BackColor = ColorTranslator.FromWin32(rgbInt)
                Else

                    'find the baseline value for the measurement location
                    foundRowExpression = _
                    "(gmt_event = '" & max_baseline_gemt_event & "'" & " ) AND ( belmemex_mloc_id = '" & data_row_test.Item("belmemex_mloc_id") & "' )"

                    Dim baseline_rows() As DataRow = scalar_data_dataset.Tables("q_belmemex_test_scalar_data").Select(foundRowExpression)

                    ' There is no earlier baseline, so the value is shown with whatever
                    ' display_color the first calculation left, or with no background change if
                    ' that colour is null.
                    If foundRows.Length < 1 Then
                        CellTypeNumber.DecimalPlaces = data_row_test.Item("decimal_point")
                        fp_spread.Sheets(0).Cells(current_row_index, current_column_index).CellType = CellTypeNumber
                        fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = FormTestHistory.DecimalFormat(data_row_test.Item("data_value"), data_row_test.Item("decimal_point"))

                        If Not (data_row_test.Item("display_color") Is DBNull.Value) Then
                            rgbInt = utility.convertRGBStringToInteger(data_row_test.Item("display_color"))
                            fp_spread.Sheets(0).Cells(current_row_index, current_column_index).BackColor = ColorTranslator.FromWin32(rgbInt)
                        End If
                    Else
                        ' When an earlier baseline exists but has no reading at this measurement
                        ' location, nothing below runs, and the cell keeps the first-pass value
                        ' and colour.
                        If Not (baseline_rows.Length < 1) Then
                            If data_row_test.Item("gmt_event") = baseline_rows(0).Item("gmt_event") Then
                                CellTypeNumber.DecimalPlaces = data_row_test.Item("decimal_point")
                                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).CellType = CellTypeNumber
                                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = FormTestHistory.DecimalFormat(data_row_test.Item("data_value"), data_row_test.Item("decimal_point"))

                                rgbInt = utility.convertRGBStringToInteger(data_row_test.Item("display_color"))
                                fp_spread.Sheets(0).Cells(current_row_index, current_column_index).BackColor = ColorTranslator.FromWin32(rgbInt)

                            Else

                                If baseline_rows.Length >= 1 Then

                                    Dim baseline_value As Double

                                    baseline_value = baseline_rows(0).Item("data_value")



                                    ' If the baseline reading is an exception (1) or overrange (2)
                                    ' value, the method returns without recalculating, and the
                                    ' cell keeps the painting from the first pass.
                                    Select Case CInt(baseline_rows(0).Item("lc_status"))
                                        Case 1
                                            Return
                                        Case 2
                                            Dim lookupOverange_array() As String = aalert_alarm_ref_object.lookupOverange(baseline_rows(0).Item("data_value"), baseline_rows(0).Item("lc_status"))
                                            baseline_value = lookupOverange_array(2)
                                            Return
                                    End Select

                                    'if the baseline is found recalculate everything from the baseline
                                    aalert_alarm_ref_object.CalculateBaseline(asset_aa_settings_dataset, baseline_rows(0).Item("BelmeMex_Mloc_ID"), baseline_value, data_row_test, global_aa_settings_dataset)

                                    ' severity_rank still holds the rank from the first
                                    ' calculation. The cell is repainted only if the baseline
                                    ' calculation gives a higher rank, so the baseline can raise
                                    ' the shown severity but never lower it.
                                    If severity_rank < data_row_test.Item("severity_rank") Then
                                        CellTypeNumber.DecimalPlaces = data_row_test.Item("decimal_point")
                                        fp_spread.Sheets(0).Cells(current_row_index, current_column_index).CellType = CellTypeNumber
                                        fp_spread.Sheets(0).Cells(current_row_index, current_column_index).Text = FormTestHistory.DecimalFormat(data_row_test.Item("data_value"), data_row_test.Item("decimal_point"))

                                        rgbInt = utility.convertRGBStringToInteger(data_row_test.Item("display_color"))
                                        fp_spread.Sheets(0).Cells(current_row_index, current_column_index).BackColor = ColorTranslator.FromWin32(rgbInt)

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

        End Select
    End Sub
    ''' <summary>
    ''' The test history of one test type and section of an asset (chart_info: AssetOrgSite, AssetUUID,
    ''' TestTypeID, belmemex_as_sect_id) for a detailed report: its tests from the process layer, laid
    ''' out by HistorySpreadGenerationObj.
    ''' </summary>
    Public Sub CreatTestHistorySpreadForDetailedReport(ByRef fp_spread As FpSpread, ByVal chart_info_args As Object)
        Dim chart_info As ChartInfoForReport = chart_info_args
        Dim process_layer As Object = ui.getComponentRef("ProcessLayer")
        Dim package As Object = process_layer.TestHistory.getTestHistoryTestEvents_local(chart_info.AssetOrgSite, chart_info.AssetUUID, chart_info.belmemex_as_sect_id,
                                                                                       chart_info.TestTypeID, "1", chart_info.min_gmt, chart_info.max_gmt, "")
        Dim generator As New HistorySpreadGenerationObj(ReferenceObjects.CreateReferenceObject(ui))
        generator.CreatTestHistorySpreadForDetailedReport(fp_spread, package, chart_info)
    End Sub

    ''' <summary>
    ''' The history spread of a report item: the detailed history, with only the rows the user dropped on
    ''' the report (DragDrop table, id: the measurement ids of the rows' RowTag) kept after the header rows.
    ''' </summary>
    Public Sub CreatTestHistorySpreadForReport(ByRef fp_spread As FpSpread, ByVal chart_info_args As Object, ByVal drag_drop_dataset As DataSet)
        CreatTestHistorySpreadForDetailedReport(fp_spread, chart_info_args)
        If drag_drop_dataset Is Nothing OrElse Not drag_drop_dataset.Tables.Contains("DragDrop") OrElse Not drag_drop_dataset.Tables("DragDrop").Columns.Contains("id") Then Exit Sub
        Dim wanted As New HashSet(Of String)
        For Each row As DataRow In drag_drop_dataset.Tables("DragDrop").Rows
            wanted.Add(row("id").ToString)
        Next
        If wanted.Count = 0 Then Exit Sub
        Dim sheet = fp_spread.Sheets(0)
        For r = sheet.RowCount - 1 To 7 Step -1
            Dim tag = TryCast(sheet.Rows(r).Tag, RowTag)
            If tag IsNot Nothing AndAlso Not wanted.Contains(tag.belmemex_mloc_id) Then sheet.Rows(r).Visible = False
        Next
    End Sub

End Class
End Namespace
