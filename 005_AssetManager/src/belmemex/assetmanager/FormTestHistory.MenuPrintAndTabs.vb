' Menu handlers, printing, spread trimming and tab building for the test history form. Most menu
' clicks forward to other members of the form, and the two print items share print, which trims
' the drag-drop spread and its data to _maxSpreadRows and _maxSpreadCols before handing them to
' _report. loadTabControl builds one left tab per section group, and each holds an inner tab
' control with one page per test. Within a section only the first test page is filled with data at
' once; the rest start as blank workbooks that loadInnerTabControl fills when selected, tracked by
' rightTabPageLoaded. _rightTabAttribs holds the attributes of the test page in use and is read by
' the date selection and reload paths.
Imports System.Drawing
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Data.SqlClient
Imports AssetManager.UserInterface
Imports belmemex.Interfaces
Imports belmemex.util
Imports System.Collections.Generic
Imports AssetManager.belmemex.util
Imports AssetManager.Spread
Imports belmemex.util.methodInterfaceObjects

Namespace belmemex.assetmanager
Partial Public Class FormTestHistory
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens the SCM configuration for one test column, which needs a spread that has already been
    ''' clicked (_memberSpreadSender) and a selection of exactly one column with a non-negative
    ''' start index.
    ''' </summary>
    Private Sub MenuItemSCMConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If _memberSpreadSender Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Column"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Only the first selection range is checked; any further ranges the user selected are
        ' ignored.
        Dim rangeCell As CellRange = _memberSpreadSender.ActiveSheet.GetSelection(0)
        Dim isInvalidTest As Boolean = False

        If rangeCell Is Nothing Then
            isInvalidTest = True
        Else
            If rangeCell.Column < 0 Then
                isInvalidTest = True
            End If
        End If

        If Not isInvalidTest Then
            ' Each column holds one test, so a range wider than one column means several tests and
            ' is rejected before anything opens.
            If rangeCell.ColumnCount > 1 Then
                MessageBox.Show(MultiLang.Translate("Please select only one Test"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Me.showSelectedColumnSCMConfig(rangeCell.Column)

        Else
            MessageBox.Show(MultiLang.Translate("Please select a valid test."), MultiLang.Translate("View Raw Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    ''' <summary>
    ''' Lets the user choose an end date, then reloads the current test page up to that date;
    ''' closing the dialog without picking a date leaves everything unchanged.
    ''' </summary>
    Private Sub MenuItemTestSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The mode string passed to the date dialog is "3" unless the form is in _nonEac mode,
        ' where it stays "0".
        Dim all_tests_or_from_last_baseline As String = "0"
        If Not _nonEac Then
            all_tests_or_from_last_baseline = "3"
        End If

        Dim formDate As New FormTestHistoryDateSelection()
        formDate.formInitialize(_references, _assetUUIDVal, _belmemexASSectIDLocalCopy, all_tests_or_from_last_baseline, _testTypeIDLocalCopy)
        formDate.ShowDialog()
        If formDate.DATE_PICKED Then
            ' The picked end date is stored on _rightTabAttribs in both GMT and display form, and
            ' the panel is refreshed from those attributes.
            _rightTabAttribs.maxDateSet = True
            _rightTabAttribs.maxDateValue = formDate.GMT_END_DATE
            _rightTabAttribs.maxDateDisplayValue = formDate.DISPLAY_END_DATE
            setMaxDatePanel(_rightTabAttribs)
            _rightTabAttribs.max_gmt = formDate.GMT_END_DATE

            ' The date list and the cached process-layer test object for this test type and
            ' section are both cleared before the reload, so the reload does not start from the
            ' earlier date range.
            _dateList = Nothing
            RemoveProcessLayerTestObject(CInt(_testTypeIDLocalCopy), CInt(_belmemexASSectIDLocalCopy))
            addDataToWorkBook(_rightTabAttribs.spreadRef, _assetOrgSiteVal, _assetUUIDVal, _rightTabAttribs, True, True)
        End If

    End Sub

    Private Sub Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        deleteSelectedTest()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ComposeDiagnosticMessage()
    End Sub

    ''' <summary>
    ''' Looks up the "Messaging" component by name and calls its late-bound methodInterface with a
    ''' request describing the current asset, section and test type. Any exception, including a
    ''' missing component, is swallowed, so on failure the menu item quietly does nothing.
    ''' </summary>
    Private Sub ComposeDiagnosticMessage()

        Dim componentRef As Object
        Dim lcMethodDiag As New composeDiagnosticMsg

        Try

            componentRef = _references.GetComponentRef("Messaging")

            lcMethodDiag.AssetOrgSite = _assetOrgSiteVal
            lcMethodDiag.MsgTypeId = 1
            lcMethodDiag.BelmemexAssetSectionId = _belmemexASSectIDLocalCopy
            lcMethodDiag.TestTypeID = _testTypeIDLocalCopy
            lcMethodDiag.AssetName = _assetName
            lcMethodDiag.AssetUUID = _assetUUIDVal
            ' componentRef is typed Object, so this call is resolved at run time by name.
            componentRef.methodInterface("composeDiagnosticMsg", lcMethodDiag)

        Catch ex As Exception

        End Try

    End Sub


    Private Sub saveExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveToExcel()
    End Sub


    Private Sub Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Refresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RefreshTests(True)
    End Sub


    Private Sub Asset_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ViewAssetWarnings()
    End Sub

    Private Sub Global_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ViewGlobalWarnings()
    End Sub

    Private Sub Model_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ViewModelWarnings()
    End Sub

    Private Sub MenuItemAllTests_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ViewAllTests(sender)
    End Sub

    Private Sub MenuItemFromLastBaseline_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ViewFromLastBaseline(sender)
    End Sub


    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(True)
    End Sub

    'printButton
    Private Sub print(ByVal is_preview As Boolean)
        ' If a spread has been clicked, SetDragDropSpread first refreshes the drag-drop report
        ' items from it, so the report reflects the spread the user last worked in.
        Try

            If _memberSpreadSender IsNot Nothing Then

                Dim location_name As String = ""
                SetDragDropSpread(location_name)

            End If

            ' Without a drag-drop spread there is nothing to report, so the user is told and
            ' printing stops here.
            If _ui.activeselection.reportitems_dragdrop.Spread Is Nothing Then
                MessageBox.Show(MultiLang.Translate("No test data for selected asset and test."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Dim frPrintSpread As New FpSpread
            Dim buildDataSet As New DataSet 'build this back up so print routine does not have to be rewrittens
            If _ui.activeselection.reportitems_dragdrop.Spread Is Nothing Then
                frPrintSpread = Me.TrimSpread(_memberSpreadSender)
            Else
                ' TrimSpread removes rows and columns from the spread it is given and returns that
                ' same object, so the drag-drop spread itself is shortened, not a copy.
                frPrintSpread = Me.TrimSpread(_ui.activeselection.reportitems_dragdrop.spread)
                buildDataSet = Me.TrimData(_ui.activeselection.reportitems_dragdrop.spreadinfo)
            End If

            ' Every cell of the trimmed sheet gets a 1-pixel light gray border; the same spread is
            ' then passed to the report, so the border appears in the output.
            frPrintSpread.ActiveSheet.Cells(0, 0, frPrintSpread.ActiveSheet.RowCount - 1, frPrintSpread.ActiveSheet.ColumnCount - 1).Border = New LineBorder(Color.LightGray, 1)

            ' The nameplate spread is expected as the first control inside the single panel that
            ' loadNamePlatePanel puts in PanelNamePlate; any other layout makes the cast throw and
            ' lands in the catch below.
            Dim SampleSpread As FpSpread = DirectCast(PanelNamePlate.Controls(0).Controls(0), FpSpread)
            Dim lcDataSet As DataSet = AddReportInfo(frPrintSpread.ActiveSheet.ColumnCount - 1)

            _report.showHistoryChartReport(SampleSpread, _ui.activeselection.reportitems_dragdrop.spread, lcDataSet, is_preview)

        Catch ex As Exception
            ' Every failure in the print path, including the cast and trimming errors, is reported
            ' to the user the same way.
            MessageBox.Show(MultiLang.Translate("Invalid Selection"), MultiLang.Translate("Print"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    ''' <summary>
    ''' Returns a copy of the dataset whose "DragDrop" table keeps at most _maxSpreadRows rows,
    ''' leaving the incoming dataset untouched. Rows are deleted from the end, so with 30 rows and
    ''' _maxSpreadRows of 25 the loop deletes indices 29 down to 25 and 25 rows remain. A dataset
    ''' without that table comes back as an unchanged copy.
    ''' </summary>
    Function TrimData(ByVal incoming_dataset As DataSet) As dataset
        Dim lcDataSet As New DataSet
        Dim lkLastGoodRow As Int16 = 24
        Dim lkCurrentRow As Int16 = 0

        lcDataSet = incoming_dataset.Copy

        If Not lcDataSet.Tables("DragDrop") Is Nothing Then
            lkCurrentRow = lcDataSet.Tables("DragDrop").Rows.Count - 1
            While lkCurrentRow > _maxSpreadRows - 1
                lcDataSet.Tables("DragDrop").Rows(lkCurrentRow).Delete()
                lkCurrentRow -= 1
            End While
            ' Delete only marks rows; AcceptChanges removes them for good, so Rows.Count
            ' afterwards matches the trimmed size.
            lcDataSet.Tables("DragDrop").AcceptChanges()
        End If

        Return lcDataSet
    End Function


    ''' <summary>
    ''' Shrinks the passed spread in place to at most _maxSpreadRows rows and _maxSpreadCols columns
    ''' and returns the same spread. Any exception is thrown again to the caller.
    ''' </summary>
    Public Function TrimSpread(ByVal fp_spread As FarPoint.Win.Spread.FpSpread) As FarPoint.Win.Spread.FpSpread
        Try

            Dim lkRowCount As Integer
            Dim lkColumnCount As Integer
            lkRowCount = fp_spread.ActiveSheet.Rows.Count
            If lkRowCount > _maxSpreadRows Then
                ' The block removed starts at index _maxSpreadRows - 1: with 30 rows and a limit
                ' of 25, rows 24 to 28 go, leaving rows 0 to 23 plus the original last row, 25 in
                ' all.
                fp_spread.ActiveSheet.Rows.Remove(_maxSpreadRows - 1, lkRowCount - _maxSpreadRows)
            End If

            lkColumnCount = fp_spread.ActiveSheet.Columns.Count
            If lkColumnCount > _maxSpreadCols Then
                ' Columns are removed from the left, just after the fixed columns. Column 0 is
                ' always kept, and column 1 is kept as well when cell (4,1) reads "baseline" in
                ' any letter case. With 40 columns and a limit of 30, ten columns are removed
                ' starting at index 2 or 1.
                If fp_spread.ActiveSheet.Cells(4, 1).Text.ToLower = "baseline" Then
                    fp_spread.ActiveSheet.Columns.Remove(2, lkColumnCount - _maxSpreadCols)
                Else
                    fp_spread.ActiveSheet.Columns.Remove(1, lkColumnCount - _maxSpreadCols)
                End If
            End If

            Return fp_spread
        Catch exp As Exception
            Throw exp

        End Try

    End Function


    ''' <summary>
    ''' Inserts a new column at copy_col_index in the target sheet, shifting later columns right,
    ''' and copies column-level visibility, alignment and width, then the per-cell settings of the
    ''' first row_count rows.
    ''' </summary>
    Public Sub CopyColumnToSheet(ByVal original_sheet_view As SheetView,
                                ByRef copy_sheet_view As SheetView,
                                ByVal original_col_index As Integer,
                                ByVal copy_col_index As Integer,
                                ByVal row_count As Integer)

        copy_sheet_view.Columns.Add(copy_col_index, 1)
        copy_sheet_view.Columns(copy_col_index).Visible = original_sheet_view.Columns(original_col_index).Visible
        copy_sheet_view.Columns(copy_col_index).VerticalAlignment = original_sheet_view.Columns(original_col_index).VerticalAlignment
        copy_sheet_view.Columns(copy_col_index).HorizontalAlignment = original_sheet_view.Columns(original_col_index).HorizontalAlignment
        copy_sheet_view.Columns(copy_col_index).Width = original_sheet_view.Columns(original_col_index).Width

        'go for each row
        For lkCopyRowIndex = 0 To row_count - 1
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).CellType = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).CellType
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).ColumnSpan = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).ColumnSpan
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).RowSpan = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).RowSpan
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).BackColor = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).BackColor
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).Border = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).Border
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).ForeColor = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).ForeColor
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).Tag = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).Tag
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).Text = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).Text
            ' Value is assigned after Text, so the copied value is what the target cell ends up
            ' holding.
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).Value = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).Value
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).HorizontalAlignment = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).HorizontalAlignment
            copy_sheet_view.Cells(lkCopyRowIndex, copy_col_index).VerticalAlignment = original_sheet_view.Cells(lkCopyRowIndex, original_col_index).VerticalAlignment

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the nameplate area from the asset summary list for the current site and asset; the
    ''' old content is cleared first so only one nameplate panel is ever present, which print relies
    ''' on.
    ''' </summary>
    Private Sub loadNamePlatePanel()

        Dim math As Integer
        Dim labAsPanel As System.Windows.Forms.Panel
        Dim labAsData As DataSet = _pdo.getBelmeMexAssetSummaryList(_assetOrgSiteVal, _assetUUIDVal)
        PanelNamePlate.Controls.Clear()

        math = General.convertRGBStringToInteger(_lcColorCodeLocalCopy)

        labAsPanel = global.belmemex.util.Spreads.CreateNamePlatePanel(_ui, labAsData, False, True, True, , , assetSummaryPanel)
        labAsPanel.DockPadding.Left = 10
        PanelNamePlate.Controls.Add(labAsPanel)
        labAsPanel.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Builds the left section tabs and their inner test tabs from the section dataset, after
    ''' dropping drive-enabled sections when the asset has no drives. The first test page of the
    ''' first section is the one selected and used as the reference page for the date panel, test
    ''' count and active selection.
    ''' </summary>
    Private Sub loadTabControl(ByRef belmemex_as_sect_dataset As DataSet)  'loads both left and right tab page

        Dim QueryTech As New QueryTestTech
        Dim assetsectionsDataSet As DataSet = getAssetSectionsFromDatasetBasedOnAssetDrive()
        Dim belmemex_as_sect_group As ArrayList = QueryTech.get_belmemex_as_sect_name_Groups(belmemex_as_sect_dataset, assetsectionsDataSet, _comboSelection)
        Dim isFristTab As Boolean = True
        ' makeReference is true only until the first test page of the first section has been
        ' built, so only that page updates the test location and the reference state.
        Dim makeReference As Boolean = isFristTab

        ' The previous left tab control is taken out of Panel2 before a new one is added, so
        ' reloading does not stack tab controls.
        Panel2.Controls.Remove(_leftTabControl)
        _leftTabControl = New TabControl
        _leftTabControl.Alignment = TabAlignment.Left
        _leftTabControl.Dock = DockStyle.Fill
        _leftTabControl.Show()
        Panel2.Controls.Add(_leftTabControl)

        AddHandler _leftTabControl.Click, AddressOf leftTabControl_SelectedIndexChanged

        ' _viewedTests gets one zero entry per section group; with no groups it becomes an empty
        ' array.
        ReDim _viewedTests(belmemex_as_sect_group.Count - 1)
        Dim lkViewedTestsArrayIndex As Int32 = 0

        Dim rt As TabControl = Nothing ' returned when the top tab sheets are built

        For Each as_sect_name_Group As belmemexTechSummaryAttribs In belmemex_as_sect_group
            _viewedTests(lkViewedTestsArrayIndex) = 0
            lkViewedTestsArrayIndex += 1

            _tabPageLeft = New System.Windows.Forms.TabPage(as_sect_name_Group.belmemex_as_sect_name)
            _tabPageLeft.Tag = as_sect_name_Group

            ' Each section gets its own inner tab control; the field is overwritten on every pass
            ' and put back to the first section's control after the loop.
            _rightTabControl = New TabControl
            AddHandler _rightTabControl.Click, AddressOf innerTabControl_SelectedIndexChanged

            Dim map_name_List As ArrayList = QueryTech.get_test_name_List(belmemex_as_sect_dataset, as_sect_name_Group.belmemex_as_sect_id, as_sect_name_Group.belmemex_tech_class_id, _ui)
            _rightTabControl.Alignment = TabAlignment.Top
            _rightTabControl.Dock = DockStyle.Fill
            Dim isFirstRightTabLoaded As Boolean = True

            For Each map_name_Rec As belmemexTechSummaryAttribs In map_name_List

                Dim lcTabPageRight As New System.Windows.Forms.TabPage(map_name_Rec.test_name)
                lcTabPageRight.Dock = DockStyle.Fill

                If isFirstRightTabLoaded Then ' build the spread gui with the data from the first test for specific asset

                    ' These are reset before every spread that is built with data, so each first
                    ' test page starts its load from the same state.
                    _firstNumTestsRunOnce = False
                    _dateList = Nothing

                    If Not _formInitFromNonTestHistoryButton Then
                        ' Technology class "1" switches on _nonEac unless the form was opened from
                        ' outside the test history button; nothing in this loop switches it off
                        ' again.
                        If map_name_Rec.belmemex_tech_class_id = "1" Then
                            _nonEac = True
                        End If
                    End If

                    _scmConfigmenuItem.Enabled = Not _nonEac
                    ' The first test page of every section is loaded with data right away through
                    ' buildSpreadSheetGui.
                    _rightTabControl.Controls.Add(buildSpreadSheetGui(lcTabPageRight, map_name_Rec, makeReference))

                    If map_name_Rec.dataButtonSelected Then
                        _rawDataMenuItem.Enabled = True
                    Else
                        _rawDataMenuItem.Enabled = False
                    End If

                    If makeReference Then
                        selectFirstItemInSpread(map_name_Rec)
                        setMaxDatePanel(map_name_Rec)
                        setCurrentTestTypeCount(map_name_Rec, map_name_Rec.numberOfTests)
                        setActiveSelection(map_name_Rec)

                        _rightTabAttribs = map_name_Rec

                        'HERE I TAKE THE TESTTYPENAME OUT OF THE COMBOBOX
                        If Not String.IsNullOrEmpty(ComboBoxTestLocation.Text) Then
                            _testLocName = ComboBoxTestLocation.Text
                        End If
                        makeReference = False

                    End If
                Else ' build a blank workbook
                    ' Later pages start blank; only buildSpreadSheetGui marks pages as loaded
                    ' here, so these are filled by loadInnerTabControl when first selected.
                    _rightTabControl.Controls.Add(buildBlankWorkBook(map_name_Rec, lcTabPageRight))
                End If

                ' Runs for every page, blank or loaded, using that test's numberOfTests.
                ScrollFirstColumnIntoView(map_name_Rec, lcTabPageRight)
                isFirstRightTabLoaded = False
            Next

            _tabPageLeft.Controls.Add(_rightTabControl)
            _leftTabControl.TabPages.Add(_tabPageLeft)

            If isFristTab Then
                rt = _rightTabControl
                isFristTab = False
            End If

        Next

        ' Restores the first section's inner tab control so _rightTabControl matches the left tab
        ' selected at index 0.
        _rightTabControl = rt
        ChangeSelectedIndexAndTriggerEvent(0)
    End Sub

    ''' <summary>
    ''' When the asset has no drives, sections flagged drive_enabled='1' are dropped. Select returns
    ''' a separate array, so removing rows while looping over it does not disturb the iteration.
    ''' </summary>
    Private Function getAssetSectionsFromDatasetBasedOnAssetDrive() As DataSet
        Dim assetsectionsDataSet As DataSet = _pdo.getBelmeMexSectionsByAssetList("", _assetUUIDVal)
        Dim drivesOnAssetDataSet As DataSet = _pdo.getDriveOnAsset(_assetUUIDVal)
        If drivesOnAssetDataSet.Tables(0).Rows.Count = 0 Then
            For Each dRow As DataRow In assetsectionsDataSet.Tables(0).Select("drive_enabled='1'")
                assetsectionsDataSet.Tables(0).Rows.Remove(dRow)
            Next
        End If
        Return assetsectionsDataSet
    End Function

    ''' <summary>
    ''' The handler is detached while the index is set and then called once directly. This gives
    ''' exactly one run, even when the index already equals new_index and no event would fire.
    ''' </summary>
    Private Sub ChangeSelectedIndexAndTriggerEvent(ByVal new_index As Int32)
        RemoveHandler _leftTabControl.SelectedIndexChanged, AddressOf leftTabControl_SelectedIndexChanged
        _leftTabControl.SelectedIndex = new_index
        AddHandler _leftTabControl.SelectedIndexChanged, AddressOf leftTabControl_SelectedIndexChanged
        leftTabControl_SelectedIndexChanged(_leftTabControl, EventArgs.Empty)
    End Sub

    Private Sub innerTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        TestSelectionChanged(sender)
    End Sub

    ''' <summary>
    ''' Scrolls the test's spread so the column two before numberOfTests sits at the left edge. For
    ''' example, 10 tests give column 8, and 2 or fewer give column 0. Errors, such as a page
    ''' without controls, are shown through Debug.DisplayError and not thrown again.
    ''' </summary>
    Private Sub ScrollFirstColumnIntoView(ByVal right_tab_attribs As belmemexTechSummaryAttribs, ByVal top_tab_page As TabPage)
        Try
            Dim lkTargetCol As Integer = right_tab_attribs.numberOfTests
            Dim spreadTab As Object = top_tab_page.Controls(0)

            If lkTargetCol - 2 > 0 Then
                lkTargetCol -= 2
            Else
                lkTargetCol = 0
            End If
            spreadTab.ShowColumn(0, lkTargetCol, FarPoint.Win.Spread.HorizontalPosition.Left)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    Private Sub leftTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SectionTypeSelectionChanged(sender)
    End Sub

    ''' <summary>
    ''' Makes the selected test page current: it updates the raw data menu, _rightTabAttribs and the
    ''' active selection, and loads the page's data the first time it is shown. The test count is
    ''' set to 0 while loading and to numberOfTests afterwards; any exception ends in a single error
    ''' message.
    ''' </summary>
    Private Sub loadInnerTabControl(ByVal tab_object As Object, Optional ByVal selected_left_tab_number As Integer = -1)
        Try

            Dim lcTabPage As System.Windows.Forms.TabPage
            Dim lcTopTabPageAttribs As belmemexTechSummaryAttribs

            resetGmtToNothing()

            lcTabPage = tab_object.TabPages(tab_object.SelectedIndex())
            lcTopTabPageAttribs = lcTabPage.Tag
            ' A page without attributes in its Tag has nothing to load, so the method stops before
            ' touching any shared state.
            If lcTopTabPageAttribs Is Nothing Then
                Exit Sub
            End If

            If lcTopTabPageAttribs.dataButtonSelected Then
                _rawDataMenuItem.Enabled = True
            Else
                _rawDataMenuItem.Enabled = False
            End If

            _rightTabAttribs = lcTopTabPageAttribs
            setActiveSelection(lcTopTabPageAttribs)
            setCurrentTestTypeCount(lcTopTabPageAttribs, 0)

            ' A page loaded under a different _lcAALocalAs value is marked unloaded and its first
            ' sheet reset, so the block below reloads it with the current value.
            If lcTopTabPageAttribs.rightTabPageLoaded And lcTopTabPageAttribs.lc_aa_local_as <> _lcAALocalAs Then
                lcTopTabPageAttribs.rightTabPageLoaded = False
                lcTopTabPageAttribs.spreadRef.Sheets(0).Reset()
            End If

            If Not lcTopTabPageAttribs.rightTabPageLoaded Then
                Cursor.Current = Cursors.WaitCursor
                addDataToWorkBook(lcTopTabPageAttribs.spreadRef, _assetOrgSiteVal, _assetUUIDVal, lcTopTabPageAttribs, True, False)
                lcTopTabPageAttribs.rightTabPageLoaded = True
                Cursor.Current = Cursors.AppStarting
            End If

            selectFirstItemInSpread(lcTopTabPageAttribs)
            setMaxDatePanel(lcTopTabPageAttribs)
            setCurrentTestTypeCount(lcTopTabPageAttribs, lcTopTabPageAttribs.numberOfTests)

        Catch e As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in setting up the test tab."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the blank workbook for the page, marks it loaded in its Tag and fills it with data.
    ''' Because top_tab_page is ByRef, the caller's variable also ends up pointing at the page
    ''' buildBlankWorkBook returns.
    ''' </summary>
    Private Function buildSpreadSheetGui(ByRef top_tab_page As System.Windows.Forms.TabPage, ByVal right_tab_attribs As belmemexTechSummaryAttribs, ByVal upDate_test_loc As Boolean) As TabPage

        top_tab_page = buildBlankWorkBook(right_tab_attribs, top_tab_page)

        top_tab_page.Tag.rightTabPageLoaded = True
        ' _plTestPACKAGE is cleared before each load.
        _plTestPACKAGE = Nothing
        addDataToWorkBook(right_tab_attribs.spreadRef, _assetOrgSiteVal, _assetUUIDVal, right_tab_attribs, upDate_test_loc, False)
        Return top_tab_page
    End Function

End Class
End Namespace
