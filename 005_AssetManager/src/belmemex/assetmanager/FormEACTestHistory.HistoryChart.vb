' Gathers what the test-history form needs to request a test over the message bus, open a raw-data
' view, and chart selected history values. The request path builds a filter string and a
' bodInterface message under a fresh task GUID, which it keeps in _currentTaskID. The charting
' path reads the selection of the spreadsheet in _memberSpreadSender: measurement-location ids
' come from the Tag objects of visible rows, and dates from the Tags of header row 0 in visible
' columns. Those lists are checked against the scalar DataSet before a FormHistoryGraph is filled
' and shown. The other helpers count hidden columns, fill empty chart cells and read row or column
' labels from the same sheet.
Imports ZenroLin
Imports ZenroLin.Context
Imports ZenroLinVB.DataExtensions
Imports BelteDor
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.util
Imports belmemex.belmemexTypes
Imports belmemex.reportDefinitions
Imports eacDefinitions
Imports belmemexTypes
Imports belmemexCharting
Imports ProcessLayerDef
Imports belmemexJsonFormatter
Imports System.Drawing.Printing
Imports System.ComponentModel


Namespace belmemex.assetmanager
    Partial Public Class FormEACTestHistory
        Inherits BelmemexForm

        ''' <summary>
        ''' Generates a new GUID and stores it in _currentTaskID before the message is built, so the
        ''' field already holds the id that is about to be sent.
        ''' </summary>
        Public Sub getRequestedTestBusMessage()
            Dim test_scalar_dataset As New DataSet
            Dim test_void_dataset As New DataSet
            Dim test_task_guid As Guid = Guid.NewGuid

            Try
                'Now we need to send to bus to get all the scalar data that matches what the user wants to graph
                _currentTaskID = test_task_guid.ToString

                ' The filter is a bare sequence of quoted key/value pairs with no enclosing
                ' braces, for example "task_uuid" : "<guid>", "test_event_uuid" : "<uuid>",
                ' "message" : "getRequestedTest". Values are concatenated exactly as they stand.
                Dim taskFilter As String = ""
                taskFilter = taskFilter & """task_uuid"" : """ & test_task_guid.ToString & """, "
                taskFilter = taskFilter & """test_event_uuid"" : """ & UI.activeSelection.testhistory.test_event_uuid & """, "
                taskFilter = taskFilter & """message"" : ""getRequestedTest"" "

                Dim assetName As String = UI.activeSelection.Segment.eamUUID.ToString
                Dim agentName As String = UI.activeSelection.EAC.UUID

                ' The sending agent's UUID comes from the active selection, agentName holds the
                ' EAC UUID, and the filter string is passed as the last text argument before the
                ' False flag.
                Dim reqData As New bodInterface("getRequestedTest", "9.0", "1.0", UI.activeSelection.Agent.agent_uuid, "", agentName, "", "", "", taskFilter, False)
                ' Any failure while building or sending the message clears _currentTaskID
                ' and is reported to the user.
                AzureBus.SendMessage(reqData.getJsonString)

            Catch ex As Exception
                _currentTaskID = Nothing
                InformUser.ProgramError(MultiLang.Translate("The test request could not be sent."), MultiLang.Translate("Test History"))
            End Try
        End Sub


        ''' <summary>
        ''' Nothing changes unless _gmtDateTime is set. When it is, this form's stored test
        ''' timestamp is written back into the shared selection before setActiveSelection reapplies
        ''' _rightTabAttribs.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            If _gmtDateTime IsNot Nothing Then
                _ui.activeSelection.testHistory.gmt_date_time = _gmtDateTime
                Call setActiveSelection(_rightTabAttribs)

            End If
        End Sub
        ''' <summary>
        ''' A test must be selected first, which means gmt_date_time is not Nothing. The component
        ''' is resolved from _comboSelection and its methodInterface is called late-bound with the
        ''' tab's data method name and this form's hash code.
        ''' </summary>
        Private Sub dataButtonClick()
            Dim display_component As Object
            If UI.activeSelection.testHistory.gmt_date_time Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Please select a test to view data for."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            display_component = References.GetComponentRef(_comboSelection)
            Try
                display_component.methodInterface(_rightTabAttribs.dataMethodCall, Me.GetHashCode)
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Raw Data not available"), MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                If UI.isDiagnosticMode Then
                    MessageBox.Show(ex.ToString, MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Clearing the timestamp makes dataButtonClick refuse to run until a test is selected
        ''' again.
        ''' </summary>
        Private Sub resetGmtToNothing()
            _ui.activeSelection.testHistory.gmt_date_time = Nothing
        End Sub
#Region "HISTORY CHART STUFF"

#Region "LIST OF STUFF NEEDED BY GRAPH ROUTINE"
        ''' <summary>
        ''' Each range is walked row by row, and the absolute row is the range start plus the
        ''' offset. For example, Row 3 with RowCount 2 gives rows 3 and 4. The result is Nothing on
        ''' the column check or on any error, and an empty list if every covered row is hidden.
        ''' </summary>
        Private Function GetListOfMLocIDs(ByVal user_selection() As Model.CellRange) As System.Collections.Generic.List(Of String)
            'This returns the list of mloc ids to chart

            Dim mloc_list As New System.Collections.Generic.List(Of String)
            Try
                'first if any columns of data are selected then no mloc
                If user_selection(0).ColumnCount > 0 And user_selection(0).RowCount < 0 Then
                    MessageBox.Show(MultiLang.Translate("You cannot select entire columns. Please select measured data only."), MultiLang.Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return Nothing
                End If

                For i As Integer = 0 To user_selection.Length - 1
                    For j As Integer = 0 To user_selection(i).RowCount - 1
                        Dim row_index As Integer = j + user_selection(i).Row
                        ' Hidden rows are skipped. Each visible row's Tag must expose
                        ' belmemex_mloc_id; otherwise the Catch returns Nothing rather than a
                        ' partial list.
                        If _memberSpreadSender.Sheets(0).rows(row_index).Visible = True Then
                            Dim l_row As Object = _memberSpreadSender.Sheets(0).Rows(row_index)
                            Dim d As Object = l_row.Tag
                            mloc_list.Add(d.belmemex_mloc_id)
                        End If
                    Next
                Next
            Catch ex As Exception
                Return Nothing
            End Try


            Return mloc_list
        End Function


        ''' <summary>
        ''' Each date is the Tag of the row-0 cell in a selected, visible column. Overlapping ranges
        ''' add the same date once per range. Any error is reported through Debug.DisplayError and
        ''' returns Nothing.
        ''' </summary>
        Private Function GetListOfSelectionDates(ByVal user_selection() As Model.CellRange) As System.Collections.Generic.List(Of String)
            'This returns the lists of dates to be used
            Try
                'special coding for selection of mulitple columns
                Dim x_sheet As FarPoint.Win.Spread.FpSpread = _memberSpreadSender
                Dim w_sheet As FarPoint.Win.Spread.SheetView = x_sheet.ActiveSheet
                Dim scalar_dates_array As New System.Collections.Generic.List(Of String)
                For i As Integer = 0 To user_selection.Length - 1
                    ' Column and ColumnCount both -1 marks an all-columns selection, so every
                    ' visible column of the sheet is used.
                    If user_selection(i).Column = -1 AndAlso user_selection(i).ColumnCount = -1 Then
                        'special case if user selected all dates
                        For j As Integer = 0 To w_sheet.Columns.Count - 1
                            If isColumnHidden(j) Then Continue For
                            Dim date_string As String = CType(w_sheet.Cells(0, j).Tag, String)
                            scalar_dates_array.Add(date_string)
                        Next
                    Else
                        For j As Integer = 0 To user_selection(i).ColumnCount - 1
                            ' Columns are offset from the range start. For example, Column 2 with
                            ' ColumnCount 3 gives columns 2, 3 and 4, and any hidden one is
                            ' skipped.
                            Dim j_index As Integer = j + user_selection(i).Column
                            If isColumnHidden(j_index) Then Continue For
                            Dim date_string As String = CType(w_sheet.Cells(0, j + user_selection(i).Column).Tag, String)
                            scalar_dates_array.Add(date_string)
                        Next
                    End If

                Next
                Return scalar_dates_array
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Return Nothing

            End Try
        End Function
        Private Function isColumnHidden(ByVal column_index As Integer) As Boolean
            ' An index past the last column is reported as not hidden instead of being looked up.
            ' With 5 columns, index 7 returns False.
            If column_index > _memberSpreadSender.Sheets(0).Columns.count - 1 Then Return False
            If _memberSpreadSender.Sheets(0).Columns(column_index).Visible = False Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Counts columns on Sheets(0) that are not visible, and returns 0 when no spreadsheet is
        ''' attached. Together with getVisibleColumnCount it adds up to the total column count.
        ''' </summary>
        Private Function getHiddenColumnCount() As Integer
            Dim hcnt As Integer = 0
            If _memberSpreadSender IsNot Nothing Then
                For lindex As Integer = 0 To _memberSpreadSender.Sheets(0).Columns.count - 1
                    If _memberSpreadSender.Sheets(0).Columns(lindex).Visible = False Then
                        hcnt += 1
                    End If
                Next
            End If
            Return hcnt
        End Function
        Private Function getVisibleColumnCount() As Integer
            Dim hcnt As Integer = 0
            If _memberSpreadSender IsNot Nothing Then
                For lindex As Integer = 0 To _memberSpreadSender.Sheets(0).Columns.count - 1
                    If _memberSpreadSender.Sheets(0).Columns(lindex).Visible = True Then
                        hcnt += 1
                    End If
                Next
            End If
            Return hcnt
        End Function
        Private Function HistoryChartDataIsConsistentAndErrorFree(ByVal list_of_belmemex_mloc_type_id As List(Of String), _
                                                                          ByVal scalar_dataset As DataSet) As Boolean
            ' This function takes the scalar dataset and goes through it for each of the columns
            'selected for graphing
            'and checks to make sure it is consistent with what is on the screen.  If this is 
            'not true we cannot trust that we should be graphing anything

            Dim tr As DataRow = Nothing
            Dim ts As DataRow = Nothing
            Dim column_index As Integer = 0
            Try
                ' An empty list throws here and ends in the Catch, so the function returns False
                ' after a program-error message.
                Dim first_mloc_in_list As String = list_of_belmemex_mloc_type_id(0)
                ' Single quotes are doubled so that the id is a valid DataTable.Select literal.
                ' For example, a'b becomes 'a''b'.
                Dim rows_select() As DataRow = scalar_dataset.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_id = '" & first_mloc_in_list.Replace("'", "''") & "'")
                Dim quantity_of_scalar_dates As Integer = rows_select.Length
                ' Columns.Count includes hidden columns, so the first location needs exactly one
                ' scalar row per sheet column, visible or not.
                Dim quantity_of_date_columns As Integer = _memberSpreadSender.ActiveSheet.Columns.Count
                If quantity_of_date_columns <> quantity_of_scalar_dates Then
                    InformUser.Info(MultiLang.Translate("There has been some change to the data. Please refresh your screen."), MultiLang.Translate("Graph Data"))
                    Return False
                End If
                For index As Integer = 0 To list_of_belmemex_mloc_type_id.Count - 1
                    first_mloc_in_list = list_of_belmemex_mloc_type_id(index)
                    rows_select = scalar_dataset.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_id ='" & first_mloc_in_list.Replace("'", "''") & "'")
                    ' A selected location with no scalar rows is treated as a row that is not
                    ' measured data.
                    If rows_select.Length = 0 Then
                        InformUser.Info(MultiLang.Translate("Please Select Measured Data Only"), MultiLang.Translate("Graph Data"))
                        Return False
                    End If

                    ' column_index restarts at 1 for each location, so every location is compared
                    ' against the full set of date columns.
                    column_index = 1
                    For Each tr In rows_select
                        Dim sbdt As String = tr("gmt_event").ToString
                        ' Rows are matched against header Tags from the right. With 4 columns, the
                        ' first to fourth rows are compared with columns 3, 2, 1 and 0. The
                        ' comparison is an exact string match between gmt_event.ToString and the
                        ' Tag.
                        Dim dbdt As String = _memberSpreadSender.ActiveSheet.Cells(0, quantity_of_date_columns - column_index).Tag
                        If sbdt <> dbdt Then
                            InformUser.Info(MultiLang.Translate("There has been some change to the data. Please refresh your screen."), MultiLang.Translate("Graph Data"))
                            Return False 'maybe this should not be a message.  But an exception
                        Else
                            column_index = column_index + 1
                        End If
                    Next
                Next
            Catch ex As Exception
                InformUser.ProgramError(MultiLang.Translate("Please Select Measured Data Only."), MultiLang.Translate("Graph Data"))
                Return False
            End Try
            Return True
        End Function
#End Region


        ''' <summary>
        ''' The dates are read again from the sheet's current selections rather than passed in, so
        ''' the selection must not change between building the location list and this call.
        ''' </summary>
        Private Sub ShowHistoryGraph(ByVal list_of_belmemex_mloc_type_id As List(Of String), ByVal scalar_dataset As DataSet)

            Dim new_form_history_chart As New FormHistoryGraph
            new_form_history_chart.setUiRef(_ui)
            new_form_history_chart.setpdoRef(_pdo)
            new_form_history_chart.setas_db_site = _asDBSite
            new_form_history_chart.setas_db_id = _asDBID
            new_form_history_chart.setas_type_code = _asTypeCode
            new_form_history_chart.setasset_UUID = _assetUUIDVal
            new_form_history_chart.setasset_org_site = _assetOrgSiteVal
            new_form_history_chart.SetListOfSelectedDates(GetListOfSelectionDates(_memberSpreadSender.ActiveSheet.GetSelections()))
            new_form_history_chart.SetListOfBelmemexMlocTypeID(list_of_belmemex_mloc_type_id)
            new_form_history_chart.setoScalarData = scalar_dataset
            new_form_history_chart.setReportRef = _report


            'this assumes that if we have greater than 2 mlocs in the date selection we are plotting real data
            If new_form_history_chart.FormInitialize = True Then
                _ui.addform(new_form_history_chart) 'this is a frmvb not a plain form so this should track childnodes
                new_form_history_chart.Show()
                new_form_history_chart.BringToFront()

            End If
            _ui.Refresh()
        End Sub

        Private Function fillInTheHoles(ByRef points_to_chart_array As System.Array) As Array

            Dim RowIndex As Integer
            Dim ColumnIndex As Integer
            Dim last_good_value As Object = 0

            ' The bounds come from GetLowerBound and GetUpperBound, so arrays that do not start at
            ' 0 are walked fully. The array must have two dimensions.
            For RowIndex = points_to_chart_array.GetLowerBound(0) To points_to_chart_array.GetUpperBound(0)
                last_good_value = 0
                For ColumnIndex = points_to_chart_array.GetLowerBound(1) To points_to_chart_array.GetUpperBound(1)
                    If points_to_chart_array.GetValue(RowIndex, ColumnIndex) Is Nothing Then

                        ' Empty cells take the last non-empty value seen in the same row,
                        ' starting from 0 at each row. For
                        ' example, rows [Nothing, 3, Nothing] and [Nothing, 5] become [0, 3, 3]
                        ' and [0, 5]. The array is changed in place as well as returned.
                        points_to_chart_array.SetValue(last_good_value, RowIndex, ColumnIndex)
                    Else
                        Try
                            ' The value is kept as read, so fractions are preserved. A value
                            ' that cannot be read resets the fill value to 0.
                            last_good_value = points_to_chart_array.GetValue(RowIndex, ColumnIndex)
                        Catch ex As Exception
                            last_good_value = 0
                        End Try
                    End If
                Next
            Next
            Return points_to_chart_array
        End Function
        'Probably do need to make a list of belmemex_meas_loc's
        Private Function getLabels(ByRef points_to_chart_array As System.Array, ByVal row_number As Integer) As System.Collections.ArrayList
            Dim labels_to_return As New System.Collections.ArrayList

            ' Reads column 0 of the active sheet's row header from row_number through row_number
            ' plus the upper bound of dimension 0. For example, row_number 2 with upper bound 3
            ' gives rows 2 to 5, which is four labels.
            For index = row_number To row_number + points_to_chart_array.GetUpperBound(0)
                labels_to_return.Add(_memberSpreadSender.ActiveSheet.RowHeader.Cells(index, 0).Value)
            Next
            Return labels_to_return
        End Function

        Private Function getDatesFromTheFirstStartPoint(ByRef points_to_chart_array As System.Array, ByVal column_number As Integer) As System.Collections.ArrayList
            Dim date_labels As New System.Collections.ArrayList
            ' Uses the displayed values of row 1, not the row-0 Tags that GetListOfSelectionDates
            ' uses, and hidden columns are not skipped. For example, column_number 4 with upper
            ' bound 2 reads columns 4, 5 and 6.
            For column_index = column_number To column_number + points_to_chart_array.GetUpperBound(1)
                date_labels.Add(_memberSpreadSender.ActiveSheet.Cells(1, column_index).Value)
            Next
            Return date_labels
        End Function
#End Region
    End Class

End Namespace
