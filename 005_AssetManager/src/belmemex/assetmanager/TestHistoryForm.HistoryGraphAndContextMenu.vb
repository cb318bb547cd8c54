' Prepares Test History data for graphing and handles the context-menu and combo-box actions on
' the FarPoint spread held in _memberSpreadSender. Before a graph opens,
' HistoryChartDataIsConsistentAndErrorFree matches the scalar dataset rows against the tags on the
' spread's columns, and ShowHistoryGraph then hands the dataset, the selected dates and the asset
' identity to a new FormHistoryGraph. The hide and show handlers change row and column visibility
' on Sheets(0) while the grid is hidden. The test-location combo filters columns by the text in
' row 2. Other handlers reload the workbook through addDataToWorkBook or start, using the shared
' flags _isBaseline, _isBaselineCalculated and _testLocName.
Imports System.Drawing.Printing
Imports FarPoint.Win.Spread.CellType
Imports System.Data.OleDb
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Drawing.Drawing2D
Imports belmemex.common
Imports belmemex.Interfaces
Imports belmemex.util
Imports belmemex.report
Imports ZenroLin.Simplified

Namespace belmemex.assetmanager
Partial Public Class TestHistoryForm
    Inherits Form
    Implements ZenroLin.Simplified.IFormStackable


#Region "local variables"

    'reference to the newly declared event handler for the gridcontrol

    'used to store the "top" level TabControl object from the left


    'This variable is used in determine if a default test location is checked using the tab menu.


