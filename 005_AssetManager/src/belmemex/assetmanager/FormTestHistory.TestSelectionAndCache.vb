Imports ZenroLin
Imports BelteDor
Imports System.Data.SqlClient
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.DrawingSpace
Imports System.Math
Imports belmemex.assetmanager.belmemexTechSummaryStuffs
Imports belmemex.assetmanager.belmemexTechSummaryStuffs.belmemexTechSummarySubs
Imports belmemex.util
Imports eac = eacDefinitions
Imports pl = ProcessLayerDef
Imports Newtonsoft.Json


Namespace belmemex.assetmanager
Partial Public Class FormTestHistory
    Inherits System.Windows.Forms.Form

#Region "Members"

    ' Handles to central objects to the application.  The whole goal is to reduce the number 
    ' of calls from form to globally static global.

    ' Local member variable which holds reference to the spread that was sending
    ' the current context menu.

    ' Development member only, two tab controls, tab control for the process layer
    ' test type used and one for the section selected.

    ' Local copy of the attributes controlling the data and flow for subtab indexed by the type.


    ' Local copy of the currently selected test location name.

    ' Local copies of the variables, these are not owned by the form and 
    ' are only local references.

    ' Flag to indicate if the baseline on the current sheet has been calculated

    ' Used to track which test the user is currently viewing.

    ' Reference to the SCM configuration menu item.

    ' BelmeMex eye package section



#End Region

