Imports belmemex.util
Imports belmemexVB
Imports System.Data.SqlClient
Imports System.Linq
Imports FarPoint.Win.Spread.CellType

Namespace belmemex.assetmanager
Partial Public Class FormTestHistory
    Inherits System.Windows.Forms.Form

#Region "Private Data Types"


#End Region


#Region "Properties"

#End Region


#Region "History Graph"

    'this function returns a list object. it first evaluates the user selection from the spread
    'to make sure the user has not selected entire columns instead of data.
    Private Function GetListOfMLocIDs(ByVal user_selection_cell_range() As FarPoint.Win.Spread.Model.CellRange) As List(Of String)

        Dim results_to_return As New List(Of String)

        Try
            '1.) Loop thru the selection range make sure the user has not selected the entire column.
            If user_selection_cell_range(0).ColumnCount > 0 And user_selection_cell_range(0).RowCount < 0 Then
                System.Windows.Forms.MessageBox.Show(MultiLang.Translate("You cannot select entire columns. Please select measured data only."), MultiLang.Translate("Graph Data"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                ' Callers must expect Nothing, which is distinct from an empty list, both here and
                ' when any exception occurs.
                results_to_return = Nothing
            Else
                '2.) loop thru the selection range and add each row's belmemex_mloc_id to the list (only if the row is not hidden)
                For i1 As Integer = 0 To user_selection_cell_range.Length - 1
                    For X As Integer = 0 To user_selection_cell_range(i1).RowCount - 1
                        Dim row_number As Integer = X + user_selection_cell_range(i1).Row
                        If _memberSpreadSender.Sheets(0).Rows(row_number).Visible = True Then
                            ' The row Tag is expected to carry a belmemex_mloc_id member. Access is
                            ' late-bound because the spread is held as Object.
                            Dim mloc_struc = _memberSpreadSender.Sheets(0).Rows(row_number).Tag
                            results_to_return.Add(mloc_struc.belmemex_mloc_id)
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            results_to_return = Nothing
        End Try

        Return results_to_return

    End Function

    'this function returns a list of event dates from a user selection from the spread
    'it first checks to make sure that the user did not select any wholle columns
    Private Function GetListOfSelectionDates(ByVal user_selection_cell_range() As FarPoint.Win.Spread.Model.CellRange) As List(Of String)

        Try
            Dim sp_myfpSpread As FarPoint.Win.Spread.FpSpread = _memberSpreadSender
            Dim sp_myCurrentSheet As FarPoint.Win.Spread.SheetView = sp_myfpSpread.ActiveSheet()

            Dim results_to_return As New List(Of String)
            Dim start_column As Integer = Nothing
            Dim end_column As Integer = Nothing

            'loop thru each selected cell range.
            For j As Integer = 0 To user_selection_cell_range.Length - 1
                'the selection range should contain both dates and measured data
                'first check that the user did not select the entire columns
                If user_selection_cell_range(j).Column = -1 AndAlso user_selection_cell_range(j).ColumnCount = -1 Then
                    start_column = 0
                    end_column = sp_myCurrentSheet.Columns.Count()
                Else
                    start_column = user_selection_cell_range(j).Column
                    ' End column is exclusive. Column 3 with ColumnCount 2 covers columns 3 and 4.
                    end_column = user_selection_cell_range(j).Column + user_selection_cell_range(j).ColumnCount
                End If

                'loop thru the range and add the gmt_event (from the column header tag)
                'if it is not already in the list
                For i As Integer = start_column To end_column - 1

                    If isColumnHidden(i) = False Then
                        ' The raw event date is read from the Tag of the row 0 cell, not its
                        ' displayed text. Every visible column in every range adds an entry, so
                        ' overlapping ranges add a date more than once.
                        Dim gmt_event As String = sp_myCurrentSheet.Cells(0, i).Tag()
                        results_to_return.Add(gmt_event)
                    End If
                Next

            Next

            Return results_to_return
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try

    End Function

    'this function takes a specified user selection from the spread and determines which event dates are involved in the
    'user selection and then packages all the data into a dataset.
    Private Function createScalarDataSetFromSelectionDates(ByVal user_selection_cell_range() As FarPoint.Win.Spread.Model.CellRange) As DataSet

        Dim ds As New DataSet
        Try
            Dim dt As New DataTable("q_belmemex_test_scalar_data")

            dt.Columns.Add("gmt_event")
            dt.Columns.Add("display_gmt_event")
            dt.Columns.Add("belmemex_mloc_id")
            dt.Columns.Add("belmemex_ml_name")
            dt.Columns.Add("data_value")
            dt.Columns.Add("lc_status")

            Dim sp_myfpSpread As FarPoint.Win.Spread.FpSpread = _memberSpreadSender
            Dim sp_myCurrentSheet As FarPoint.Win.Spread.SheetView = sp_myfpSpread.ActiveSheet()
            Dim start_column As Integer = Nothing
            Dim end_column As Integer = Nothing
            Dim end_row As Integer = Nothing

            'loop thru each selected cell range.
            For j As Integer = 0 To user_selection_cell_range.Length - 1
                'the selection range should contain both dates and measured data
                'first check that the user did not select the entire columns
                If user_selection_cell_range(j).Column = -1 AndAlso user_selection_cell_range(j).ColumnCount = -1 Then
                    start_column = 0
                    end_column = sp_myCurrentSheet.Columns.Count()
                Else
                    start_column = user_selection_cell_range(j).Column
                    end_column = user_selection_cell_range(j).Column + user_selection_cell_range(j).ColumnCount
                End If

                ' End row is exclusive. For a whole-column range, Row and RowCount are -1, which
                ' makes end_row -2, so the inner loop adds no rows.
                end_row = user_selection_cell_range(j).Row + user_selection_cell_range(j).RowCount

                'loop thru the range and add the gmt_event (from the column header tag)
                'if it is not already in the list
                For i As Integer = start_column To end_column - 1

                    For k As Integer = user_selection_cell_range(j).Row To end_row - 1

                        If isColumnHidden(i) = False Then
                            Dim gmt_event As String = sp_myCurrentSheet.Cells(0, i).Tag()
                            Dim struc = sp_myCurrentSheet.Cells(k, i).Row.Tag

                            Dim dr As DataRow = dt.NewRow()
                            dr.Item("gmt_event") = gmt_event
                            ' Only the display column goes through the time zone. gmt_event keeps
                            ' the raw tag value so it can be matched against the selected date
                            ' list.
                            dr.Item("display_gmt_event") = General.getDisplayTimeViaTZ(gmt_event, _pdo.TimeZone)
                            dr.Item("belmemex_mloc_id") = struc.belmemex_mloc_id
                            dr.Item("belmemex_ml_name") = sp_myCurrentSheet.Cells(k, i).Row.Label()
                            dr.Item("data_value") = sp_myCurrentSheet.Cells(k, i).Value
                            ' The status is always "0" for rows built from the grid.
                            dr.Item("lc_status") = "0"

                            dt.Rows.Add(dr)
                        End If
                    Next
                Next

            Next

            ds.Tables.Add(dt)
            Return ds
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try

    End Function

    Private Function isColumnHidden(ByVal column_index As Integer) As Boolean
        ' An index past the last column counts as not hidden, so out-of-range callers get False
        ' rather than an exception.
        If column_index > _memberSpreadSender.Sheets(0).Columns.count - 1 Then
            Return False
        Else
            If _memberSpreadSender.Sheets(0).Columns(column_index).Visible = False Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    'if the user has hidden any columns then gets te count for purposes of messages and warnings
    Private Function getHiddenColumnCount() As Integer
        Dim connt As Integer = 0

        If _memberSpreadSender IsNot Nothing Then
            For i As Integer = 0 To _memberSpreadSender.Sheets(0).Columns.count - 1
                If _memberSpreadSender.Sheets(0).Columns(i).Visible = False Then
                    connt += 1
                End If
            Next
        End If
        Return connt
    End Function

    Private Function getVisibleColumnCount() As Integer
        Dim connt As Integer = 0

        If _memberSpreadSender IsNot Nothing Then
            For i As Integer = 0 To _memberSpreadSender.Sheets(0).Columns.count - 1
                If _memberSpreadSender.Sheets(0).Columns(i).Visible = True Then
                    connt += 1
                End If
            Next
        End If

        Return connt
    End Function

    'this function follows a simple consistency check before launching the data for charting.
    'this is just a basic check to make sure that number of rows are the same in both the given datasets.
    'because the graphing features deals with selection ranges that contain dates as columns,
    'the given user selection comes via formated event dates. the formated event dates are then converted into
    'dataset columns before charting. this function simply compares the list of formated event dates with the columns
    'in the dataset. this should be the exact match.
    'if there are any descrepencies then the user is asked to refresh the data as something might have changed
    'without the user knowing about it.
    Private Function HistoryChartDataIsConsistentAndErrorFree(ByVal list_of_belmemex_mloc_type_id As List(Of String), ByVal list_of_event_dates As List(Of String), ByVal scalar_dataset As DataSet) As Boolean

        Dim selected_data_row As DataRow = Nothing
        Dim scalar_data_row As DataRow = Nothing
        Dim row_index As Integer = 0

        ' Every failure path warns the user and returns False. True is returned only after every
        ' location has passed both checks.
        Try
            Dim belmemex_mloc_id As String = list_of_belmemex_mloc_type_id(0)
            ' Only the first measurement location is checked for a count. It must have exactly one
            ' row per selected date: with 3 dates selected it needs 3 rows. Single quotes are
            ' doubled so the id stays a literal in the DataTable.Select filter. An empty or
            ' Nothing list throws here and is reported through the catch below.
            Dim events_data_rows() As DataRow = scalar_dataset.Tables!q_belmemex_test_scalar_data.Select("belmemex_mloc_id = '" & Replace(belmemex_mloc_id, "'", "''") & "'")
            Dim number_of_event_dates = events_data_rows.Length
            If list_of_event_dates.Count <> number_of_event_dates Then
                InformUser.Info(MultiLang.Translate("There has been some change to the data. Please refresh your screen."), MultiLang.Translate("Graph Data"))
                Return False
            End If

            'this loop makes sure all the dates are identical in both datasets
            'a match is made based on belmemex_mloc_id and event date
            Dim gmt_event As String
            For i As Integer = 0 To list_of_belmemex_mloc_type_id.Count - 1

                belmemex_mloc_id = list_of_belmemex_mloc_type_id(i)
                Dim data_rows() As DataRow = scalar_dataset.Tables!q_belmemex_test_scalar_data.Select("belmemex_mloc_id ='" & Replace(belmemex_mloc_id, "'", "''") & "'")
                ' A location with no rows means the selection did not cover measured data for it.
                If data_rows.Length = 0 Then
                    InformUser.Info(MultiLang.Translate("Please Select Measured Data Only"), MultiLang.Translate("Graph Data"))
                    Return False
                End If
                row_index = 1

                For Each scalar_data_row In data_rows
                    gmt_event = scalar_data_row.Item("gmt_event").ToString()

                    ' This is a membership test only, so each row's date must be one of the
                    ' selected dates. Counts for locations after the first are not compared.
                    If list_of_event_dates.Contains(gmt_event) = False Then
                        InformUser.Info(MultiLang.Translate("There has been some change to the data. Please refresh your screen."), MultiLang.Translate("Graph Data"))
                        Return False
                    End If
                    row_index += 1
                Next
            Next

        Catch ex As Exception
            InformUser.ProgramError(MultiLang.Translate("Please Select Measured Data Only."), MultiLang.Translate("Graph Data"))
            Return False
        End Try

        Return True

    End Function

    'here the user chosen data is launched for charting
    Private Sub ShowHistoryGraph(ByVal list_of_belmemex_mloc_type_id As List(Of String), ByVal scalar_dataset As DataSet)
        Dim hgraph As New FormHistoryGraph

        hgraph.setUiRef(_ui)
        hgraph.setpdoRef(_pdo)
        hgraph.setas_db_site = _asDBSite
        hgraph.setas_db_id = _asDBID
        hgraph.setas_type_code = _asTypeCode
        hgraph.setasset_UUID = _assetUUIDVal
        hgraph.setasset_org_site = _assetOrgSiteVal
        ' The dates are read again from the active sheet's current selection rather than passed in
        ' by the caller.
        Dim dates = GetListOfSelectionDates(_memberSpreadSender.ActiveSheet.GetSelections())
        hgraph.SetListOfSelectedDates(dates)
        hgraph.SetListOfBelmemexMlocTypeID(list_of_belmemex_mloc_type_id)
        hgraph.setoScalarData = scalar_dataset
        hgraph.setReportRef = _report
        ' The form is registered and shown only when its initialization succeeds. The main UI is
        ' refreshed either way.
        If hgraph.FormInitialize() Then
            _ui.addform(hgraph)
            hgraph.Show()
            hgraph.BringToFront()
        End If

        _ui.Refresh()
    End Sub

    'chart libraries seem to be quite strict about complete regular 2dimensional arrays.
    'so this function here goes thru and fills in the holes
    Private Function fillInTheHoles(ByRef points_to_chart As Array) As Array
        Dim int_y As Integer
        Dim int_x As Integer
        Dim int_last_value As Integer = 0
        For int_y = points_to_chart.GetLowerBound(0) To points_to_chart.GetUpperBound(0)
            For int_x = points_to_chart.GetLowerBound(1) To points_to_chart.GetUpperBound(1)
                If points_to_chart.GetValue(int_y, int_x) Is Nothing Then
                    points_to_chart.SetValue(int_last_value, int_y, int_x)
                Else
                    Try
                        int_last_value = CInt(points_to_chart.GetValue(int_y, int_x))
                    Catch ex As Exception
                        int_last_value = 0
                    End Try
                End If
            Next
        Next
        Return points_to_chart
    End Function

    'given a starting point on the spread sheet, this function reads the values from the
    'relevant values.
    Private Function getLabels(ByRef points_to_chart As Array, ByVal row_num As Integer) As ArrayList
        Dim int_y As Integer
        Dim al_to_return As New ArrayList
        ' The labels come from the first row header column. One label is read per row of the chart
        ' array, starting at row_num.
        For int_y = row_num To row_num + points_to_chart.GetUpperBound(0)
            al_to_return.Add(_memberSpreadSender.ActiveSheet.RowHeader.Cells(int_y, 0).Value)
        Next
        Return al_to_return
    End Function

    'This function reads the values from row 1 of the active sheet, starting at the given column
    Private Function getDatesFromTheFirstStartPoint(ByRef points_to_chart As Array, ByVal col_num As Integer) As ArrayList
        Dim int_x As Integer
        Dim al_to_return As New ArrayList
        For int_x = col_num To col_num + points_to_chart.GetUpperBound(1)
            ' The dates are read from sheet row 1. The event tags used elsewhere sit on row 0.
            al_to_return.Add(_memberSpreadSender.ActiveSheet.cells(1, int_x).Value)
        Next
        Return al_to_return
    End Function

    Private Sub hideColumn()
        ' Nothing here means no spread event has been recorded yet, so there is no sheet to act
        ' on.
        If _memberSpreadEvent Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Column"), MultiLang.Translate("Test History"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            Exit Sub
        End If

        If _memberSpreadSender Is Nothing Then
            Exit Sub
        Else
            Dim zUserSelection As FarPoint.Win.Spread.Model.CellRange() = _memberSpreadSender.activeSheet.GetSelections()
            Cursor.Current = Cursors.WaitCursor
            ' The grid stays invisible while columns change so it is not redrawn once per column.
            ' It must be made visible again afterwards.
            _memberSpreadSender.Visible = False
            For Each z As FarPoint.Win.Spread.Model.CellRange In zUserSelection
                ' Only ranges spanning whole columns, with Row and RowCount of -1, are hidden.
                ' Plain cell selections are ignored.
                If z.Row = -1 And z.RowCount = -1 Then
                    For i As Integer = z.Column To z.Column + z.ColumnCount - 1
                        _memberSpreadSender.Sheets(0).Columns(i).Visible() = False
                    Next
                End If

            Next

            ' Clearing the selection stops the hidden columns from staying selected.
            _memberSpreadSender.Sheets(0).ClearSelection()
            _memberSpreadSender.Visible = True
        End If
        ' The test type count is recalculated after the set of visible columns changes.
        setCurrentTestTypeCount(Nothing, 0)
        Cursor.Current = Cursors.AppStarting
    End Sub

    Private Sub showAllColumns()
        If _memberSpreadEvent Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Column"), MultiLang.Translate("Test History"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        _memberSpreadSender.Visible = False
        For i As Integer = 0 To _memberSpreadSender.Sheets(0).Columns.Count - 1
            _memberSpreadSender.Sheets(0).Columns(i).Visible = True
        Next
        _memberSpreadSender.Visible = True
        setCurrentTestTypeCount(Nothing, 0)
        Cursor.Current = Cursors.AppStarting
    End Sub
    Private Sub showAllRows()
        If _memberSpreadEvent Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Row"), MultiLang.Translate("Test History"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        _memberSpreadSender.Visible = False
        For i As Integer = 0 To _memberSpreadSender.Sheets(0).Rows.Count - 1
            _memberSpreadSender.Sheets(0).Rows(i).Visible = True
        Next
        _memberSpreadSender.Visible = True
        Cursor.Current = Cursors.AppStarting
    End Sub
#End Region


End Class
End Namespace
