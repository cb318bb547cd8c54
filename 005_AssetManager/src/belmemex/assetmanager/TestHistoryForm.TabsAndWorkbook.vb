' Builds and drives a two-level tab view of one asset's test history. A left-aligned tab control
' has one page per section, each page holds a top tab control with one page per test, and each
' test page carries a spreadsheet. loadTabControl creates every page and blank sheet up front but
' fills only the first test of each section; other sheets are filled on first click through
' loadInnerTabControl, which checks the rightTabPageLoaded flag so a sheet is not filled twice.
' The attributes object in each test page's Tag is the shared state: it holds the spreadsheet
' reference and the loaded flag, and it is copied into _rightTabAttribs and the active selection
' whenever a tab is chosen. Selection and deletion both identify a test by the value stored in the
' Tag of row 0 of its sheet column.
Imports FarPoint.Win.Spread
Imports ZenroLin.Simplified
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class TestHistoryForm
    Inherits Form
    Implements IFormStackable


    ''' <summary>
    ''' Inserts one new column at copyColIndex in copy and reproduces a column of original in it. It
    ''' copies the column-level visibility, alignment and width first, then, for rows 0 to rowcount
    ''' - 1, each cell's type, spans, colors, border, tag, text, value and alignment. Rows at or
    ''' past rowcount get no cell settings. Existing columns of copy at and after copyColIndex move
    ''' one place right, so two calls with copyColIndex = 2 leave the second copy at 2 and the first
    ''' at 3.
    ''' </summary>
    Public Sub CopyColumnToSheet(ByVal original As SheetView, ByRef copy As SheetView,
                                         ByVal originalColIndex As Integer, ByVal copyColIndex As Integer, ByVal rowcount As Integer)

        copy.Columns.Add(copyColIndex, 1)
        copy.Columns(copyColIndex).Visible = original.Columns(originalColIndex).Visible
        copy.Columns(copyColIndex).VerticalAlignment = original.Columns(originalColIndex).VerticalAlignment
        copy.Columns(copyColIndex).HorizontalAlignment = original.Columns(originalColIndex).HorizontalAlignment
        copy.Columns(copyColIndex).Width = original.Columns(originalColIndex).Width

        For i As Integer = 0 To rowcount - 1
            copy.Cells(i, copyColIndex).CellType = original.Cells(i, originalColIndex).CellType
            copy.Cells(i, copyColIndex).ColumnSpan = original.Cells(i, originalColIndex).ColumnSpan
            copy.Cells(i, copyColIndex).RowSpan = original.Cells(i, originalColIndex).RowSpan
            copy.Cells(i, copyColIndex).BackColor = original.Cells(i, originalColIndex).BackColor
            copy.Cells(i, copyColIndex).Border = original.Cells(i, originalColIndex).Border
            copy.Cells(i, copyColIndex).ForeColor = original.Cells(i, originalColIndex).ForeColor
            copy.Cells(i, copyColIndex).Tag = original.Cells(i, originalColIndex).Tag
            copy.Cells(i, copyColIndex).Text = original.Cells(i, originalColIndex).Text
            ' Value is assigned after Text, so where both are set the copied Value is what the
            ' cell ends up holding.
            copy.Cells(i, copyColIndex).Value = original.Cells(i, originalColIndex).Value
            copy.Cells(i, copyColIndex).HorizontalAlignment = original.Cells(i, originalColIndex).HorizontalAlignment
            copy.Cells(i, copyColIndex).VerticalAlignment = original.Cells(i, originalColIndex).VerticalAlignment
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the whole section/test tab tree from ds and the asset's section list. Every test
    ''' page gets a spreadsheet, but only the first test of each section is filled right away. The
    ''' very first test overall also sets the raw data button, the active selection,
    ''' _rightTabAttribs and the test location name. It is the only sheet built with UpDateTestLoc
    ''' True.
    ''' </summary>
    Private Sub loadTabControl(ByRef ds As DataSet)
        Dim qt As New QueryTestTech
        Dim oTestScalar_dt As DataSet = _pdo.getBelmeMexSectionsByAssetList(AssetOrgSite, AssetUUID)
        Dim tabSections As Collections.ArrayList = qt.get_belmemex_as_sect_name_Groups(ds, oTestScalar_dt, _comboSelection)
        Dim isFirstTab As Boolean
        Dim isFirstSection As Boolean
        Dim sectionIndex As Integer
        Dim firstRightTabControl As TabControl = Nothing
        isFirstTab = True
        isFirstSection = True

        ' rebuild the left (section) tab control
        Panel2.Controls.Remove(_leftTabControl)
        ' The old control was removed from Panel2 just before this, so repeated calls replace the
        ' tab tree instead of stacking controls.
        _leftTabControl = New TabControl()
        _leftTabControl.Alignment = TabAlignment.Left
        _leftTabControl.Dock = DockStyle.Fill
        _leftTabControl.Show()
        Panel2.Controls.Add(_leftTabControl)
        ' The handler is attached to Click, not SelectedIndexChanged, so selection changes made in
        ' code do not run it.
        AddHandler _leftTabControl.Click, AddressOf leftTabControl_SelectedIndexChanged

        ' Holds one entry per section, remembering the index of the last test tab viewed in it.
        ' Each entry starts at 0, the test that this method fills.
        ReDim _viewedTests(tabSections.Count - 1)
        sectionIndex = 0

        For Each sectionAttribs As belmemexTechSummaryAttribs In tabSections
            _viewedTests(sectionIndex) = 0
            sectionIndex = sectionIndex + 1
            _tabPageLeft = New TabPage(sectionAttribs.belmemex_as_sect_name)
            _tabPageLeft.Tag = sectionAttribs
            _rightTabControl = New TabControl()
            AddHandler _rightTabControl.Click, AddressOf innerTabControl_SelectedIndexChanged
            Dim testNames As Collections.ArrayList = qt.get_test_name_List(ds, CInt(sectionAttribs.belmemex_as_sect_id), CInt(sectionAttribs.belmemex_tech_class_id), _ui)
            _rightTabControl.Alignment = TabAlignment.Top
            _rightTabControl.Dock = DockStyle.Fill
            Dim isFirstTest As Boolean = True

            For Each testAttribs As belmemexTechSummaryAttribs In testNames
                Dim tabPageTop As New TabPage(testAttribs.test_name)
                tabPageTop.Dock = DockStyle.Fill
                ' The first test of each section gets a filled sheet. The others get empty sheets
                ' with rightTabPageLoaded False, which loadInnerTabControl fills on first click.
                If isFirstTest Then
                    ' only the first test of each section is filled with data right away
                    _rightTabControl.Controls.Add(buildSpreadSheetGui(tabPageTop, testAttribs, isFirstTab))
                    ' isFirstTab is shared across all sections, so this branch runs once, for the
                    ' first test of the first section, making it the initial selection.
                    If isFirstTab Then
                        If testAttribs.dataButtonSelected Then
                            _rawDataButton.Enabled = True
                        Else
                            _rawDataButton.Enabled = False
                        End If
                        selectFirstItemInSpread(testAttribs)
                        setActiveSelection(testAttribs)
                        _rightTabAttribs = testAttribs
                        If Not String.IsNullOrEmpty(ComboBoxTestLocation.Text) Then _testLocName = ComboBoxTestLocation.Text
                        isFirstTab = False
                    End If
                Else
                    _rightTabControl.Controls.Add(buildBlankWorkBook(testAttribs, tabPageTop, AssetOrgSite, AssetUUID))
                End If
                ' Runs for every test page, filled or empty. Failures are reported inside
                ' ScrollFirstColumnIntoView and do not stop the build.
                ScrollFirstColumnIntoView(testAttribs, tabPageTop)
                isFirstTest = False
            Next

            _tabPageLeft.Controls.Add(_rightTabControl)
            _leftTabControl.TabPages.Add(_tabPageLeft)
            If isFirstSection Then
                firstRightTabControl = _rightTabControl
                isFirstSection = False
            End If
        Next

        ' Leaves the first section's test tab control current, matching the left tab control's
        ' initial page and the selection set above.
        _rightTabControl = firstRightTabControl
    End Sub

    ''' <summary>
    ''' Click handler for each section's test tab control. The flags are reset so baseline and test
    ''' count are worked out again for the newly shown test. _memberSpreadSender and the drag-drop
    ''' spread are cleared before loading so nothing from the previous tab lingers;
    ''' loadInnerTabControl normally sets _memberSpreadSender again through selectFirstItemInSpread.
    ''' </summary>
    Private Sub innerTabControl_SelectedIndexChanged(sender As Object, e As EventArgs)

        _isBaselineCalculated = True
        _firstNumTestsRunOnce = True

        ' reset the memberSpreadSender
        _memberSpreadSender = Nothing

        ' reset the signal related to drag and drop to nothing
        _ui.activeselection.reportitems_dragdrop.Spread = Nothing

        ' loads the new inner tab control with the spread sheet           
        loadInnerTabControl(sender)
        ' Records the shown test for the current section so leftTabControl_SelectedIndexChanged
        ' can return to it. It reads _rightTabControl, which loadTabControl and the left handler
        ' keep on the current section's control.
        _viewedTests(_leftTabControl.SelectedIndex) = _rightTabControl.SelectedIndex
        ' scroll the spread into view 
        Dim tabPageTop As TabPage = sender.TabPages(sender.SelectedIndex)
        Dim rightTabAttribs As belmemexTechSummaryAttribs = CType(tabPageTop.Tag, belmemexTechSummaryAttribs)
        LoadTestLocationBox(rightTabAttribs)
        ScrollFirstColumnIntoView(rightTabAttribs, tabPageTop)
    End Sub

    ''' <summary>
    ''' Centers column numberOfTests - 2, clamped to 0. With 5 tests column 3 is centered; with 2 or
    ''' fewer, column 0. The spread is reached late-bound as the page's first control, which
    ''' buildBlankWorkBook adds. Any failure is passed to Debug.DisplayError instead of being
    ''' thrown.
    ''' </summary>
    Private Sub ScrollFirstColumnIntoView(rightTabAttribs As belmemexTechSummaryAttribs, tabPageTop As TabPage)
        Try
            Dim numTests As Integer = rightTabAttribs.numberOfTests
            Dim spreadRef As Object = tabPageTop.Controls(0)
            If numTests - 2 > 0 Then
                numTests = numTests - 2
            Else
                numTests = 0
            End If
            spreadRef.ShowColumn(0, numTests, HorizontalPosition.Center)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Click handler for the section tabs. It makes the test last viewed in the selected section
    ''' current again without calling loadInnerTabControl. That index starts at 0, whose sheet
    ''' loadTabControl fills, and otherwise changes only after loadInnerTabControl has run for it.
    ''' SelectedTab.Controls(0) is the section's test tab control, and its Controls(viewedTestIdx)
    ''' is the test page whose Tag holds the attributes.
    ''' </summary>
    Private Sub leftTabControl_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim tabControlSender As TabControl = CType(sender, TabControl)
        'sets the rigth tab with the last viewed tab in a given section
        Dim viewedTestIdx As Integer = _viewedTests(_leftTabControl.SelectedIndex)
        Dim rightTabAttribs As belmemexTechSummaryAttribs = CType(tabControlSender.SelectedTab.Controls(0).Controls(viewedTestIdx).Tag, belmemexTechSummaryAttribs)
        _rightTabControl = CType(tabControlSender.SelectedTab.Controls(0), TabControl)
        _isBaselineCalculated = True
        _firstNumTestsRunOnce = True

        ' reset the gmt date to allow for the graphic to load any historical data for a selected tab
        resetGmtToNothing()
        ' select the first item in the spread by default
        selectFirstItemInSpread(rightTabAttribs)
        setActiveSelection(rightTabAttribs)
        setCurrentTestTypeCount(rightTabAttribs)

        _rightTabAttribs = rightTabAttribs

        LoadTestLocationBox(rightTabAttribs)
    End Sub

    ''' <summary>
    ''' Refills the test location combo from the attributes. The combo is hidden when test_loc_names
    ''' is Nothing. Otherwise it is shown, and testLocSelectedIndex is selected if there is at least
    ''' one name. An empty array leaves the combo visible with nothing in it. Any exception, such as
    ''' a stored index outside the list, shows a translated error instead of propagating.
    ''' </summary>
    Private Sub LoadTestLocationBox(rightTabAttribs As belmemexTechSummaryAttribs)
        Try
            ComboBoxTestLocation.Items.Clear()
            ComboBoxTestLocation.Text = ""
            If rightTabAttribs.test_loc_names Is Nothing Then
                ComboBoxTestLocation.Visible = False
                Return
            Else
                ComboBoxTestLocation.Visible = True
            End If

            For i = 0 To rightTabAttribs.test_loc_names.Length - 1
                ComboBoxTestLocation.Items.Add(rightTabAttribs.test_loc_names(i))
            Next

            If ComboBoxTestLocation.Items.Count > 0 Then
                ComboBoxTestLocation.SelectedIndex = rightTabAttribs.testLocSelectedIndex
            End If
            _testLocName = ComboBoxTestLocation.Text
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to gather test location information"), MultiLang.Translate("Test location"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Makes the clicked test page current and fills its sheet on first use. sender is used
    ''' late-bound as the test tab control. A page with no attributes in its Tag ends the method
    ''' early, and any exception shows a translated error.
    ''' </summary>
    Private Sub loadInnerTabControl(ByVal sender As Object, Optional ByVal selectedLeftTabNumber As Integer = -1)
        Try

            resetGmtToNothing()

            Dim tabPageTop As TabPage = sender.TabPages(sender.SelectedIndex)
            Dim rightTabAttribs As belmemexTechSummaryAttribs = CType(tabPageTop.Tag, belmemexTechSummaryAttribs)
            If rightTabAttribs Is Nothing Then Exit Sub

            'enable or disable raw data button
            If rightTabAttribs.dataButtonSelected Then
                _rawDataButton.Enabled = True
            Else
                _rawDataButton.Enabled = False
            End If

            ' set global right tab tag holder
            _rightTabAttribs = rightTabAttribs

            'activeselection gets translated into a workbook and worksheet to populate data in reports
            setActiveSelection(rightTabAttribs)
            setCurrentTestTypeCount(rightTabAttribs)

            ' A sheet filled earlier is reset and marked unloaded when its lc_aa_local_as differs
            ' from the form's _lcAALocalAs, so the block below fills it again. And evaluates both
            ' operands; it does not short-circuit.
            If ((rightTabAttribs.rightTabPageLoaded = True) And (rightTabAttribs.lc_aa_local_as <> _lcAALocalAs)) Then
                rightTabAttribs.rightTabPageLoaded = False
                rightTabAttribs.spreadRef.Sheets(0).Reset()
            End If

            ' load the data (building the spreadsheet cell by cell at this point) if it has not been loaded already
            If Not rightTabAttribs.rightTabPageLoaded Then
                ' The wait cursor covers only the fill and is set to AppStarting afterwards.
                Cursor.Current = Cursors.WaitCursor
                ' UpdateTestLoc is always True here, whereas the initial build passes True only
                ' for the first sheet overall.
                addDataToWorkBook(rightTabAttribs.spreadRef, AssetOrgSite, AssetUUID, rightTabAttribs, True)
                rightTabAttribs.rightTabPageLoaded = True
                Cursor.Current = Cursors.AppStarting
            End If

            selectFirstItemInSpread(rightTabAttribs)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in setting up the test tab."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Creates the test page's spreadsheet through buildBlankWorkBook and fills it at once. The
    ''' loaded flag is set through the late-bound Tag before the fill. That Tag is the same
    ''' rightTabAttribs object buildBlankWorkBook stored, so loadInnerTabControl will not fill the
    ''' sheet again.
    ''' </summary>
    Private Function buildSpreadSheetGui(ByRef tabPageTop As TabPage, ByVal rightTabAttribs As belmemexTechSummaryAttribs, UpDateTestLoc As Boolean) As TabPage
        ' takes the given attributes about the 
        'belmemex_as_sect_name and test_name and generates a spreadsheet in the shape of those dimensions 
        tabPageTop = buildBlankWorkBook(rightTabAttribs, tabPageTop, AssetOrgSite, AssetUUID)
        tabPageTop.Tag.rightTabPageLoaded = True
        addDataToWorkBook(rightTabAttribs.spreadRef, AssetOrgSite, AssetUUID, rightTabAttribs, UpDateTestLoc)
        Return tabPageTop
    End Function

    ''' <summary>
    ''' Creates a new read-only spreadsheet with one text-typed sheet, docks it into tabPageTop and
    ''' wires the click, double-click and selection handlers. The sheet allows multi-range selection
    ''' of cells, columns and rows, and the spread is left hidden here. The form fields _FpSpread1
    ''' and _FpSpread1_Sheet1 are overwritten on every call. The lasting link between a page and its
    ''' spread is spreadRef in the attributes, which become the page's Tag with rightTabPageLoaded
    ''' False.
    ''' </summary>
    Private Function buildBlankWorkBook(ByRef rightTabAttribs As belmemexTechSummaryAttribs, ByRef tabPageTop As TabPage, asset_org_siteVal As String, asset_UUIDVal As String) As TabPage

        Dim TextCellType1 As New FarPoint.Win.Spread.CellType.TextCellType()
        Me._FpSpread1 = New FarPoint.Win.Spread.FpSpread()
        Me._FpSpread1_Sheet1 = New FarPoint.Win.Spread.SheetView()

        Me._FpSpread1.Name = "FpSpread1"
        Me._FpSpread1.Sheets.Add(Me._FpSpread1_Sheet1)
        Me._FpSpread1.TabIndex = 0
        '
        ' _FpSpread1_Sheet1
        '
        Me._FpSpread1_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
        Me._FpSpread1.SelectionBlockOptions = FarPoint.Win.Spread.SelectionBlockOptions.Cells Or FarPoint.Win.Spread.SelectionBlockOptions.Columns Or FarPoint.Win.Spread.SelectionBlockOptions.Rows
        Me._FpSpread1_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Me._FpSpread1_Sheet1.Columns.Default.CellType = TextCellType1
        Me._FpSpread1.Dock = System.Windows.Forms.DockStyle.Fill

        tabPageTop.Controls.Add(Me._FpSpread1)
        Me._FpSpread1.Visible = False

        ' setup the events associated with events for action in the spreadsheet
        AddHandler Me._FpSpread1.CellClick, AddressOf FpSpread_CellClick
        AddHandler Me._FpSpread1.CellDoubleClick, AddressOf FpSpread_CellDoubleClick
        AddHandler Me._FpSpread1.SelectionChanged, AddressOf FpSpread_SelectionChanged

        rightTabAttribs.rightTabPageLoaded = False
        rightTabAttribs.spreadRef = _FpSpread1
        tabPageTop.Tag = rightTabAttribs

        Return tabPageTop
    End Function

    ''' <summary>
    ''' Fills a spreadsheet by handing the work to HistorySpreadGeneration, built from reference
    ''' objects for _ui and _assetDS. It passes the current _isBaselineCalculated and the location
    ''' combo. The test type count is computed only while _firstNumTestsRunOnce is True, after which
    ''' the flag is cleared; the tab handlers set it True again.
    ''' </summary>
    Private Sub addDataToWorkBook(ByRef FpSpread1 As FpSpread,
                                  ByRef oScalarData As DataSet,
                                  asset_org_siteVal As String,
                                  _assetUUIDVal As String, ByRef rightTabAttribs As belmemexTechSummaryAttribs,
                                  UpdateTestLoc As Boolean)
        If _firstNumTestsRunOnce Then
            setCurrentTestTypeCount(rightTabAttribs)
            _firstNumTestsRunOnce = False
        End If
        Dim refObjs As ReferenceObjects = ReferenceObjects.CreateReferenceObject(_ui)
        Dim sheetGen As HistorySpreadGeneration = New HistorySpreadGeneration(refObjs, _assetDS)
        sheetGen.addDataToWorkBook(FpSpread1, oScalarData, asset_org_siteVal, _assetUUIDVal, rightTabAttribs, UpdateTestLoc, _isBaselineCalculated, ComboBoxTestLocation)
    End Sub
    ''' <summary>
    ''' Formats OriginalNum with DecimalPoint digits after the separator using FormatNumber, which
    ''' follows the current culture: 3.14159 with 2 gives "3.14". If formatting throws, the number's
    ''' default string conversion is returned instead.
    ''' </summary>
    Public Shared Function DecimalFormat(ByVal OriginalNum As Single, ByVal DecimalPoint As Integer) As String

        Try
            DecimalFormat = FormatNumber(OriginalNum, DecimalPoint)
        Catch ex As Exception
            DecimalFormat = OriginalNum
        End Try
    End Function
    ''' <summary>
    ''' Returns "." followed by one "#" per decimal place: 3 gives ".###", and 0 or a negative count
    ''' gives just ".".
    ''' </summary>
    Public Shared Function BuildDecimalFormatString(ByVal decimalPoints As Integer) As String
        Dim decimalStr As String = "."
        ' create the string   that will be returned
        For i = 1 To decimalPoints
            decimalStr = decimalStr & "#"
        Next

        Return decimalStr
    End Function

    ''' <summary>
    ''' Deletes the test whose column is selected in the current sheet, after a confirmation that
    ''' defaults to No. showSelectedColumnGraph must run first because it copies the column's
    ''' timestamp into the active selection that deleteTest passes to removetest. The early returns
    ''' skip the reload; after a successful delete or a caught exception, start rebuilds the view
    ''' with the same combo selection and test type.
    ''' </summary>
    Private Sub deleteSelectedTest()
        If _memberSpreadSender Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please select a Test History Column to Delete"), MultiLang.Translate("Delete"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Try
                If MessageBox.Show(MultiLang.Translate("Are you sure you want to delete this test?"), MultiLang.Translate("Delete Test?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                    Return
                End If
                If Not showSelectedColumnGraph(_memberSpreadSender) Then
                    MessageBox.Show(MultiLang.Translate("Please select a valid test."), MultiLang.Translate("Set Baseline"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return

                End If
                ' deleteTest returns True on failure, having already shown its own message, so
                ' only a success reaches the confirmation below.
                If deleteTest() Then
                    Return
                End If
                MessageBox.Show(MultiLang.Translate("The Selected Test has been Deleted"), MultiLang.Translate("Delete"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("The Delete Selection has Failed!"), MultiLang.Translate("Delete"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            start(_comboSelection, _ui.activeSelection.testHistory.test_type_id)
        End If
    End Sub

    ''' <summary>
    ''' Removes the test identified by the active selection's test type, section and timestamp,
    ''' together with the asset's site and UUID. The result is inverted: True means the removal
    ''' threw and an error was shown, and False means it succeeded.
    ''' </summary>
    Private Function deleteTest() As Boolean
        Try
            _pdo.removetest(_ui.activeSelection.testHistory.test_type_id, AssetOrgSite, AssetUUID, CInt(_ui.activeSelection.testHistory.belmemex_as_sect_id), _ui.activeSelection.testHistory.gmt_date_time)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Delete Failed."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Reads the first selection range of _memberSpreadSender's active sheet. If the range names a
    ''' column, the Tag of that column's row 0 is taken as the test timestamp and stored in
    ''' _gmtDateTime and the active selection, and the selection is then refreshed from
    ''' _rightTabAttribs. It returns False on a missing or column-less selection, or on any
    ''' exception. A message is shown only when no spread is held.
    ''' </summary>
    Private Function showSelectedColumnGraph(sender As Object) As Boolean
        Try
            If _memberSpreadSender Is Nothing Then
                MessageBox.Show(MultiLang.Translate("Please select a Test History Column"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            Dim crSelection As Model.CellRange = _memberSpreadSender.ActiveSheet.GetSelection(0)
            ' test to see if the crSelection is null
            If crSelection Is Nothing Then Return False
            ' test to see if there is nothing selected
            If crSelection.Column < 0 Then Return False

            ' gets the test name to generate the report for
            _gmtDateTime = _memberSpreadSender.ActiveSheet.Cells(0, crSelection.Column).Tag

            _ui.activeSelection.testHistory.gmt_date_time = _memberSpreadSender.ActiveSheet.Cells(0, crSelection.Column).Tag

            setActiveSelection(_rightTabAttribs)
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits gmt_event on spaces with the default Split delimiter: "a b" gives {"a", "b"}.
    ''' </summary>
    Private Function getGmt(gmt_event As String) As String()
        Dim gmt_event1 As String = gmt_event
        Dim gmt() As String
        gmt = Split(gmt_event1)
        Return gmt
    End Function

    ''' <summary>
    ''' Makes the sheet's first column the current test. The Tag of cell (0, 0) is taken as the
    ''' timestamp and stored in _gmtDateTime and the active selection. This spread becomes
    ''' _memberSpreadSender, so delete and graph actions work without a click. If reading the Tag
    ''' fails, for example because spreadRef is Nothing, nothing changes.
    ''' </summary>
    Private Sub selectFirstItemInSpread(rightTabAttribs As belmemexTechSummaryAttribs)
        Dim gmtStr As String
        ' gets the first item in the spreadsheet
        Try
            gmtStr = rightTabAttribs.spreadRef.Sheets(0).Cells(0, 0).Tag
        Catch ex As Exception
            Return
        End Try

        ' maintains the current gmt (date and time)            
        _gmtDateTime = gmtStr

        _ui.activeSelection.testHistory.gmt_date_time = gmtStr
        _memberSpreadSender = rightTabAttribs.spreadRef

    End Sub

End Class
End Namespace