#Region "Methods"

    ''' <summary>
    ''' Presents a menu item to the user which allows selection of different test location enabling changing the test
    ''' location on a selected measurement.
    ''' </summary>
    Private Sub ChangeSelectedTestLocation()

        Try

            ' Cleared on every test tab change, so a context menu opened on the previous test's
            ' spread does not count as a selection here.
            If _memberSpreadSender Is Nothing Then
                MessageBox.Show(MultiLang.Translate("A selection of data must be made to change the test location"),
                                MultiLang.Translate("Data Not Selected"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            Dim selectedRanges() As FarPoint.Win.Spread.Model.CellRange
            selectedRanges = _memberSpreadSender.ActiveSheet.GetSelections()

            If _memberSpreadSender.ActiveSheet.GetSelections().length = 0 Then
                MessageBox.Show(MultiLang.Translate("A selection of data must be made to change the test location"),
                                MultiLang.Translate("Data Not Selected"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
                Exit Sub
            End If


            Dim c As FarPoint.Win.Spread.Model.CellRange
            ' Only the first selected range is examined. One column means one test, because each
            ' column holds a single test.
            If selectedRanges(0).ColumnCount = 1 Then
                c = selectedRanges(0)

                Dim col As Object
                ' Row 0 of each column carries the test date/time in its Tag. Both this method and
                ' the waterfall graph read test identity from there.
                col = _memberSpreadSender.ActiveSheet.Cells(0, c.Column)

                Dim testDateTime As String
                testDateTime = col.Tag

                ' The same date is passed for both of the last two arguments, so the data set is
                ' built around just the selected test.
                Dim ds = CType(_pdo.getBelmeMexTestDataDataSet(_ui.activeselection.testHistory.asset_org_site,
                                            _ui.activeselection.testHistory.asset_UUID,
                                            _ui.activeselection.testHistory.belmemex_as_sect_id,
                                            _ui.activeselection.testHistory.test_type_id,
                                            testDateTime, testDateTime), DataSet)

                Dim nChange As New ChangeTestLocation(_ui, ds, testDateTime)
                nChange.OpenChangeForm()

                Exit Sub
            Else
                MessageBox.Show(MultiLang.Translate("You can only select one test at a time to change the test location.") _
                                , MultiLang.Translate("Too many tests selected"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
                Exit Sub
            End If


        Catch ex As Exception
            ' The error goes to the debug log with its detail, and the user sees only a translated
            ' message.
            Debug.DisplayError(ex, "Test Locations Change")
            MessageBox.Show(MultiLang.Translate("An error occurred while changing the test location.") _
                            , MultiLang.Translate("Error!"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' This event gets called after the control has been selected by user.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub SectionTypeSelectionChanged(ByVal sender As TabControl)

        ' Grab the right tab last used. 
        Dim right_tab_attribs As belmemexTechSummaryAttribs
        ' _viewedTests is indexed by the left (section) tab and holds the right (test) tab last
        ' viewed there. It must be read before _rightTabControl is reassigned below.
        right_tab_attribs = sender.SelectedTab.Controls(0).Controls(_viewedTests(_leftTabControl.SelectedIndex)).Tag

        _rightTabControl = sender.SelectedTab.Controls(0)

        ' A new section starts with the baseline flag set and the first-run flag reset, the same
        ' as a test change.
        _isBaselineCalculated = True

        ' Nothing done yet so reset.
        _firstNumTestsRunOnce = True
        resetGmtToNothing()
        selectFirstItemInSpread(right_tab_attribs)
        setActiveSelection(right_tab_attribs)
        setCurrentTestTypeCount(right_tab_attribs, 0)
        _rightTabAttribs = right_tab_attribs
        LoadTestLocationBox(right_tab_attribs)
        setActiveSelection(right_tab_attribs)


    End Sub

    ''' <summary>
    ''' Rebuilds the test location combo from the tab's attributes and records the selected name in
    ''' _testLocName.
    ''' </summary>
    Private Sub LoadTestLocationBox(right_tab_attribs As belmemexTechSummaryAttribs)

        Try
            ' Cleared first so names from the previous tab are not appended to.
            Me.ComboBoxTestLocation.Items.Clear()
            Me.ComboBoxTestLocation.Text = ""

            ' A test type with no location names hides the combo. An empty array still shows it,
            ' with nothing selected.
            If right_tab_attribs.test_loc_names Is Nothing Then
                Me.ComboBoxTestLocation.Visible = False
                _testLocName = ""
                Exit Sub
            End If
            Me.ComboBoxTestLocation.Visible = True
            For index = 0 To right_tab_attribs.test_loc_names.Length - 1
                Me.ComboBoxTestLocation.Items.Add(right_tab_attribs.test_loc_names(index))
            Next
            If Me.ComboBoxTestLocation.Items.Count > 0 Then
                ' testLocSelectedIndex must be -1 or inside 0 to Count - 1. Otherwise
                ' SelectedIndex throws, and the Catch below shows the error message.
                Me.ComboBoxTestLocation.SelectedIndex = right_tab_attribs.testLocSelectedIndex
            End If

            ' Empty when no item is selected.
            _testLocName = Me.ComboBoxTestLocation.Text

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while trying to gather test location information") _
                            , MultiLang.Translate("Test location"),
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' This event is called when the user selects a new test type.  This event is called
    ''' after the SelectedIndexChanged event thus it has all the up-to-date information.
    ''' </summary>
    ''' <param name="sender">Ordered list in sequence to the tabs.</param>
    ''' <remarks></remarks>
    Private Sub TestSelectionChanged(ByVal sender As Object)

        Dim right_tab_attribs As belmemexTechSummaryAttribs
        Dim selected_tab As TabPage

        _isBaselineCalculated = True

        ' Nothing done yet so reset.
        _firstNumTestsRunOnce = True

        ' Remove all the spread sender information, needs to be reset but when the user
        ' is in a new spread selected the member spread sender.
        _memberSpreadSender = Nothing

        ' Clear out the previous information reloading with the data in the 
        ' currently selected tab (test type select).
        _ui.activeselection.reportitems_dragdrop.Spread = Nothing
        loadInnerTabControl(sender, -1)

        ' Update the last viewed test of this section type.
        _viewedTests(_leftTabControl.SelectedIndex) = _rightTabControl.SelectedIndex

        ' Get the tab page selected, that is the right (test) 
        ' selected above the section type which is the current
        ' tabs Tag.
        selected_tab = CType(sender.TabPages(sender.SelectedIndex), TabPage)
        right_tab_attribs = CType(selected_tab.Tag, belmemexTechSummaryAttribs)

        LoadTestLocationBox(right_tab_attribs)
        ScrollFirstColumnIntoView(right_tab_attribs, selected_tab)

    End Sub

    ''' <summary>
    ''' Collects the date Tags of the selected columns and hands them to component "2" for a
    ''' waterfall graph.
    ''' </summary>
    Private Sub DisplayWaterfallGraph()

        Try
            Dim columnIndexes = GetIndicesOfSelectedColumns()

            ' The count is checked before any Tag is read, so an invalid selection never touches
            ' the sheet.
            If Not IsValidWaterfallTestSelectionCount(columnIndexes.Count) Then Exit Sub

            Dim testDates As List(Of String) = New List(Of String)

            Dim nCol As Integer
            ' Dates are added in the order of columnIndexes, so SelectedDates keeps that column
            ' order.
            For Each nCol In columnIndexes
                testDates.Add(_memberSpreadSender.ActiveSheet.Cells(0, nCol).Tag)
            Next

            ' Only test type 12 gets the extra inrush check, and it needs the dates gathered
            ' above.
            If _rightTabAttribs.test_type_id = 12 AndAlso Not IsValidInrushTestSelection(testDates, columnIndexes.Count) Then Exit Sub

            Dim graphArgs = New DataGraphArgs()
            graphArgs.SelectedDates = testDates
            graphArgs.AssetOrgSite = _assetOrgSiteVal
            graphArgs.AssetUUID = _assetUUIDVal
            graphArgs.AssetSectionId = _rightTabAttribs.belmemex_as_sect_id
            graphArgs.TestTypeId = _rightTabAttribs.test_type_id

            ' Any exception from the graph component lands in the Catch below and is only logged.
            _references.GetComponentRef("2") _
            .methodinterface("displaywaterfallgraph", graphArgs)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    Private Sub btnMCE_MouseEnter(sender As Object, e As EventArgs) Handles btnMCE.MouseEnter
        Cursor = System.Windows.Forms.Cursors.Hand
    End Sub

    Private Sub btnMCE_MouseLeave(sender As Object, e As EventArgs) Handles btnMCE.MouseLeave
        Cursor = System.Windows.Forms.Cursors.Arrow
    End Sub

    Private Sub btnEMAX_MouseEnter(sender As Object, e As EventArgs) Handles btnEMAX.MouseEnter
        Cursor = System.Windows.Forms.Cursors.Hand
    End Sub

    Private Sub btnEMAX_MouseLeave(sender As Object, e As EventArgs) Handles btnEMAX.MouseLeave
        Cursor = System.Windows.Forms.Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Updates the local cache of data with the information in the local variable.  It is expected
    ''' that the data to be updated has been already set with the call to the DB table.
    ''' </summary>
    ''' <param name="belmemex_test_type_id">The test type id for the active tab</param>
    ''' <param name="belmemex_as_sect_id">The section id for the selected control group</param>
    Public Sub UpdateCacheForTest(ByVal belmemex_test_type_id As Integer, ByVal belmemex_as_sect_id As Integer)

        ' One cache object per test type and section holds two parallel field sets. _nonEac picks
        ' which set this call overwrites, and the other set is left as it was.
        Dim pltestobject = GetProcessLayerTestObject(belmemex_test_type_id, belmemex_as_sect_id)

        ' If the package hasn't already been created, do it.
        If pltestobject Is Nothing Then
            ' A new object starts with every field Nothing or False, so the set not written here
            ' reads as empty later.
            pltestobject = New ProcessLayerTestObject
            pltestobject.PDMATESTTYPEID = belmemex_test_type_id
            pltestobject.PDMATESTSECTID = belmemex_as_sect_id
        End If

        If _nonEac Then
            pltestobject.PLTEST = _plTestPACKAGE
            pltestobject.PLTESTDatelist = _dateList
            pltestobject.PLTESTBaselineDateList = _dateListBaseline
        Else
            pltestobject.PLTESTBelmeMexEye = _plTestPACKAGE
            pltestobject.PLTESTDatelistBelmeMexEye = _dateList
            pltestobject.PLTESTBaselineDateListBelmeMexEye = _dateListBaseline
        End If

        SetProcessLayerTestObject(pltestobject)

    End Sub

    ''' <summary>
    ''' Updates the local variable from the cached data.  Normally done when switching between
    ''' the tabs so that this forms code doesn't not need to change.
    ''' </summary>
    ''' <param name="belmemex_test_type_id">The test type id for the active tab</param>
    ''' <param name="belmemex_as_sect_id">The section id for the selected control group</param>
    Public Sub UpdateTestFromCache(ByVal belmemex_test_type_id As Integer, ByVal belmemex_as_sect_id As Integer)


        Dim pltestobject = GetProcessLayerTestObject(belmemex_test_type_id, belmemex_as_sect_id)

        ' With no cache entry the locals are cleared, so data from the previously viewed tab is
        ' not shown under this one.
        If pltestobject Is Nothing Then
            _plTestPACKAGE = Nothing
            _dateList = Nothing
            _dateListBaseline = Nothing
        Else
            If _nonEac Then
                _plTestPACKAGE = pltestobject.PLTEST
                _dateList = pltestobject.PLTESTDatelist
                _dateListBaseline = pltestobject.PLTESTBaselineDateList
            Else
                _plTestPACKAGE = pltestobject.PLTESTBelmeMexEye
                _dateList = pltestobject.PLTESTDatelistBelmeMexEye
                _dateListBaseline = pltestobject.PLTESTBaselineDateListBelmeMexEye
            End If

        End If

    End Sub

    ''' <summary>
    ''' Updates the local baseline cache for the test type and the section id.
    ''' </summary>
    ''' <param name="belmemex_test_type_id">The test type id.</param>
    ''' <param name="belmemex_as_sect_id">The section identifier under test.</param>
    Public Sub UpdateBaselineCache(ByVal belmemex_test_type_id As Integer, ByVal belmemex_as_sect_id As Integer)

        ' Same keying and _nonEac split as UpdateCacheForTest, but only the two baseline flags are
        ' written.
        Dim pltestobject As ProcessLayerTestObject
        pltestobject = GetProcessLayerTestObject(belmemex_test_type_id, belmemex_as_sect_id)

        If pltestobject Is Nothing Then
            pltestobject = New ProcessLayerTestObject
            pltestobject.PDMATESTTYPEID = belmemex_test_type_id
            pltestobject.PDMATESTSECTID = belmemex_as_sect_id
        End If

        If _nonEac Then
            pltestobject.PLTESTBaseline = _haveBaseline
            pltestobject.PLTESTBaselineAnchored = _isBaselineAnchored
        Else
            pltestobject.PLTESTBaselineBelmeMexEye = _haveBaseline
            pltestobject.PLTESTBaselineAnchoredBelmeMexEye = _isBaselineAnchored
        End If

        SetProcessLayerTestObject(pltestobject)

    End Sub

    ''' <summary>
    ''' Gets the baseline cached information from the cache.
    ''' </summary>
    ''' <param name="belmemex_test_type_id">The test type id for the active tab</param>
    ''' <param name="belmemex_as_sect_id">The section id for the selected control group</param>
    Public Sub GetBaselineFromCache(ByVal belmemex_test_type_id As Integer, ByVal belmemex_as_sect_id As Integer)

        Dim pltestobject As ProcessLayerTestObject
        pltestobject = GetProcessLayerTestObject(belmemex_test_type_id, belmemex_as_sect_id)

        If pltestobject Is Nothing Then
            _haveBaseline = False
        Else
            If _nonEac Then
                _haveBaseline = pltestobject.PLTESTBaseline
                _isBaselineAnchored = pltestobject.PLTESTBaselineAnchored
            Else
                _haveBaseline = pltestobject.PLTESTBaselineBelmeMexEye
                _isBaselineAnchored = pltestobject.PLTESTBaselineAnchoredBelmeMexEye
            End If

        End If

    End Sub

    Private Sub btnBELMEMEX_Click(sender As Object, e As EventArgs) Handles btnBELMEMEX.Click
        ' Set before the panel loads so that cache reads and writes made while loading use the
        ' BelmeMexEye fields.
        _nonEac = False
        _scmConfigmenuItem.Enabled = True
        LoadTechClassTypePanel(CType(sender.tag, BelmemexTechClass))
    End Sub

    '  #######  Modal class for storing cached information in a collection and also on the database
    '  #### -Helper class
    Public Class ProcessLayerTestObject
        ''' <summary>
        ''' Each instance is keyed by test type and section id. Plain fields serve the non-EAC mode
        ''' and the BelmeMexEye fields serve the other, so both modes share one entry.
        ''' </summary>
        Public PDMATESTTYPEID As Integer    ' unique id to the test type
        Public PDMATESTSECTID As Integer    ' Unique to the section
        Public PLTEST As Object
        Public PLTESTDatelist As List(Of String)
        Public PLTESTBaseline As Boolean
        Public PLTESTBaselineDateList As List(Of String)
        Public PLTESTBaselineAnchored As Boolean
        Public PLTESTBelmeMexEye As Object
        Public PLTESTDatelistBelmeMexEye As List(Of String)
        Public PLTESTBaselineBelmeMexEye As Boolean
        Public PLTESTBaselineDateListBelmeMexEye As List(Of String)
        Public PLTESTBaselineAnchoredBelmeMexEye As Boolean
    End Class

    ''' <summary>
    ''' Remove the cache for the current test.
    ''' </summary>
    ''' <param name="belmemex_test_type_id">The test type id for the active tab</param>
    ''' <param name="belmemex_as_sect_id">The section id for the selected control group</param>
    Public Sub ResetAllCache(ByVal belmemex_test_type_id As Integer, ByVal belmemex_as_sect_id As Integer)

        ' Only the package and date lists are cleared here. _haveBaseline and _isBaselineAnchored
        ' keep their values.
        RemoveProcessLayerTestObject(belmemex_test_type_id, belmemex_as_sect_id)

        '    Remove the local variable
        _plTestPACKAGE = Nothing
        _dateList = Nothing
        _dateListBaseline = Nothing

    End Sub

    ''' <summary>  Asks the user to confirm removing the max date, clears the max date and the GMT
    ''' on the current sheet, drops the cached test data and reloads the history sheet.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub deleteMaxDateBtn_Click(sender As Object, e As EventArgs) Handles deleteMaxDateBtn.Click

        Dim result As DialogResult = MessageBox.Show(MultiLang.TranslateFormat("Removing the Max date will reset the current history sheet.{0}Are you sure you want to continue?", Environment.NewLine),
                                                     MultiLang.Translate("Remove Max Date?"),
                                                     MessageBoxButtons.YesNo,
                                                     MessageBoxIcon.Question)

        ' Anything other than Yes leaves the max date and cache untouched.
        If result <> DialogResult.Yes Then Exit Sub

        ' The attributes are cleared before setMaxDatePanel so the panel shows no limit.
        _rightTabAttribs.maxDateSet = False
        _rightTabAttribs.maxDateValue = ""
        _rightTabAttribs.maxDateDisplayValue = ""

        setMaxDatePanel(_rightTabAttribs)

        ' Clear out the GMT and be sure calls which pull for it return nothing.
        _rightTabAttribs.max_gmt = ""

        '   Clear the date list because it is now outdated
        _dateList = Nothing


        ' The cache entry is removed so the workbook reload below loads fresh data. These ids must
        ' match the tab in _rightTabAttribs, or another entry is removed.
        RemoveProcessLayerTestObject(_testTypeIDLocalCopy, _belmemexASSectIDLocalCopy)
        addDataToWorkBook(_rightTabAttribs.spreadRef, _assetOrgSiteVal, _assetUUIDVal, _rightTabAttribs, True, True)

    End Sub


    ''' <summary>
    ''' A structure, so passing it as an Object boxes a copy. Changes made by the receiver do not
    ''' come back here.
    ''' </summary>
    Private Structure DataGraphArgs
        Public Property AssetOrgSite As String
        Public Property AssetUUID As String
        Public Property AssetSectionId As Integer
        Public Property TestTypeId As Integer
        Public Property SelectedDates As List(Of String)
    End Structure

    Private Class ColumnTag
        Public TestDateTime As String
    End Class

#End Region

End Class
End Namespace
