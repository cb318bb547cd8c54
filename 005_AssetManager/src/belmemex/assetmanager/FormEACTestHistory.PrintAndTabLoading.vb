' Builds and prints the test-history view of one asset's test results. loadTabControl creates a
' left tab per section and, inside it, a top tab per test of the active test type. The first such
' test in each section gets a filled spreadsheet at once; the others get a blank spreadsheet that
' loadInnerTabControl fills when first selected, tracked by the rightTabPageLoaded flag and
' spreadRef kept in each page's Tag. Filling is handed to HistorySpreadGenerationObj using the
' active selection's test history. print trims the drag-and-drop spread to the row and column
' limits and passes it, with the name-plate spread built by loadStatusListView, to the report.
Option Strict Off
Option Explicit On
Imports System.Configuration
Imports AssetManager.UserInterface
Imports C1.Win.C1Chart
Imports Newtonsoft.Json
Imports ProcessLayerDef
Imports ZenroLin

Imports belmemex.util
Namespace belmemex.assetmanager
Partial Public Class FormEACTestHistory
	Inherits Global.belmemex.util.BelmemexForm

#Region "Reports and Print"
	''' <summary>
	''' Prints or previews the history chart report for the current drag-and-drop selection;
	''' is_preview is passed straight to the report. Any exception here, including one rethrown by
	''' TrimSpread, ends in the 'Invalid Selection' warning rather than reaching the caller.
	''' </summary>
	Private Sub print(ByVal is_preview As Boolean)
		Try
			' When a member spread sender is set, the drag-drop spread is refreshed first with an
			' empty argument, so the Nothing check below sees the result.
			If Me._memberSpreadSender IsNot Nothing Then
				Dim lcBlank As String = ""
				SetDragDropSpread(lcBlank)
			End If
			' With no drag-drop spread there is nothing to report, so the user is told and
			' printing stops.
			If _ui.activeselection.reportitems_dragdrop.Spread Is Nothing Then
				MessageBox.Show(MultiLang.Translate("No test data for selected asset and test."), MultiLang.Translate("Test History"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
				Exit Sub
			End If
			Dim spread As New FarPoint.Win.Spread.FpSpread
			Dim dSet As New DataSet
			If _ui.activeselection.reportitems_dragdrop.Spread Is Nothing Then
				spread = TrimSpread(Me._memberSpreadSender)
			Else
				' TrimSpread removes rows and columns from the drag-drop spread itself and returns
				' that same object, so the spread handed to the report below is already trimmed
				' and bordered.
				spread = TrimSpread(_ui.activeselection.reportitems_dragdrop.spread)
				dSet = TrimData(_ui.activeselection.reportitems_dragdrop.spreadinfo)
			End If
			' Draws a 1-pixel light gray border on every cell of the trimmed sheet, from (0,0) to
			' the last row and column.
			spread.ActiveSheet.Cells(0, 0, spread.ActiveSheet.RowCount - 1, spread.ActiveSheet.ColumnCount - 1).Border = New FarPoint.Win.LineBorder(Color.LightGray, 1)
			' Requires the panel that loadStatusListView put into PanelNamePlate to have an
			' FpSpread as its first child; otherwise the cast throws and the warning is shown.
			Dim eac_test_history_spreadsheet = CType(Me.PanelNamePlate.Controls(0).Controls(0), FarPoint.Win.Spread.FpSpread)

			' Report info is built for the index of the last column left after trimming, so 10
			' remaining columns give 9.
			Dim report_data_set = AddReportInfo(spread.ActiveSheet.ColumnCount - 1)

			_report.showHistoryChartReport(eac_test_history_spreadsheet, _ui.activeselection.reportitems_dragdrop.Spread, report_data_set, is_preview)

		Catch ex As Exception
			MessageBox.Show(MultiLang.Translate("Invalid Selection"), MultiLang.Translate("Print"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End Try

	End Sub

#End Region
#Region "Data Manipulation"
	''' <summary>
	''' Returns a copy of the dataset whose DragDrop table keeps at most its first _maxSpreadRows
	''' rows; only the copy is edited, so the incoming dataset is unchanged. A dataset without a
	''' DragDrop table comes back as an unaltered copy.
	''' </summary>
	Public Function TrimData(ByVal incoming_dataset As DataSet) As System.Data.DataSet
		Dim dSet As New DataSet

		Dim maxTestRows As Short = CShort(24)
		Dim ii As Short = CShort(0)
		dSet = incoming_dataset.Copy
		If Not dSet.Tables("DragDrop") Is Nothing Then
			' Deletes from the last row backwards until the index reaches _maxSpreadRows - 1. With
			' 30 rows and a limit of 24, ii starts at 29, rows 29 to 24 are deleted and the loop
			' stops at 23, leaving 24 rows; with 24 rows or fewer nothing is deleted.
			ii = CShort(dSet.Tables("DragDrop").Rows.Count - 1)
			Do Until ii <= (_maxSpreadRows - 1)
				dSet.Tables("DragDrop").Rows(ii).Delete()
				ii = CShort(ii - 1)
			Loop
			' Commits the deletions so the deleted rows leave the table and the remaining rows
			' count as unchanged.
			dSet.Tables("DragDrop").AcceptChanges()
		End If

		Return dSet
	End Function

	''' <summary>
	''' Cuts the active sheet down in place to the row and column limits and returns the same spread
	''' object; errors are rethrown to the caller.
	''' </summary>
	Public Function TrimSpread(ByVal fps_spread As FarPoint.Win.Spread.FpSpread) As FarPoint.Win.Spread.FpSpread
		Dim row_count As Integer
		Dim column_count As Integer
		Try
			row_count = fps_spread.ActiveSheet.Rows.Count
			' The surplus is removed just before the last row, so the final row survives. With 30
			' rows and a limit of 24, 6 rows from index 23 go (old rows 23 to 28), leaving rows 0
			' to 22 plus the old last row: 24 rows.
			If row_count > _maxSpreadRows Then
				fps_spread.ActiveSheet.Rows.Remove(_maxSpreadRows - 1, row_count - _maxSpreadRows)
			End If

			column_count = fps_spread.ActiveSheet.Columns.Count
			' Surplus columns go from the left of the data, keeping column 0, and also column 1
			' when cell (4,1) reads 'baseline' in any letter case. With 15 columns and a limit of
			' 10, five go: columns 1 to 5 normally, or 2 to 6 when the baseline column is kept.
			If column_count > _maxSpreadCols Then
				If fps_spread.ActiveSheet.Cells(4, 1).Text.ToLower = "baseline" Then
					fps_spread.ActiveSheet.Columns.Remove(2, column_count - _maxSpreadCols)
				Else
					fps_spread.ActiveSheet.Columns.Remove(1, column_count - _maxSpreadCols)
				End If
			End If
			Return fps_spread

		Catch ex As Exception
			Throw ex
		End Try

	End Function