#End Region

    'check the request history data before graphing
    Private Function HistoryChartDataIsConsistentAndErrorFree(ByVal listOfBelmemexMlocTypeID As List(Of String), ByVal scalarDS As DataSet) As Boolean
        Dim mlocTypeID As String
        Dim gmtEvDb As String
        Dim gmtEvControl As String
        Dim drScalar As DataRow = Nothing
        Dim drScalarLast As DataRow = Nothing
        Dim rowsFound As DataRow()
        Dim i As Integer
        Dim gotIt As Integer = 0

        Try

            ' Only the first ID is used for the column-count check. An empty list throws here, and
            ' the Catch below turns that into a False result.
            mlocTypeID = listOfBelmemexMlocTypeID.Item(0)

            'Does the row length of the dataset[mlocTypeID] equal the number of columns of the data control
            Dim rowLength As Integer = scalarDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_id = '" & mlocTypeID & "'").Length
            Dim numColumns As Integer = _memberSpreadSender.ActiveSheet.Columns.Count

            ' The first mloc must have exactly one reading per spread column. For example, 5
            ' readings against 5 columns passes, while 4 readings against 5 columns fails.
            If numColumns <> rowLength Then
                InformUser.Info(MultiLang.Translate("There has been some change to the data. Please refresh your screen."), MultiLang.Translate("Graph Data"))
                Return False
            End If

            For i = 0 To listOfBelmemexMlocTypeID.Count - 1

                'find out how many readings for this mlocType

                mlocTypeID = listOfBelmemexMlocTypeID.Item(i)
                rowsFound = scalarDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_id ='" & mlocTypeID & "'")
                If rowsFound.Length = 0 Then
                    'there are no readings for this mloc and this assetmloctype
                    InformUser.Info(MultiLang.Translate("Please Select Measured Data Only"), MultiLang.Translate("Graph Data"))
                    Return False
                Else
                    ' gotIt restarts at 1 for every mloc, so each mloc's readings are matched
                    ' against the columns from the last one backwards.
                    gotIt = 1
                    For Each drScalarLast In rowsFound
                        gmtEvDb = drScalarLast.Item("gmt_event").ToString

                        'check to make sure all the values at a given gmtEvent are all the same in the control
                        gmtEvControl = _memberSpreadSender.ActiveSheet.Cells(0, numColumns - gotIt).Tag

                        If gmtEvDb <> gmtEvControl Then
                            InformUser.Info(MultiLang.Translate("There has been some change to the data. Please refresh your screen."), MultiLang.Translate("Graph Data"))
                            Return False
                        End If
                        gotIt += 1
                    Next


                End If
            Next
        Catch ex As Exception
            ' Any exception during the check, including a missing table or column, gives this
            ' message and a False result.
            InformUser.ProgramError(MultiLang.Translate("Please Select Measured Data Only."), MultiLang.Translate("Graph Data"))
            Return False
        End Try
        Return True


    End Function


    Private Sub ShowHistoryGraph(ByVal list_of_belmemex_mloc_type_id As List(Of String), ByVal scalar_dataset As DataSet)


        ' The graph form gets its data through setters, so every setter must run before
        ' FormInitialize reads that state.
        Dim fhistory As New FormHistoryGraph

        fhistory.setUiRef(_ui)
        fhistory.setpdoRef(_pdo)
        fhistory.setas_db_site = _asDBSite
        fhistory.setas_db_id = _asDBID
        fhistory.setas_type_code = _asTypeCode
        fhistory.setasset_UUID = AssetUUID
        fhistory.setasset_org_site = AssetOrgSite
        ' The dates come from whatever is currently selected on the active sheet, so the graph
        ' follows the user's selection at the moment of the call.
        fhistory.SetListOfSelectedDates(GetListOfSelectionDates(_memberSpreadSender.ActiveSheet.GetSelections))
        fhistory.SetListOfBelmemexMlocTypeID(list_of_belmemex_mloc_type_id)
        fhistory.setoScalarData = scalar_dataset

        ' The form is registered with _ui and shown only if it initialises. _ui is refreshed
        ' whether or not it does.
        If fhistory.FormInitialize Then

            _ui.addform(fhistory)
            fhistory.Show()
            fhistory.BringToFront()

        End If

        'refresh the form

        _ui.Refresh()

    End Sub

    ''' <summary>
    ''' Function will replace any nulls in the array with the last non-null number
    ''' </summary>
    ''' <param name="pointsToChart"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fillInTheHoles(ByRef pointsToChart As Array) As Array
        ' Walks the 2-D array row by row, one element at a time, and writes the last non-null
        ' value, converted to Integer, into each Nothing slot. lastnonNull is not reset between
        ' rows, so a gap at the start of a row takes the previous row's last value. A gap before
        ' any value gets 0. For example, the row {5, Nothing, 7.6, Nothing} becomes {5, 5, 7.6,
        ' 8}. The array is changed in place and also returned.
        Dim jj As Integer
        Dim ii As Integer
        Dim lastnonNull As Integer = 0

        For jj = pointsToChart.GetLowerBound(0) To pointsToChart.GetUpperBound(0)
            For ii = pointsToChart.GetLowerBound(1) To pointsToChart.GetUpperBound(1)
                If pointsToChart.GetValue(jj, ii) Is Nothing Then
                    pointsToChart.SetValue(lastnonNull, jj, ii)
                Else
                    Try
                        'default the lastNonNull to the most recent non-null value
                        lastnonNull = CInt(pointsToChart.GetValue(jj, ii))
                    Catch ex As Exception
                        ' A value that cannot be converted stays in its own slot, but the next
                        ' gaps are filled with 0.
                        lastnonNull = 0
                    End Try
                End If
            Next
        Next

        Return pointsToChart
    End Function

    ''' <summary>
    ''' This function will get all rowlabels from a graph.
    ''' </summary>
    ''' <param name="pointsToChart">All points to be charted</param>
    ''' <param name="rowNum">The starting row to start the rowlabels</param>
    ''' <returns>Arraylist of the rowlabels</returns>
    ''' <remarks></remarks>
    Private Function getLabels(ByRef pointsToChart As Array, ByVal rowNum As Integer) As ArrayList
        Dim labels As New ArrayList
        Dim i As Integer

        ' One label per array row, taken from column 0 of the row header. With rowNum 4 and an
        ' upper bound of 2, the labels come from header rows 4, 5 and 6.
        For i = rowNum To rowNum + pointsToChart.GetUpperBound(0)
            labels.Add(_memberSpreadSender.ActiveSheet.RowHeader.Cells(i, 0).Value)
        Next

        Return labels
    End Function

    ''' <summary>
    ''' This function will get the dates from the first start point until the end of the array.
    ''' </summary>
    ''' <param name="pointsToChart">All points to be charted</param>
    ''' <param name="colNum">column number that the task will start to collect dates.</param>
    ''' <returns>Arraylist of dates</returns>
    ''' <remarks></remarks>
    Private Function getDatesFromTheFirstStartPoint(ByRef pointsToChart As Array, ByVal colNum As Integer) As ArrayList
        Dim datesXAxis As New ArrayList
        Dim i As Integer

        ' One date per array column, read from sheet row 1. With colNum 2 and an upper bound of 3,
        ' the dates come from columns 2 to 5.
        For i = colNum To colNum + pointsToChart.GetUpperBound(1)
            datesXAxis.Add(_memberSpreadSender.ActiveSheet.Cells(1, i).Value)
        Next

        Return datesXAxis
    End Function
