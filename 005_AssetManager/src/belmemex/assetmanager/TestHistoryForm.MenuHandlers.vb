' Handles the test-history form's menu commands: baseline setting, warning-template dialogs,
' graphs, report, raw data, delete, diagnostic messages, Excel export, refresh, test-range toggles
' and printing. Most handlers pass the form's asset identity (AssetOrgSite, AssetUUID, _asDBSite,
' _asDBID, _asTypeCode, _assetName) to another component. That component is either
' _assetInterface, after it is handed the form's _pdo and _ui, or one fetched by name through
' _ui.getcomponentref. Selection-driven commands read the current grid through
' _memberSpreadSender, and several call showSelectedColumnGraph first as a gate. Printing trims
' the drag-drop spread and its dataset to _maxSpreadRows and _maxSpreadCols before drawing cell
' borders.
#Region "Imports"

Imports FarPoint.Win.Spread
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.CellType
Imports Newtonsoft.Json
Imports ZenroLin
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util.MultiLang
Imports Util.AssetPreferences
Imports belmemex.BelteDor
Imports ZenroLin.Simplified
Imports belmemex.BelteDor.Assets.Summary

#End Region
Namespace belmemex.assetmanager

    Partial Public Class TestHistoryForm
        Inherits Form


#Region "Local Variables"

#End Region


        Private Sub SetAsBaseLine_Click(sender As Object, e As System.EventArgs)
            Try
                ' The gate runs before anything is written; the baseline edit then reads test
                ' type, section id and GMT time from _ui.activeSelection.testHistory. If the
                ' section id cannot be converted by CInt, the exception lands in the Catch and the
                ' user sees the error message box.
                If Not showSelectedColumnGraph(_memberSpreadSender) Then
                    MessageBox.Show(Translate("Please select a valid test."), Translate("Set Baseline"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                _pdo.editTestBaseline(_ui.activeSelection.testHistory.test_type_id, AssetOrgSite, AssetUUID, CInt(_ui.activeSelection.testHistory.belmemex_as_sect_id), _ui.activeSelection.testHistory.gmt_date_time, 1)

                ' Redisplays the tests after the edit, with the same False argument that Refresh
                ' uses.
                showAllTests(False)
            Catch ex As Exception
                MessageBox.Show(Translate("There was an error in changing baseline status."), Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
        Private Sub AssetTemplateWarningSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs)


            Try


                ' Every _assetInterface call in this file is preceded by these two setters, so the
                ' shared interface object always works with this form's current _pdo and _ui.
                _assetInterface.setpdoRef(_pdo)
                _assetInterface.setUiRef(_ui)

                _assetInterface.assignWarningsToAsset(AssetOrgSite, AssetUUID, _asDBSite, _asDBID, _asTypeCode)

                ' Logically if warnings were appropriately assigned then there would be nothing to revert to original state in asset invokation of RefreshAssetAndGlobalCheckMenu.
                refreshAssetAndGlobalCheckMenu()


            Catch ex As Exception
                MessageBox.Show(Translate("There was an error in setting Warning Template."), Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        Private Sub GlobalTemplateWarningSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            Try

                _assetInterface.setpdoRef(_pdo)
                _assetInterface.setUiRef(_ui)
                _assetInterface.templateWarningSettingsAsset(_asDBSite, _asDBID, _asTypeCode, Me, AssetUUID, AssetOrgSite, _assetName)

            Catch ex As Exception
                MessageBox.Show(Translate("There was an error in setting Warning Template."), Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        Private Sub modelTemplateWarningSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            Try

                _assetInterface.setpdoRef(_pdo)
                _assetInterface.setUiRef(_ui)
                _assetInterface.modelWarningSettingsAsset(False, AssetOrgSite, AssetUUID, _asDBSite, _asDBID, _asTypeCode, _assetName)

            Catch ex As Exception
                MessageBox.Show(Translate("There was an error in setting Model Template."), Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        Private Sub DataGraphMenuItem_Click(sender As Object, e As EventArgs)
            Try
                ' Column indices come from the grid selection and are checked to be 1 to 5. The
                ' row 0 Tag of each column becomes a date string. Type 12 selections get an extra
                ' inrush check. Everything is then packed into DataGraphArgs for component "2".
                ' Example: selecting columns 2 to 4 gives [2, 3, 4], count 3, which passes.
                Dim indices As List(Of Integer) = GetIndicesOfSelectedColumns()
                If Not IsValidWaterfallTestSelectionCount(indices.Count) Then Exit Sub

                Dim dateList As New List(Of String)
                For Each ind In indices
                    ' These Tag strings are the values matched against gmt_event in
                    ' IsValidInrushTestSelection, so their format must match that column.
                    dateList.Add(_memberSpreadSender.ActiveSheet.Cells(0, ind).Tag)
                Next

                'Enforce all tests being of the same event when selecting an inrush test
                If _rightTabAttribs.test_type_id = 12 AndAlso Not IsValidInrushTestSelection(dateList, indices.Count) Then Exit Sub

                Dim bundle = New DataGraphArgs()
                bundle.SelectedDates = dateList
                bundle.AssetOrgSite = AssetOrgSite
                bundle.AssetUUID = AssetUUID
                bundle.AssetSectionId = _rightTabAttribs.belmemex_as_sect_id
                bundle.TestTypeId = _rightTabAttribs.test_type_id

                ' The component call and methodinterface are late-bound, so a wrong name or
                ' argument type only fails at run time, and the failure is routed to
                ' Debug.DisplayError.
                _ui.getcomponentref("2").methodinterface("displaywaterfallgraph", bundle)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

        End Sub

        ''' <summary>
        ''' Accepts counts 1 through 5 inclusive. For example, 6 shows the too-large notice and 0
        ''' shows the too-small notice, and both return False so the caller exits.
        ''' </summary>
        Private Function IsValidWaterfallTestSelectionCount(count As Integer) As Boolean
            If count > 5 Then
                InformUser.Info(Translate("You can only view up to 5 tests at one time."), Translate("Tests Selection Too Large"))
                Return False
            ElseIf count <= 0 Then
                InformUser.Info(Translate("You must select at least 1 test in order to view the graph."), Translate("Tests Selection Too Small"))
                Return False
            End If
            Return True
        End Function

        Private Function IsValidInrushTestSelection(dateList As List(Of String), selectionCount As Integer) As Boolean
            ' Counts how many selected dates have a matching row (mloc type 209) whose data_value
            ' is 6. The selection passes when all dates match or none do, and fails only when it
            ' is mixed. Example: 3 selected with 2 matches fails; 0 matches reaches the final
            ' Return True.
            Dim scalarData As DataSet = _rightTabAttribs.ScalarDataset
            Dim continuousEvents As Integer = 0

            For Each currGmtDate As String In dateList
                ' DataTable.Select expression syntax; the date string is placed inside single
                ' quotes as a string literal.
                Dim rowFilter As String = String.Format("gmt_event = '{0}' AND belmemex_mloc_type_id = 209 ", currGmtDate)
                Dim foundRows As DataRow() = scalarData.Tables("q_belmemex_test_event_num_data").Select(rowFilter)

                ' Only the first matching row is examined; a date with no matching row does not
                ' count toward continuousEvents.
                If foundRows.Length > 0 AndAlso foundRows(0)("data_value") = 6 Then
                    continuousEvents += 1
                End If
            Next

            If selectionCount = continuousEvents Then
                Return True
            ElseIf continuousEvents > 0 AndAlso continuousEvents < selectionCount Then
                InformUser.ProgramError(Translate("All tests selected must be of the same Capture Type."), Translate("Capture Type Mismatch"))
                Return False
            End If

            Return True
        End Function

        Private Function GetIndicesOfSelectedColumns() As List(Of Integer)
            Dim results As New List(Of Integer)
            Try
                ' Each selected CellRange is expanded into individual column indices, in selection
                ' order. A column covered by two ranges is added twice. Example: a range at Column
                ' 3 with ColumnCount 2 gives lastCol 4 and adds 3 and 4.
                Dim sel As FarPoint.Win.Spread.Model.CellRange() = CType(_memberSpreadSender, FarPoint.Win.Spread.FpSpread).ActiveSheet.GetSelections()

                For Each currRange As FarPoint.Win.Spread.Model.CellRange In sel
                    Dim lastCol As Integer = currRange.Column + currRange.ColumnCount - 1
                    For i As Integer = currRange.Column To lastCol
                        results.Add(i)
                    Next
                Next

            Catch ex As Exception
                ' On an error the message is shown and whatever indices were gathered so far are
                ' returned, so callers still receive a list, possibly empty.
                Debug.DisplayError(ex, "")
            End Try

            Return results
        End Function

        Private Sub MenuItemGraph_Click(ByVal sender As Object, ByVal e As EventArgs)

            ' Checks run in order: a spread must exist, at least one selection must exist, and the
            ' first range must span more than one column. The chart is drawn only when there are
            ' at most 12 ranges and the first range has at most 12 rows. Example: one range of 13
            ' rows shows the limit message.
            If _memberSpreadSender Is Nothing Then
                MessageBox.Show(Translate("A selection of data must be made to populate the graph"), Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim sels As FarPoint.Win.Spread.Model.CellRange() = _memberSpreadSender.ActiveSheet.GetSelections()
            If _memberSpreadSender.ActiveSheet.GetSelections.length = 0 Then
                MessageBox.Show(Translate("A selection of data must be made to populate the graph."), Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            ' Only the first range is inspected for column and row counts; later ranges are not
            ' checked here.
            If sels(0).ColumnCount = 1 Then
                MessageBox.Show(Translate("Please select measured data across columns from multiple tests to graph."), Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If _memberSpreadSender.ActiveSheet.GetSelections.length <= 12 And sels(0).RowCount <= 12 Then
                graphHistoryChartSelection()
            ElseIf _memberSpreadSender.ActiveSheet.GetSelections.length > 12 Or sels(0).RowCount > 12 Then
                MessageBox.Show(Translate("The maxium number of data points to graph cannot exceed 12. Select fewer rows to compare the data."), Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Sub MenuItemReport_Click(ByVal sender As Object, ByVal e As EventArgs)

            Try
                ' rptRef is typed Object, so showSinglePageHistoryReport is resolved late-bound,
                ' and the spread itself is passed to the report component.
                Dim rptRef As Object = _ui.getcomponentref("Report")
                rptRef.showSinglePageHistoryReport(_memberSpreadSender)
            Catch ex As Exception
                MessageBox.Show(Translate("There was an error in creating the report."), Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        Private Sub MenuItemRawData_Click(ByVal sender As Object, ByVal e As EventArgs)

            ' Uses the same selection gate as SetAsBaseLine_Click before dataButtonClick runs.
            If Not showSelectedColumnGraph(_memberSpreadSender) Then
                MessageBox.Show(Translate("Please select a valid test."), Translate("View Raw Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            dataButtonClick()

        End Sub

        Private Sub Delete_Click(ByVal sender As Object, ByVal e As EventArgs)

            deleteSelectedTest()

        End Sub

        Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)

            Dim aryAttribs(5) As String

            Dim composeMsg As New composeDiagnosticMsg
            Dim cntrllerMessaging As Object

            Try
                ' The Messaging component is fetched by name and driven late-bound with the
                ' "composeDiagnosticMsg" command. Section and test type come from the form's local
                ' copies rather than _rightTabAttribs.
                cntrllerMessaging = _ui.getComponentRef("Messaging")
                composeMsg.AssetOrgSite = AssetOrgSite
                composeMsg.MsgTypeId = "1" 'Test message
                composeMsg.BelmemexAssetSectionId = _belmemexASSectIDLocalCopy
                composeMsg.TestTypeID = _testTypeIDLocalCopy
                composeMsg.AssetName = _assetName
                composeMsg.AssetUUID = AssetUUID
                cntrllerMessaging.methodInterface("composeDiagnosticMsg", composeMsg)

            Catch ex As Exception
                MessageBox.Show(Translate("There was an error in composing the message."), Translate("Compose Message"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Private Sub saveExcel_Click(ByVal sender As Object, ByVal e As EventArgs)

            Dim export As New HistoryExportToExcel(refs)
            ' The selected right tab's Tag must be a belmemexTechSummaryAttribs. Any other type
            ' makes CType throw.
            Dim rightTab As TabPage = _rightTabControl.TabPages(_rightTabControl.SelectedIndex)
            Dim tabAttributes = CType(rightTab.Tag, belmemexTechSummaryAttribs)

            ' The export receives the form's selection, the window title as text, and the tab
            ' attributes cast above.
            export.Export(selection, Me.Text, tabAttributes)

        End Sub

        Private Sub Exit_Click(ByVal sender As Object, ByVal e As EventArgs)

            Me.Close()

        End Sub

        Private Sub Refresh_Click(ByVal sender As Object, ByVal e As EventArgs)

            ' Tests are redisplayed first; then the location combo is set back by text. Whatever
            ' SelectedIndex the combo ends at is copied into both _rightTabAttribs and the Tag of
            ' the viewed tab.
            showAllTests(False)
            Dim i As Integer
            Dim tabValue As Integer
            i = _leftTabControl.SelectedIndex
            ' _viewedTests is indexed by the left tab position, and its value picks which child
            ' tab's Tag is updated below.
            tabValue = _viewedTests(i)
            'We must set the testLocation to the index of the location of the asset 
            ComboBoxTestLocation.Text = _testLocName
            _rightTabAttribs.testLocSelectedIndex = ComboBoxTestLocation.SelectedIndex
            ' The path runs from the left tab page, to its first child control, to the child at
            ' tabValue; Tag is accessed late-bound, so that Tag must expose testLocSelectedIndex.
            _leftTabControl.Controls(i).Controls(0).Controls(tabValue).Tag.testLocSelectedIndex = ComboBoxTestLocation.SelectedIndex

        End Sub

        Private Sub Asset_Click(ByVal sender As Object, ByVal e As EventArgs)

            _assetInterface.setpdoRef(_pdo)
            _assetInterface.setUiRef(_ui)
            _assetInterface.showWarningSettings(False, AssetOrgSite, AssetUUID, _assetName, _asDBID, _asDBSite, _asTypeCode)

        End Sub

        Private Sub Global_Click(ByVal sender As Object, ByVal e As EventArgs)

            _assetInterface.setpdoRef(_pdo)
            _assetInterface.setUiRef(_ui)
            ' Global and model settings are opened with a True flag and empty strings in place of
            ' the asset identity used by Asset_Click.
            _assetInterface.showGlobalWarningSettings(True, "", "", "", "", "", "")

        End Sub

        Private Sub Model_Click(ByVal sender As Object, ByVal e As EventArgs)

            _assetInterface.setpdoRef(_pdo)
            _assetInterface.setUiRef(_ui)
            _assetInterface.showModelWarningSettings(True, "", "", "", "", "", "", "")

        End Sub

        Private Sub MenuItemAllTests_Click(ByVal sender As Object, ByVal e As EventArgs)

            ' The two range items act as a pair through _showAllTestsLastToggleButtonRef, which
            ' must already point at an item. When a different item is clicked, the previous item
            ' takes the clicked item's checked state and the clicked one flips. Example: the
            ' previous item is checked and the clicked one is unchecked, so the previous becomes
            ' False and the clicked one True.
            Dim menuItem As ToolStripMenuItem

            menuItem = CType(sender, ToolStripMenuItem)

            ' Set before the redisplay so showAllTests runs with this flag already True.
            _firstNumTestsRunOnce = True
            ' Clicking the item that is already the last toggle leaves both check states
            ' unchanged.
            If _showAllTestsLastToggleButtonRef IsNot menuItem Then
                _showAllTestsLastToggleButtonRef.Checked = menuItem.Checked
                menuItem.Checked = Not menuItem.Checked
            End If
            showAllTests(True)
            _showAllTestsLastToggleButtonRef = CType(sender, ToolStripMenuItem)

        End Sub

        Private Sub MenuItemFromLastBaseline_Click(ByVal sender As Object, ByVal e As EventArgs)

            Dim menuItem As ToolStripMenuItem
            menuItem = CType(sender, ToolStripMenuItem)
            _firstNumTestsRunOnce = True
            ' Same toggle logic as MenuItemAllTests_Click, but showAllTests(False) runs both
            ' before and after the check states change.
            showAllTests(False)
            If _showAllTestsLastToggleButtonRef IsNot menuItem Then
                _showAllTestsLastToggleButtonRef.Checked = menuItem.Checked
                menuItem.Checked = Not menuItem.Checked
            End If
            showAllTests(False)
            _showAllTestsLastToggleButtonRef = CType(sender, ToolStripMenuItem)

        End Sub

        Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            print(False)
        End Sub

        Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            print(True)
        End Sub

        Private Sub print(ByVal IsPreview As Boolean)
            Dim spread As FarPoint.Win.Spread.FpSpread
            Dim ds As DataSet
            Dim DropTarget As String = ""

            ' When a spread is active, SetDragDropSpread is called with an empty drop target
            ' before the drag-drop report items are inspected.
            If Not _memberSpreadSender Is Nothing Then
                SetDragDropSpread(DropTarget)
            End If
            If _ui.activeselection.reportitems_dragdrop.Spread Is Nothing Then
                MessageBox.Show(Translate("No test data for selected asset and test."), Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            spread = New FarPoint.Win.Spread.FpSpread
            ds = New DataSet
            If _ui.activeselection.reportitems_dragdrop.Spread Is Nothing Then
                spread = TrimSpread(_memberSpreadSender)
            Else
                spread = TrimSpread(_ui.activeselection.reportitems_dragdrop.spread)
                ds = TrimData(_ui.activeselection.reportitems_dragdrop.spreadinfo)
            End If
            ' Applies a 1-pixel light gray border across every cell, from row 0 and column 0 to
            ' the last row and column of the trimmed spread.
            spread.ActiveSheet.Cells(0, 0, spread.ActiveSheet.RowCount - 1, spread.ActiveSheet.ColumnCount - 1).Border = New FarPoint.Win.LineBorder(Color.LightGray, 1)

        End Sub

        Public Function TrimData(ByVal ds As DataSet) As DataSet
            ' Works on a copy, so the caller's dataset is untouched. Rows of "DragDrop" are
            ' deleted from the last index down to _maxSpreadRows, keeping the first _maxSpreadRows
            ' rows. Example: 30 rows with a limit of 24 deletes indices 29 to 24 and keeps 24.
            Dim test_ds As New DataSet
            Dim maxRows As Short = 24 'Report can take 23 rows, starting at zero row of spread. 
            Dim i As Short = 0

            test_ds = ds.Copy()
            If Not test_ds.Tables("DragDrop") Is Nothing Then
                i = test_ds.Tables("DragDrop").Rows.Count - 1
                'Go thru the table backwards deleting rows
                While i > _maxSpreadRows - 1
                    ' Walking backwards keeps lower indices valid even when Delete removes a row
                    ' at once, as it does for rows not yet accepted. AcceptChanges then drops the
                    ' rows marked deleted.
                    test_ds.Tables("DragDrop").Rows(i).Delete()
                    i -= 1
                End While
                test_ds.Tables("DragDrop").AcceptChanges()
            End If
            Return test_ds
        End Function


        ''' <summary>
        ''' Trims the passed spread in place and returns the same object; any exception is rethrown
        ''' to the caller.
        ''' </summary>
        Public Function TrimSpread(ByVal fps As FarPoint.Win.Spread.FpSpread) As FarPoint.Win.Spread.FpSpread
            Dim rows As Integer
            Dim cols As Integer
            Try
                rows = fps.ActiveSheet.Rows.Count
                If rows > _maxSpreadRows Then
                    ' Removal starts at _maxSpreadRows - 1, so the final row survives. Example: 30
                    ' rows with a limit of 24 removes 6 rows at indices 23 to 28, leaving rows 0
                    ' to 22 plus the former row 29.
                    fps.ActiveSheet.Rows.Remove(_maxSpreadRows - 1, rows - _maxSpreadRows)
                End If
                cols = fps.ActiveSheet.Columns.Count
                If cols > _maxSpreadCols Then
                    ' When cell (4, 1) reads "baseline" in any case, columns 0 and 1 are kept and
                    ' removal starts at column 2; otherwise only column 0 is kept. Example: 10
                    ' columns with a limit of 6 removes 4, leaving exactly 6. Reading this cell
                    ' needs at least 5 rows and 2 columns.
                    If fps.ActiveSheet.Cells(4, 1).Text.ToLower = "baseline" Then
                        fps.ActiveSheet.Columns.Remove(2, cols - _maxSpreadCols)
                    Else
                        fps.ActiveSheet.Columns.Remove(1, cols - _maxSpreadCols)
                    End If
                End If
                Return fps
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