#End Region



#Region "Workbook Columns and Cells and Rows"
	''' <summary>
	''' Inserts one new column at copy_col_index in the target sheet, shifting later columns right,
	''' copies the source column's visibility, alignment and width, then copies type, spans, colors,
	''' border, tag, text, value and alignment for the first row_count cells only.
	''' </summary>
	Public Sub CopyColumnToSheet(ByVal original_sheet_view As FarPoint.Win.Spread.SheetView, ByRef copy_sheet_view As FarPoint.Win.Spread.SheetView, ByVal original_col_index As Integer, ByVal copy_col_index As Integer, ByVal row_count As Integer)

		copy_sheet_view.Columns.Add(copy_col_index, 1)
		copy_sheet_view.Columns(copy_col_index).Visible = original_sheet_view.Columns(original_col_index).Visible
		copy_sheet_view.Columns(copy_col_index).VerticalAlignment = original_sheet_view.Columns(original_col_index).VerticalAlignment
		copy_sheet_view.Columns(copy_col_index).HorizontalAlignment = original_sheet_view.Columns(original_col_index).HorizontalAlignment
		copy_sheet_view.Columns(copy_col_index).Width = original_sheet_view.Columns(original_col_index).Width

		For I As Integer = 0 To row_count - 1
			'Copy original cell contents
			copy_sheet_view.Cells(I, copy_col_index).CellType = original_sheet_view.Cells(I, original_col_index).CellType
			copy_sheet_view.Cells(I, copy_col_index).ColumnSpan = original_sheet_view.Cells(I, original_col_index).ColumnSpan
			copy_sheet_view.Cells(I, copy_col_index).RowSpan = original_sheet_view.Cells(I, original_col_index).RowSpan
			copy_sheet_view.Cells(I, copy_col_index).BackColor = original_sheet_view.Cells(I, original_col_index).BackColor
			copy_sheet_view.Cells(I, copy_col_index).Border = original_sheet_view.Cells(I, original_col_index).Border
			copy_sheet_view.Cells(I, copy_col_index).ForeColor = original_sheet_view.Cells(I, original_col_index).ForeColor

			copy_sheet_view.Cells(I, copy_col_index).Tag = original_sheet_view.Cells(I, original_col_index).Tag
			copy_sheet_view.Cells(I, copy_col_index).Text = original_sheet_view.Cells(I, original_col_index).Text
			copy_sheet_view.Cells(I, copy_col_index).Value = original_sheet_view.Cells(I, original_col_index).Value
			copy_sheet_view.Cells(I, copy_col_index).HorizontalAlignment = original_sheet_view.Cells(I, original_col_index).HorizontalAlignment
			copy_sheet_view.Cells(I, copy_col_index).VerticalAlignment = original_sheet_view.Cells(I, original_col_index).VerticalAlignment
		Next I ' For I As Integer = 0 To row_count - 1

	End Sub

#End Region
#Region "Load Tab Controls"
	''' <summary>
	''' Rebuilds the name-plate area: earlier content is cleared, the asset summary for the current
	''' org site and UUID is fetched and turned into a panel that fills PanelNamePlate with 10
	''' pixels of left padding.
	''' </summary>
	Private Sub loadStatusListView()
		PanelNamePlate.Controls.Clear()
		Dim ds As DataSet
		Dim lcItemColor As Integer = Global.belmemex.util.General.convertRGBStringToInteger(_lcColorCodeLocalCopy)
		ds = _pdo.getBelmeMexAssetSummaryList(_assetOrgSiteVal, _assetUUIDVal)
		Dim lvAssetSummaryPanel As Panel = Global.belmemex.util.Spreads.CreateNamePlatePanel(_ui, ds, True, True, True, Nothing, True, assetSummaryPanel)

		lvAssetSummaryPanel.DockPadding.Left = 10
		PanelNamePlate.Controls.Add(lvAssetSummaryPanel)
		lvAssetSummaryPanel.Dock = DockStyle.Fill
	End Sub
	Private Sub loadTabControl(ByRef belmemex_as_sect_dataset As DataSet)
		Dim query_test_tech As New QueryTestTech
		Dim scalar_data_dataset As DataSet = CType(_pdo.getBelmeMexSectionsByAssetList(_assetOrgSiteVal, _assetUUIDVal), DataSet)

		Dim sect_name_group As System.Collections.ArrayList = query_test_tech.get_belmemex_as_sect_name_Groups _
				(belmemex_as_sect_dataset, scalar_data_dataset, _comboSelection)
		Dim belmemex_tech_summary_attribs As belmemexTechSummaryAttribs
		Dim new_test_table_found As Boolean = True
		Dim first_section_table_count As Boolean = True
		Dim spread_ref As TabControl = Nothing

		' The previous left tab control is taken out of Panel2 and replaced, so reloading does not
		' stack tab controls.
		Panel2.Controls.Remove(_leftTabControl)
		_leftTabControl = New TabControl
		_leftTabControl.Alignment = TabAlignment.Left
		_leftTabControl.Dock = DockStyle.Fill
		_leftTabControl.Show()
		Panel2.Controls.Add(_leftTabControl)
		' One _viewedTests slot per section, each starting at 0; an empty section list gives an
		' empty array.
		ReDim _viewedTests(sect_name_group.Count - 1)
		Dim ii As Integer = 0
		Dim belmemex_tech_summary_attribs_inner As belmemexTechSummaryAttribs
		For Each belmemex_tech_summary_attribs In sect_name_group

			_viewedTests(ii) = 0
			ii += 1
			_tabPageLeft = New TabPage(belmemex_tech_summary_attribs.belmemex_as_sect_name)
			_tabPageLeft.Tag = belmemex_tech_summary_attribs


			' Each section gets its own top tab control; clicks on it are routed to
			' TestSelectionChanged.
			_rightTabControl = New TabControl
			AddHandler _rightTabControl.Click, AddressOf innerTabControl_SelectedIndexChanged

			Dim test_name_group As System.Collections.ArrayList = query_test_tech.get_test_name_List( _
			belmemex_as_sect_dataset, belmemex_tech_summary_attribs.belmemex_as_sect_id, belmemex_tech_summary_attribs.belmemex_tech_class_id, _ui)
			_rightTabControl.Alignment = TabAlignment.Top
			_rightTabControl.Dock = DockStyle.Fill


			Dim right_flip_rate_table_found As Boolean = True
			For Each belmemex_tech_summary_attribs_inner In test_name_group
				' Tests of any type other than the active selection's are skipped; the GoTo acts
				' as a continue, so they get no tab and do not clear right_flip_rate_table_found.
				If belmemex_tech_summary_attribs_inner.test_type_id <> _ui.activeSelection.test.test_type_id Then
					GoTo test_loop_next
				End If
				Dim right_tab_page As New TabPage(belmemex_tech_summary_attribs_inner.test_name)
				right_tab_page.Dock = DockStyle.Fill
				' Only the first matching test in each section is filled now; later ones get a
				' blank workbook with rightTabPageLoaded False, which loadInnerTabControl fills
				' when the tab is selected.
				If right_flip_rate_table_found Then
					'build out a blank worksheet
					_rightTabControl.Controls.Add(buildSpreadSheetGui(right_tab_page, belmemex_tech_summary_attribs_inner, first_section_table_count))
					' Each section's first test sets the raw data button, so after the loop it
					' reflects the last section that had a matching test.
					If belmemex_tech_summary_attribs_inner.dataButtonSelected Then
						Me._rawDataButton.Enabled = True
					Else
						Me._rawDataButton.Enabled = False
					End If
					' The first test of the first section becomes the active selection and the
					' stored right-tab attributes.
					If first_section_table_count Then
						selectFirstItemInSpread(belmemex_tech_summary_attribs_inner)
						setCurrentTestTypeCount(belmemex_tech_summary_attribs_inner, CInt(belmemex_tech_summary_attribs_inner.numberOfTests))
						setActiveSelection(belmemex_tech_summary_attribs_inner)
						_rightTabAttribs = belmemex_tech_summary_attribs_inner

						first_section_table_count = False
					End If
				Else
					_rightTabControl.Controls.Add(buildBlankWorkBook(belmemex_tech_summary_attribs_inner, right_tab_page))
				End If
				ScrollFirstColumnIntoView(belmemex_tech_summary_attribs_inner, right_tab_page)
				right_flip_rate_table_found = False
