' Filters and packages the test-history spread shown on the form's right tab. Row hiding and
' test-location filtering change row or column visibility in place on the current sender spread.
' The test-type and location handlers reset baseline flags before they reload or filter. Reloads
' go through showAllTests, which rebuilds the workbook for the current right-tab attributes.
' SetDragDropSpread turns the user's selection into a detached copy: CopySelectedSpreadsheetLayout
' copies the rows and row-header labels, helper calls add columns and strip hidden rows and
' columns, and the copy is published with a reference descriptor and a row dataset to the shared
' report drag-drop selection.
Option Strict Off
Option Explicit On

Imports AssetManager.userInterface
Imports FarPoint.Win.Spread
Imports BelmemexTech.TechInterface
Imports BelmemexTech.TechSummaryEntities
Imports TechSummaryViewModels
Imports ZenroLin
Imports ZenroLinVB
Imports BelteDor
Imports belmemex.QueryDB
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormTestHistory
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides the user's whole-row selections in the sender spread's first sheet, row by row.
    ''' </summary>
    Private Sub hideRows()
        ' _memberSpreadEvent being set is taken as the sign that a history row was clicked;
        ' without it the user is prompted and nothing changes.
        If _memberSpreadEvent Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Row"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        If _memberSpreadSender Is Nothing Then Return
        Dim selections() As FarPoint.Win.Spread.Model.CellRange = _memberSpreadSender.activeSheet.GetSelections
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The control is hidden while rows change and shown again after the loop, so it is not
        ' repainted once per hidden row.
        _memberSpreadSender.Visible = False
        For Each y As FarPoint.Win.Spread.Model.CellRange In selections
            ' Only whole-row ranges, which the spread reports with Column and ColumnCount of -1,
            ' are acted on; cell blocks and column selections are skipped.
            If (y.Column = -1 And y.ColumnCount = -1) Then
                'ROW SELECTED
                For iR As Integer = y.Row To (y.Row + y.RowCount - 1)
                    ' A row is hidden only when its RowTag allows it. An untagged row shows the
                    ' error message once for each such row, and the loop carries on with the next
                    ' one.
                    Dim layoutRowTag As RowTag = CType(_memberSpreadSender.Sheets(0).Rows(iR).tag, RowTag)
                    If Not layoutRowTag Is Nothing Then
                        If layoutRowTag.AllowHide Then
                            _memberSpreadSender.Sheets(0).Rows(iR).Visible = False
                        End If
                    Else
                        MessageBox.Show(MultiLang.Translate("That row cannot be hidden!"), MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Next
            End If
        Next
        ' Clearing the selection keeps later hide or copy actions from picking up rows that are
        ' now invisible.
        _memberSpreadSender.Sheets(0).ClearSelection()
        _memberSpreadSender.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting

    End Sub

    ''' <summary>
    ''' Reloads the right tab's workbook for the current asset. The baseline choice is stored as the
    ''' string "1" or "0" in _isBaseline before addDataToWorkBook runs. refresh_tests_from_database
    ''' is passed straight through, and the test-type count is reset to 0 after loading.
    ''' </summary>
    Private Sub showAllTests(ByVal baseline_bool As Boolean, Optional refresh_tests_from_database As Boolean = False)
        Dim _ta As belmemexTechSummaryAttribs = _rightTabAttribs

        ' Without right-tab attributes there is no spread to fill, so the method returns before
        ' the cursor changes.
        If _ta Is Nothing Then Return

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If baseline_bool = True Then
            _isBaseline = "1"
        Else
            _isBaseline = "0"
        End If

        addDataToWorkBook(_ta.spreadRef, _assetOrgSiteVal, _assetUUIDVal, _ta, True, refresh_tests_from_database)
        setCurrentTestTypeCount(_ta, 0)
        ' The tab page is marked loaded only after the workbook call returns without throwing.
        _ta.rightTabPageLoaded = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting

    End Sub


    ''' <summary>
    ''' Syncs the asset/global template menu items with the stored asset record, then reloads the
    ''' tests from the database and refreshes the name plate.
    ''' </summary>
    Public Sub refreshAssetAndGlobalCheckMenu()
        Try
            'Select new template asset default or global default and uncheck the other
            ' map checkbox with lc_aa local_as radio menu
            Dim ds As DataSet = _pdo.getAssetsList(_assetOrgSiteLocalCopy, _assetUUIDVal)
            ' Only the first row of the "asset" table is read. An empty table or a null field
            ' throws, which ends in the error message below and skips the reload.
            _lcAALocalAs = CStr(ds.Tables("asset").Rows(0).Item("lc_aa_local_as"))

            ' Values other than "1" and "0" leave both menu items as they were.
            Select Case _lcAALocalAs.ToLower
                Case "1"
                    _checkedPlainButtonAsset.Checked = True
                    _checkedPlainButtonGlobal.Checked = False
                Case "0"
                    _checkedPlainButtonAsset.Checked = False
                    _checkedPlainButtonGlobal.Checked = True
            End Select

            ' Reloads with baseline off and with a database refresh. The name plate update and the
            ' count reset follow only if the reload succeeds.
            showAllTests(False, True)

            UpdateAssetNamePlate(_assetUUIDVal, _assetOrgSiteLocalCopy)
            setCurrentTestTypeCount(_rightTabAttribs, 0)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in updating Test History template check menu."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Both flags are set before start() so that they are already in place when the form reloads
    ''' for the new test type.
    ''' </summary>
    Private Sub TechTypeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        _isBaselineCalculated = True
        _firstNumTestsRunOnce = True
        Me.start()
    End Sub

    Private Sub ComboBoxTestLocation_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxTestLocation.SelectionChangeCommitted
        Dim ComboBox As System.Windows.Forms.ComboBox = CType(sender, System.Windows.Forms.ComboBox)
        ' The chosen text is kept in a local so that the same value can be written back to the
        ' combo and to _testLocName after filtering.
        Dim selectedTestLocation As String = CType(ComboBox.SelectedItem, String)
        _testLocName = CType(ComboBox.SelectedItem, String)

        ' The comparison uses the translated "All Tests" label, so the combo items must carry the
        ' same translation. Both branches clear _isBaselineCalculated before the columns are
        ' filtered.
        If _testLocName = MultiLang.Translate("All Tests") Then
            _isBaselineCalculated = False
            showAllTestLocations()
            ComboBoxTestLocation.SelectedItem = selectedTestLocation
        Else
            ' Baseline won't work if one of the filters is off
            _isBaselineCalculated = False
            showSelectedTestLocations()
            ComboBoxTestLocation.SelectedItem = selectedTestLocation
        End If
        _testLocName = selectedTestLocation


        Dim idx As Integer = _leftTabControl.SelectedIndex
        ' _viewedTests maps the left tab index to the index of a control inside that tab page's
        ' first child. Its Tag holds the per-test attributes and is accessed late-bound, which
        ' Option Strict Off permits.
        Dim ixTest As Integer = _viewedTests(idx)
        'Set the current tab comboBox setting to be displayed when the tab is selected next
        _rightTabAttribs.testLocSelectedIndex = ComboBox.SelectedIndex
        ' The index is saved both on the right tab's attributes and on that control's Tag, so the
        ' location filter can be restored when the tab is selected again.
        _leftTabControl.Controls(idx).Controls(0).Controls(ixTest).Tag.testLocSelectedIndex = ComboBox.SelectedIndex

        setCurrentTestTypeCount(_rightTabAttribs, 0)
    End Sub

    ''' <summary>
    ''' Makes every column of the sender's first sheet visible, which undoes any location filter.
    ''' </summary>
    Private Sub showAllTestLocations()
        Dim localFarPointSpread As FarPoint.Win.Spread.FpSpread = CType(_memberSpreadSender, FarPoint.Win.Spread.FpSpread)
        For i As Integer = 0 To localFarPointSpread.Sheets(0).Columns.Count - 1
            localFarPointSpread.Sheets(0).Columns(i).Visible = True
        Next
    End Sub

    Private Sub showSelectedTestLocations()
        Dim localFarPointSpread As FarPoint.Win.Spread.FpSpread = CType(_memberSpreadSender, FarPoint.Win.Spread.FpSpread)
        For i As Integer = 0 To localFarPointSpread.Sheets(0).Columns.Count - 1
            ' Row 2 holds each column's test location. A column stays visible only when its
            ' trimmed text equals the chosen name exactly, case included. For example, with "Lab
            ' A" chosen, a column reading " Lab A " stays visible and one reading "lab a" is
            ' hidden.
            If localFarPointSpread.Sheets(0).GetText(2, i).Trim() = _testLocName.Trim Then
                localFarPointSpread.Sheets(0).Columns(i).Visible = True
            Else
                localFarPointSpread.Sheets(0).Columns(i).Visible = False
            End If
        Next
    End Sub

    Private Sub loadTechTypeComboBox(ByRef tech_class_dataset As DataSet)
        Dim qtt As QueryTestTech = New QueryTestTech()
        Dim tech_array_list As ArrayList = qtt.get_belmemex_tech_Groups(tech_class_dataset)

        LoadTechClassTypePanel(BelmemexTechClass.TECH_HISTORY)
    End Sub


    ''' <summary>
    ''' Prepares the current selection for a report drag. The boolean result and the generated drag
    ''' ID are discarded here.
    ''' </summary>
    Private Sub CopyEventForReports(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim object_drag_id As String = ""
        SetDragDropSpread(object_drag_id)
    End Sub

    ''' <summary>
    ''' Builds a detached copy of the sender spread's selection and publishes it to the shared
    ''' report drag-drop selection. object_drag_id is ByRef, so the caller receives the generated
    ''' ID. Returns False when there is no sender spread or when any step throws.
    ''' </summary>
    Private Function SetDragDropSpread(Optional ByRef object_drag_id As String = "") As Boolean
        Try
            Dim copiedSpread As FarPoint.Win.Spread.FpSpread = New FarPoint.Win.Spread.FpSpread
            ' Assigning Nothing to an Integer gives 0, so both counters start at zero.
            Dim selectedRowCnt As Integer = Nothing
            Dim selectedColCnt As Integer = Nothing
            Dim layoutRowTag As RowTag = Nothing
            Dim spreadSenderType As Global.belmemex.util.methodInterfaceObjects.BelmemexRefType
            Dim allRowsSelected As Boolean = False
            Dim allColsSelected As Boolean = False
            Dim activeSheetSelected As Boolean = False
            Dim selectedVisibleRowCount As Integer = 0
            Dim selectedVisibleColCount As Integer = 0

            If _memberSpreadSender Is Nothing Then Return False
            For Each y As FarPoint.Win.Spread.Model.CellRange In _memberSpreadSender.activeSheet.GetSelections
                ' Whole-row ranges count only the rows tagged HeaderInfo. For Row 3 with RowCount
                ' 3, rows 3 to 5 are checked; if rows 3 and 5 are HeaderInfo, both counters rise
                ' by 2.
                If (y.Column = -1 And y.ColumnCount = -1) Then
                    'ROW SELECTED
                    allRowsSelected = True
                    For iR As Integer = y.Row To (y.Row + y.RowCount - 1)
                        Dim layoutRow As RowTag = CType(_memberSpreadSender.Sheets(0).Rows(iR).tag, RowTag)
                        ' An untagged row inside a whole-row selection is not counted, and the
                        ' copy continues with the next row.
                        If Not layoutRow Is Nothing AndAlso layoutRow.rowType = RowType.HeaderInfo Then
                            selectedRowCnt += 1
                            selectedVisibleRowCount += 1
                        End If
                    Next
                ElseIf y.Row = -1 And y.RowCount = -1 Then
                    ' Whole-column ranges report Row and RowCount as -1, and their column counts
                    ' are summed.
                    allColsSelected = True
                    selectedColCnt += y.ColumnCount
                Else
                    'check for block selection
                    If Not _memberSpreadSender.ActiveSheet.GetSelection(0) Is Nothing Then
                        activeSheetSelected = True
                        selectedVisibleColCount += y.ColumnCount
                        For iR As Integer = y.Row To (y.Row + y.RowCount - 1)
                            layoutRowTag = CType(_memberSpreadSender.Sheets(0).Rows(iR).tag, RowTag)
                            If Not layoutRowTag Is Nothing AndAlso layoutRowTag.rowType = RowType.HeaderInfo Then
                                selectedVisibleRowCount += 1
                            End If
                        Next
                    End If
                End If
            Next
            ' Without a whole-row selection, the row count becomes the number of visible rows in
            ' the sheet.
            If Not allRowsSelected Then
                selectedRowCnt = 0
                For iR As Integer = 0 To _memberSpreadSender.Sheets(0).Rows.Count - 1
                    Dim vis As Boolean = _memberSpreadSender.Sheets(0).Rows(iR).Visible
                    If vis Then
                        selectedRowCnt += 1
                    End If
                Next
            End If

            ' Likewise, without a whole-column selection, the column count becomes the number of
            ' visible columns.
            If Not allColsSelected Then
                selectedColCnt = 0
                For iC As Integer = 0 To _memberSpreadSender.Sheets(0).Columns.Count - 1
                    Dim vis As Boolean = _memberSpreadSender.Sheets(0).Columns(iC).Visible
                    If vis Then
                        selectedColCnt += 1
                    End If
                Next
            End If

            ' The block counts take over only when the selection has cell blocks and no whole rows
            ' or columns; mixed selections keep the counts above.
            If allRowsSelected = False And allColsSelected = False And activeSheetSelected = True Then
                selectedColCnt = selectedVisibleColCount
                selectedRowCnt = selectedVisibleRowCount
            End If
            ' The copy is built in a fixed order: rows and labels first, then columns, then hidden
            ' columns and rows are removed. The visibility set by the layout copy therefore
            ' decides which rows survive.
            copiedSpread = Me.CopySelectedSpreadsheetLayout(_memberSpreadSender, True, False, allRowsSelected, activeSheetSelected)
            AddColumnsToSheet(copiedSpread, _memberSpreadSender, allColsSelected, activeSheetSelected)
            RemoveNonVisibleColumns(copiedSpread)
            RemoveNonVisibleRows(copiedSpread)
            ' The ID joins a fixed prefix with the short time, so two drags made in the same
            ' minute get the same ID.
            object_drag_id = "TestHistorySpread_" & Now.ToShortTimeString

            ' The selected right tab's Tag must be a belmemexTechSummaryAttribs. Any other tag
            ' throws, and the function returns False before the shared drag-drop selection is
            ' touched.
            Dim objTest As belmemexTechSummaryAttribs = CType(_rightTabControl.SelectedTab.Tag, belmemexTechSummaryAttribs)
            ' The descriptor identifies the source: site, asset, the selected tab's test type,
            ' section and names, with fixed component and object-type values.
            spreadSenderType = New Global.belmemex.util.methodInterfaceObjects.BelmemexRefType
            spreadSenderType.ObjectID = "300000"
            spreadSenderType.SiteID = _assetOrgSiteVal
            spreadSenderType.AssetUUID = asset_UUID
            spreadSenderType.TestTypeID = objTest.test_type_id
            spreadSenderType.GMTEvent = ""
            spreadSenderType.SectionID = objTest.belmemex_as_sect_id
            spreadSenderType.ComponentID = "AssetManager"
            spreadSenderType.ObjectType = "spread"
            spreadSenderType.DisplayEventType = _assetName
            spreadSenderType.TestName = objTest.test_name
            spreadSenderType.SectionName = objTest.belmemex_as_sect_name

            ' Each visible copied row adds its RowTag to the dataset. A row that throws is skipped
            ' silently, so one bad tag does not stop the drag.
            Dim copiedSpreadDataSet As DataSet = CreatDragDropRowDataSet()
            Dim copiedRow As FarPoint.Win.Spread.Row = Nothing
            For Each copiedRow In copiedSpread.ActiveSheet.Rows
                Try
                    If copiedRow.Visible Then
                        Dim copiedRowTag As RowTag = copiedRow.Tag
                        AddRowToDragDropDataSet(copiedSpreadDataSet, copiedRowTag)
                    End If
                Catch ex As Exception
                End Try
            Next

            ' The shared selection is written only after every step above has succeeded, so a
            ' failure leaves the previous drag-drop contents in place.
            _ui.activeselection.reportitems_dragdrop.Spread = copiedSpread
            _ui.activeselection.reportitems_dragdrop.dragitemslist = spreadSenderType
            _ui.activeSelection.ReportItems_DragDrop.DragItemID = object_drag_id
            _ui.activeSelection.ReportItems_DragDrop.SpreadInfo = copiedSpreadDataSet
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Creates a new spread whose single sheet holds the original's rows, with their alignment,
    ''' height, tag and visibility. When row_header is True, it adds one column holding the
    ''' row-header labels; data columns are added later by the caller.
    ''' </summary>
    Private Function CopySelectedSpreadsheetLayout(ByRef orig_fp_spread As FarPoint.Win.Spread.FpSpread, ByRef row_header As Boolean, ByRef col_header As Boolean, ByVal only_selected_rows As Boolean, ByVal block_selection As Boolean) As FarPoint.Win.Spread.FpSpread
        Try
            Dim new_fp_spread As FarPoint.Win.Spread.FpSpread = New FarPoint.Win.Spread.FpSpread
            Dim new_sheet As FarPoint.Win.Spread.SheetView = New FarPoint.Win.Spread.SheetView
            ' The copy's name is the original's name with "c" in front.
            new_fp_spread.Name = "c" & orig_fp_spread.Name
            Dim orig_sheet As FarPoint.Win.Spread.SheetView = orig_fp_spread.ActiveSheet
            new_fp_spread.Sheets.Add(new_sheet)
            new_sheet.RowCount = orig_sheet.RowCount
            If row_header = True Then
                new_sheet.ColumnCount = 1
            Else
                new_sheet.ColumnCount = 0
            End If
            For iR As Integer = 0 To new_sheet.RowCount - 1
                new_sheet.Rows(iR).VerticalAlignment = orig_sheet.Rows(iR).VerticalAlignment
                new_sheet.Rows(iR).HorizontalAlignment = orig_sheet.Rows(iR).HorizontalAlignment
                ' In whole-row or block mode, only rows tagged HeaderInfo keep their original
                ' visibility and all other rows start hidden. Otherwise, visibility is copied as
                ' it is.
                If only_selected_rows = True Then
                    Dim layoutRowTag As RowTag = CType(orig_sheet.Rows(iR).Tag, RowTag)

                    If Not layoutRowTag Is Nothing Then
                        If layoutRowTag.rowType = RowType.HeaderInfo Then
                            new_sheet.Rows(iR).Visible = orig_sheet.Rows(iR).Visible
                        Else
                            new_sheet.Rows(iR).Visible = False
                        End If
                    Else
                        new_sheet.Rows(iR).Visible = False
                    End If
                ElseIf block_selection = True Then
                    Dim layoutRowTag As RowTag = CType(orig_sheet.Rows(iR).Tag, RowTag)
                    If Not layoutRowTag Is Nothing Then
                        If layoutRowTag.rowType = RowType.HeaderInfo Then
                            new_sheet.Rows(iR).Visible = orig_sheet.Rows(iR).Visible
                        Else
                            new_sheet.Rows(iR).Visible = False
                        End If
                    Else
                        new_sheet.Rows(iR).Visible = False
                    End If
                Else
                    new_sheet.Rows(iR).Visible = orig_sheet.Rows(iR).Visible
                End If

                new_sheet.Rows(iR).Height = orig_sheet.Rows(iR).Height
                ' The copied rows hold the same RowTag objects as the original rows, and the
                ' dataset step later reads them.
                new_sheet.Rows(iR).Tag = orig_sheet.Rows(iR).Tag
                If row_header = True Then
                    new_sheet.Cells(iR, 0).Text = orig_sheet.RowHeader.Rows(iR).Label
                    new_sheet.Cells(iR, 0).VerticalAlignment = CellVerticalAlignment.Center
                    new_sheet.Cells(iR, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                    ' Column 0's centering and width are set once, on the first row, with the
                    ' width taken from the original row header.
                    If iR = 0 Then
                        new_sheet.Columns(0).VerticalAlignment = CellVerticalAlignment.Center
                        new_sheet.Columns(0).HorizontalAlignment = CellHorizontalAlignment.Center
                        new_sheet.Columns(0).Width = orig_sheet.RowHeader.Columns(0).Width
                    End If
                End If
            Next
            Dim sel() As FarPoint.Win.Spread.Model.CellRange = orig_fp_spread.ActiveSheet.GetSelections
            ' Selected rows are then forced visible, even if they were hidden or untagged in the
            ' original. For example, with row 0 a visible HeaderInfo row and rows 5 to 6 selected,
            ' the copy shows rows 0, 5 and 6.
            If only_selected_rows = True Then
                For Each y As FarPoint.Win.Spread.Model.CellRange In sel
                    If (y.Column = -1 And y.ColumnCount = -1) Then
                        'ROW SELECTED
                        For iR As Integer = y.Row To (y.Row + y.RowCount - 1)
                            new_sheet.Rows(iR).Visible = True
                        Next
                    End If
                Next
            ElseIf block_selection = True Then
                ' In block mode the rows of every range are shown. A whole-column range has Row -1
                ' and RowCount -1, so its loop from -1 to -3 does not run.
                For Each y As FarPoint.Win.Spread.Model.CellRange In sel
                    For iR As Integer = y.Row To (y.Row + y.RowCount - 1)
                        new_sheet.Rows(iR).Visible = True
                    Next
                Next
            End If

            ' Both headers are hidden; when row labels were requested, they are already in column
            ' 0.
            new_sheet.RowHeader.Visible = False
            new_sheet.ColumnHeader.Visible = False
            Return new_fp_spread
        Catch ex As Exception
            ' Errors are rethrown so that SetDragDropSpread's handler returns False.
            Throw ex
        End Try
    End Function
End Class
End Namespace