#Region " Context Menu Item Events "
    Private Sub hideColumn()


        ' _memberSpreadEvent must be set before any context-menu action can run, otherwise the
        ' user is asked to pick a column.
        If _memberSpreadEvent Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Column"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If _memberSpreadSender Is Nothing Then Exit Sub

        Dim selectionArray As CellRange()
        Dim cell As CellRange
        selectionArray = _memberSpreadSender.activeSheet.GetSelections

        Dim i As Integer
        Cursor.Current = Cursors.WaitCursor
        ' The grid stays hidden while visibility flags change, so it is redrawn once at the end
        ' instead of after every column.
        _memberSpreadSender.Visible = False
        For Each cell In selectionArray
            ' In FarPoint, Row and RowCount of -1 mark a selection of whole columns. Cell or row
            ' selections are ignored here.
            If cell.Row = -1 And cell.RowCount = -1 Then
                For i = cell.Column To cell.Column + cell.ColumnCount - 1
                    _memberSpreadSender.Sheets(0).Columns(i).Visible = False
                Next
            End If
        Next

        'Unselect All Selections
        _memberSpreadSender.Sheets(0).ClearSelection()
        _memberSpreadSender.Visible = True
        ' The test type count is recalculated after hiding, since hidden columns change what is
        ' counted.
        setCurrentTestTypeCount()
        Cursor.Current = Cursors.AppStarting
    End Sub

    Private Sub showAllColumns()


        If _memberSpreadEvent Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Column"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim i As Integer
        Cursor.Current = Cursors.WaitCursor
        _memberSpreadSender.Visible = False
        ' This also shows columns hidden by the test-location filter, though the combo box is left
        ' unchanged.
        For i = 0 To _memberSpreadSender.Sheets(0).Columns.Count - 1
            _memberSpreadSender.Sheets(0).Columns(i).Visible = True
        Next


        _memberSpreadSender.Visible = True
        setCurrentTestTypeCount()
        Cursor.Current = Cursors.AppStarting
    End Sub

    Private Sub showAllRows()

        If _memberSpreadEvent Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Row"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor
        _memberSpreadSender.Visible = False
        ' Every row becomes visible again, including rows hidden through hideRows.
        For i = 0 To _memberSpreadSender.Sheets(0).Rows.Count - 1
            _memberSpreadSender.Sheets(0).Rows(i).Visible = True
        Next


        _memberSpreadSender.Visible = True
        Cursor.Current = Cursors.AppStarting
    End Sub

    Private Sub hideRows()

        If _memberSpreadEvent Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Row"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If _memberSpreadSender Is Nothing Then Exit Sub

        Dim selectionArray As CellRange()
        Dim cell As CellRange
        selectionArray = _memberSpreadSender.activeSheet.GetSelections

        Dim i As Integer
        Cursor.Current = Cursors.WaitCursor
        _memberSpreadSender.Visible = False
        Dim tagRef As RowTag

        For Each cell In selectionArray
            ' Only whole-row selections count, marked by a Column and ColumnCount of -1.
            If cell.Column = -1 And cell.ColumnCount = -1 Then
                For i = cell.Row To cell.Row + cell.RowCount - 1
                    tagRef = _memberSpreadSender.Sheets(0).Rows(i).tag
                    ' A row is hidden only if its Tag is a RowTag with AllowHide set. A tagged row
                    ' without AllowHide is skipped without a message. Each untagged row in the
                    ' selection shows its own error box.
                    If Not tagRef Is Nothing Then
                        If tagRef.AllowHide Then
                            _memberSpreadSender.Sheets(0).Rows(i).Visible = False
                        End If
                    Else
                        MessageBox.Show(MultiLang.Translate("That row cannot be hidden!"), MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        'ignore this because the row cannot be hidden
                    End If
                Next
            End If
        Next

        'Unselect All Selections
        _memberSpreadSender.Sheets(0).ClearSelection()
        _memberSpreadSender.Visible = True
        Cursor.Current = Cursors.AppStarting
    End Sub
#End Region

    Private Sub showAllTests(ByVal baselineBool As Boolean)

        Dim techSummaryAttribs = _rightTabAttribs
        If techSummaryAttribs Is Nothing Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        'used to see if All Tests or Baseline Tests is checked
        Dim isBaselineString As String
        ' The flag is turned into "1" or "0" and then into an Integer, so _isBaseline ends up as 1
        ' for baseline tests and 0 for all tests.
        If baselineBool = True Then
            isBaselineString = "1"
        Else
            isBaselineString = "0"
        End If
        ' _isBaseline is set before addDataToWorkBook runs, so the reload sees the new value.
        _isBaseline = CInt(isBaselineString)
        addDataToWorkBook(techSummaryAttribs.spreadRef, AssetOrgSite, AssetUUID, techSummaryAttribs, True)
        ' The right tab page is marked as loaded once its spread has been refilled.
        techSummaryAttribs.rightTabPageLoaded = True
        Cursor.Current = Cursors.AppStarting
    End Sub

    Public Sub refreshAssetAndGlobalCheckMenu()


        Try
            Dim ds As DataSet
            'refresh the asset and global radio button on the tabMenuStrip
            ds = _pdo.getAssetsList(_assetOrgSiteLocalCopy, AssetUUID)

            'see if the default spread have been changed

            _lcAALocalAs = ds.Tables("asset").Rows(0).Item("lc_aa_local_as")

            ' Only "1" and "0" change the radio buttons. Any other value leaves both as they were.
            Select Case _lcAALocalAs.ToLower
                Case "1"
                    _checkedPlainButtonAsset.Checked = True
                    _checkedPlainButtonGlobal.Checked = False
                Case "0"
                    _checkedPlainButtonAsset.Checked = False
                    _checkedPlainButtonGlobal.Checked = True
            End Select
            ' After refreshing the buttons, the form reloads all tests (not baseline), the name
            ' plate and the test type count, in that order.
            showAllTests(False)
            UpdateAssetNamePlate(AssetUUID, _assetOrgSiteLocalCopy)
            setCurrentTestTypeCount(_rightTabAttribs)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in updating Test History template check menu."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub TechTypeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' The flags are set before start() so that the rerun sees them.
        _isBaselineCalculated = True
        _firstNumTestsRunOnce = True
        start()

    End Sub

    Private Sub ComboBoxTestLocation_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxTestLocation.SelectionChangeCommitted
        Dim testLocComboBox As ComboBox = CType(sender, ComboBox)
        Dim tabIndex As Integer
        Dim currentTabIndex As Integer
        Dim testLocBoxSelection As String ' used to hold the selected item of the Test Location ComboBox

        testLocBoxSelection = testLocComboBox.SelectedItem


        _testLocName = testLocComboBox.SelectedItem

        ' The comparison uses the translated "All Tests" text, because the combo box holds
        ' translated items.
        If _testLocName = MultiLang.Translate("All Tests") Then

            _isBaselineCalculated = False

            showAllTestLocations()
            ' The combo box text is set back to the chosen item after the column visibility has
            ' changed.
            ComboBoxTestLocation.Text = testLocBoxSelection
        Else
            _isBaselineCalculated = False

            showSelectedTestLocations()
            ComboBoxTestLocation.Text = testLocBoxSelection
        End If

        ''CHANGE LOCATION VARIABLE VALUE
        _testLocName = testLocBoxSelection

        tabIndex = _leftTabControl.SelectedIndex
        ' _viewedTests maps the selected left tab to the index of the inner tab page being shown
        ' in it.
        currentTabIndex = _viewedTests(tabIndex)

        ''variable to update the report type if a recalculation occurs
        Me._rightTabAttribs.testLocSelectedIndex = testLocComboBox.SelectedIndex

        ' The path is the selected left tab page, then its first child control, then the child at
        ' currentTabIndex. The selected location index is stored on that child's Tag (late bound)
        ' as well as on _rightTabAttribs, so both keep the same selection.
        _leftTabControl.Controls(tabIndex).Controls(0).Controls(currentTabIndex).Tag.testLocSelectedIndex = testLocComboBox.SelectedIndex

    End Sub

    Private Sub showAllTestLocations()
        ' Every column of the first sheet is shown, which undoes the location filter.
        Dim spreadRef As FpSpread = CType(_memberSpreadSender, FpSpread)
        For i As Integer = 0 To (spreadRef.Sheets(0).Columns.Count) - 1
            spreadRef.Sheets(0).Columns(i).Visible = True
        Next

    End Sub

    Private Sub showSelectedTestLocations()
        Dim spreadRef As FpSpread = CType(_memberSpreadSender, FpSpread)
        For i As Integer = 0 To (spreadRef.Sheets(0).Columns.Count) - 1
            ''get test disposition
            If spreadRef.Sheets(0).GetText(2, i).Trim() = _testLocName.Trim() Then
                spreadRef.Sheets(0).Columns(i).Visible = True
            Else
                spreadRef.Sheets(0).Columns(i).Visible = False
            End If
        Next

    End Sub

    Private Sub loadTechTypeComboBox(ByRef ds As DataSet)

        Dim qtt As New QueryTestTech
        Dim groupList As ArrayList

        ' The tech groups are read from ds, and then the panel is loaded for the MCE class type.
        groupList = qtt.get_belmemex_tech_Groups(ds)
        LoadTechClassTypePanel(BelmemexTechClassType.MCE)
    End Sub


    Private Sub CopyEventForReports(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim actionName As String = ""
        ' An empty action name is passed to SetDragDropSpread.
        SetDragDropSpread(actionName)

    End Sub


End Class
End Namespace