test_loop_next:
			Next ' For Each belmemex_tech_summary_attribs_inner In test_name_group
			' A section with no matching test still gets a page, holding an empty top tab control.
			Me._tabPageLeft.Controls.Add(Me._rightTabControl)
			_leftTabControl.TabPages.Add(_tabPageLeft)

			' _rightTabControl is replaced on every pass, so spread_ref keeps the first section's
			' control and it is restored after the loop; with no sections it ends as Nothing.
			If new_test_table_found Then
				spread_ref = _rightTabControl
				new_test_table_found = False
			End If

		Next ' For Each belmemex_tech_summary_attribs In sect_name_group
		_rightTabControl = spread_ref
		' The handler is attached only after all pages are added, so selection changes raised
		' while building do not reach SectionTypeSelectionChanged.
		AddHandler _leftTabControl.SelectedIndexChanged, AddressOf leftTabControl_SelectedIndexChanged
	End Sub
	Private Sub innerTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		TestSelectionChanged(sender)
	End Sub
	''' <summary>
	''' Scrolls the page's first control, called late-bound, so column numberOfTests minus 2,
	''' floored at 0, is centered: 7 tests centers column 5, 2 or fewer centers column 0. Failures
	''' are only reported through Debug.DisplayError.
	''' </summary>
	Private Sub ScrollFirstColumnIntoView(ByVal right_tab_attribs As belmemexTechSummaryAttribs, ByVal tab_page As TabPage)
		Try
			Dim num_test As Integer = CInt(right_tab_attribs.numberOfTests)
			Dim spreadSheet As Object = tab_page.Controls(0)
			If num_test - 2 > 0 Then
				num_test = num_test - 2
			Else
				num_test = 0
			End If

			spreadSheet.ShowColumn(0, num_test, FarPoint.Win.Spread.HorizontalPosition.Center)
		Catch ex As Exception
			Debug.DisplayError(ex, "")
		End Try

	End Sub

	Private Sub leftTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		SectionTypeSelectionChanged(sender)
	End Sub

	''' <summary>
	''' Handles a newly selected tab of sender, a tab control reached late-bound: reads the page's
	''' attributes from Tag, makes them the active selection and fills the page's spreadsheet if not
	''' yet filled. A page without attributes is ignored; any error shows a message box instead of
	''' propagating.
	''' </summary>
	Private Sub loadInnerTabControl(ByVal sender As Object, Optional ByVal selected_left_tab_number As Integer = -1)
		Try
			resetGmtToNothing()
			Dim the_tab_page As TabPage
			Dim tab_attribs As belmemexTechSummaryAttribs
			the_tab_page = sender.TabPages(sender.SelectedIndex)
			tab_attribs = CType(the_tab_page.Tag, belmemexTechSummaryAttribs)
			If tab_attribs Is Nothing Then
				Exit Sub
			End If
			If tab_attribs.dataButtonSelected Then
				Me._rawDataButton.Enabled = True
			Else
				Me._rawDataButton.Enabled = False
			End If


			_rightTabAttribs = tab_attribs
			setActiveSelection(tab_attribs)
			setCurrentTestTypeCount(tab_attribs, 0) 'for first ones
			' A page filled under an lc_aa_local_as value other than the current _lcAALocalAs is
			' marked unloaded and its first sheet reset, so the block below refills it.
			If tab_attribs.rightTabPageLoaded = True And Not tab_attribs.lc_aa_local_as = _lcAALocalAs Then
				tab_attribs.rightTabPageLoaded = False
				tab_attribs.spreadRef.Sheets(0).Reset()
			End If
			If tab_attribs.rightTabPageLoaded = False Then

				Cursor.Current = Cursors.WaitCursor
				' Fills with update_test_loc True, under a wait cursor, through the overload that
				' sets numberOfTests from the test event count.
				addDataToWorkBook(tab_attribs.spreadRef, _assetOrgSiteVal, _assetUUIDVal, tab_attribs, True)
				tab_attribs.rightTabPageLoaded = True
				Cursor.Current = Cursors.AppStarting
			End If
			' setCurrentTestTypeCount got 0 above and gets numberOfTests here, after any fill has
			' updated it.
			selectFirstItemInSpread(tab_attribs)
			setCurrentTestTypeCount(tab_attribs, CInt(tab_attribs.numberOfTests))

		Catch ex As Exception
			MessageBox.Show(MultiLang.Translate("There was an error in setting up the test tab."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	''' <summary>
	''' Builds a blank spreadsheet on the page, marks it loaded before filling so
	''' loadInnerTabControl will not fill it again, fills it, then selects the tab for the active
	''' test history's test type.
	''' </summary>
	Private Function buildSpreadSheetGui(ByRef top_tab_page As TabPage, ByVal right_tab_attribs As belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean) As TabPage

		top_tab_page = buildBlankWorkBook(right_tab_attribs, top_tab_page)
		'set right tab loaded
		top_tab_page.Tag.rightTabPageLoaded = True

		addDataToWorkBook(right_tab_attribs.spreadRef, _assetOrgSiteVal, _assetUUIDVal, right_tab_attribs, update_test_loc)
		SelectTestTab(_ui.activeSelection.TestHistory.test_type_id)
		Return top_tab_page
	End Function

	''' <summary>
	''' Creates a hidden read-only spreadsheet with one sheet, multi-range cell, row and column
	''' selection and text cells by default, docks it into the page and wires its click,
	''' double-click and selection events. The attributes record it as spreadRef and as not loaded
	''' and become the page's Tag. _FpSpread1 and _FpSpread1_Sheet1 are overwritten on each call, so
	''' they point only at the newest spreadsheet.
	''' </summary>
	Private Function buildBlankWorkBook(ByRef right_tab_attribs As belmemexTechSummaryAttribs, ByRef top_tab_page As TabPage) As TabPage

		Dim text_cell_type As New FarPoint.Win.Spread.CellType.TextCellType

		_FpSpread1 = New FarPoint.Win.Spread.FpSpread
		_FpSpread1_Sheet1 = New FarPoint.Win.Spread.SheetView

		'FpSpread1
		Me._FpSpread1.Name = "FpSpread1"
		Me._FpSpread1.Sheets.Add(Me._FpSpread1_Sheet1)
		Me._FpSpread1.TabIndex = 0
		Me._FpSpread1_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.[ReadOnly]
		Me._FpSpread1.SelectionBlockOptions = CType(FarPoint.Win.Spread.SelectionBlockOptions.Cells Or FarPoint.Win.Spread.SelectionBlockOptions.Columns Or FarPoint.Win.Spread.SelectionBlockOptions.Rows, FarPoint.Win.Spread.SelectionBlockOptions)
		Me._FpSpread1_Sheet1.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
		Me._FpSpread1_Sheet1.Columns.Default.CellType = text_cell_type

		Me._FpSpread1.Dock = DockStyle.Fill
		top_tab_page.Controls.Add(Me._FpSpread1)
		Me._FpSpread1.Visible = False
		AddHandler Me._FpSpread1.CellClick, AddressOf FpSpread_CellClick
		AddHandler Me._FpSpread1.CellDoubleClick, AddressOf FpSpread_CellDoubleClick
		AddHandler Me._FpSpread1.SelectionChanged, AddressOf FpSpread_SelectionChanged
		right_tab_attribs.rightTabPageLoaded = False
		right_tab_attribs.spreadRef = Me._FpSpread1
		top_tab_page.Tag = right_tab_attribs
		Return top_tab_page
	End Function
	''' <summary>
	''' Fills the spreadsheet through HistorySpreadGeneration with the given scalar dataset, the
	''' form's asset dataset and _isBaselineCalculated, then calls setCurrentTestTypeCount with 0.
	''' </summary>
	Private Sub addDataToWorkBook(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByRef scalar_data_dataset As DataSet, ByVal asset_org_site As String, ByVal asset_UUID As String, ByRef right_tab_attribs As belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean)

		' Clears the first-run flag on the first fill; later calls leave it False.
		If _firstNumTestsRunOnce Then
			_firstNumTestsRunOnce = False
		End If
		Dim history_spread_generator As New HistorySpreadGeneration(MyBase.References, Me._assetDS)

		history_spread_generator.addDataToWorkBook(fp_spread, scalar_data_dataset, asset_org_site, asset_UUID, _
												right_tab_attribs, update_test_loc, _isBaselineCalculated, Nothing)

		setCurrentTestTypeCount(right_tab_attribs, 0)

	End Sub

	''' <summary>
	''' Fills the spreadsheet from a test history object through HistorySpreadGenerationObj, then
	''' stores the number of test event entries as numberOfTests and passes it to
	''' setCurrentTestTypeCount. The ProcessLayer and Alert Alarm components are looked up by name
	''' and called late-bound.
	''' </summary>
	Private Sub addDataToWorkBook(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByVal asset_org_site As String, ByVal asset_UUID As String, ByRef right_tab_attribs As belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean)

		If _firstNumTestsRunOnce Then
			_firstNumTestsRunOnce = False
		End If

		Dim oProcessLayer As Object = MyBase.References.GetComponentRef(CStr("ProcessLayer"))
		Dim oAlertAlarm As Object = MyBase.References.GetComponentRef(CStr("Alert Alarm"))
		Dim ocTHE As Object = New Object
		Try
			ocTHE = oProcessLayer.TestHistoryEventPackage
			Dim ocTH As Object = oProcessLayer.TestHistory
			' Hands the alert alarm component to the process layer's test history before filling.
			ocTH.setAARef(oAlertAlarm)

			' Whether or not the process layer calls succeed, the history used is the active
			' selection's eacTestHistory, replacing the package read just above.
			ocTHE = _ui.activeSelection.testHistory.eacTestHistory
			If right_tab_attribs.test_type_id <> _ui.activeSelection.testHistory.test_type_id Then
			End If

		Catch ex As Exception
			Debug.WriteLine("failed to retrieve PL" & ex.ToString)
			ocTHE = _ui.activeSelection.testHistory.eacTestHistory
		End Try
		Dim history_spread_generator As New HistorySpreadGenerationObj(MyBase.References)

		history_spread_generator.addDataToWorkBookForEAC(fp_spread, _
												ocTHE, right_tab_attribs, update_test_loc)
		right_tab_attribs.numberOfTests = ocTHE.testEventEntries.Count
		setCurrentTestTypeCount(right_tab_attribs, CInt(right_tab_attribs.numberOfTests))

	End Sub


#End Region

End Class
End Namespace
