' Handles the test-history form's context-menu actions. showRelevantAssignToMenu builds a one-row
' multi-asset dataset from the form's asset keys and asks _pdo for the assignment summary. It then
' sets which assign-to drop-down items are enabled, visible and checked. Most click handlers
' forward to methods of the same form class; the two baseline handlers change the baseline, reset
' caches for the active test's type and section, and reload the tech-class panel. The graph,
' report and raw-data handlers all read the selection through the shared _memberSpreadSender
' reference, and two helpers validate waterfall selection counts and capture-type consistency.
Imports AssetManager.UserInterfaceManager
Imports System.Drawing.Drawing2D
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util

Namespace belmemex.assetmanager
    Partial Public Class FormTestHistory
        Inherits Form

#Region "Private Members"

#End Region

#Region "Menu Methods"

        ''' <summary>
        ''' The argument is late-bound, so it must expose DropDownItems at run time, and each item
        ''' must expose Name, Visible, Checked and Enabled. Any exception in the procedure lands in
        ''' the outer handler, which shows one generic message. Settings applied before the failure
        ''' stay in place.
        ''' </summary>
        Friend Sub showRelevantAssignToMenu(ByRef menu_item_ref_array_list As Object)

            '*******************************************
            Dim l_assign_asset_menuitem As Object = Nothing
            Dim l_assign_global_menuitem As Object = Nothing
            Dim l_assign_model_menuitem As Object = Nothing

            '*******************************************
            'get the asset attribs for in case it is an EMAX
            'check which of the drop down buttons is relevant
            Dim lds_assign_to_asset_settings As DataSet
            Dim lds_multi_asset_dataset As DataSet = BelmemexDataset.GetMultiAssetDataset()
            Dim ldr_tech_summary_attribs As DataRow
            Dim li_start As Integer
            Dim lo_junk As Object
            Dim loc_item As Object

            Try

                ' Every drop-down item is matched by Name, and items with other names are ignored.
                ' If a name occurs twice, the last match wins. If an expected name is absent, its
                ' variable stays Nothing, and the first property set on it throws into the outer
                ' handler.
                For li_start = 0 To menu_item_ref_array_list.DropDownItems.Count - 1
                    lo_junk = menu_item_ref_array_list.DropDownItems(li_start)
                    If lo_junk IsNot Nothing Then
                        loc_item = menu_item_ref_array_list.DropDownItems(li_start)
                        If loc_item.Name IsNot Nothing Then
                            loc_item = menu_item_ref_array_list.DropDownItems(li_start)
                            If loc_item.Name = "assignToAsset" Then l_assign_global_menuitem = loc_item
                            loc_item = menu_item_ref_array_list.DropDownItems(li_start)
                            If loc_item.Name = "assignToGlobal" Then l_assign_asset_menuitem = loc_item
                            loc_item = menu_item_ref_array_list.DropDownItems(li_start)
                            If loc_item.Name = "assignToModel" Then l_assign_model_menuitem = loc_item
                        End If
                    End If
                Next li_start

                'get a blank row
                ldr_tech_summary_attribs = lds_multi_asset_dataset.Tables("MultiAssetDataset").NewRow

                'assign pkid to minimum amount of data fields
                ldr_tech_summary_attribs("asset_org_site") = _assetOrgSiteVal
                ' Only the site and UUID are filled in; the other columns of the new row keep
                ' whatever NewRow gives them.
                ldr_tech_summary_attribs("asset_UUID") = _assetUUIDVal

                'attach row to the dataset
                lds_multi_asset_dataset.Tables("MultiAssetDataset").Rows.Add(ldr_tech_summary_attribs)

                ' From here on, only the first row of the first table of this summary is read, so
                ' every later check assumes the summary returned at least one row.
                lds_assign_to_asset_settings = _pdo.GetAssetAssignmentSummaryList(lds_multi_asset_dataset)

                ' Internal users and development mode always get the model item enabled; everyone
                ' else depends on the component access check. Because this is Or rather than
                ' OrElse, both properties are always evaluated.
                If _ui.IsInternal Or _ui.DevelopmentMode Then
                    l_assign_model_menuitem.enabled = True
                Else
                    l_assign_model_menuitem.enabled = _ui.checkComponentAccess(4)
                End If
                If _references.ActiveSelection.appMode = AppMode.MonitorMode Then

                    ' Failures inside this block are swallowed, so visibility stays as it was and
                    ' the method continues. An empty summary then throws at the next Rows(0) read
                    ' below, in the outer handler. Example: lc_aa_tmp_id "1" hides the asset and
                    ' model items. If it is not "1", a warning_assignment_index of "2" or "3"
                    ' shows the model item and hides the asset item. Any other index, such as "1",
                    ' shows the asset item and hides the model item.
                    Try
                        If lds_assign_to_asset_settings.Tables(0).Rows(0).Item("lc_aa_tmp_id") = "1" Then
                            l_assign_asset_menuitem.visible = False
                            l_assign_model_menuitem.visible = False
                        ElseIf lds_assign_to_asset_settings.Tables(0).Rows(0).Item("warning_assignment_index").ToString = "2" Or lds_assign_to_asset_settings.Tables(0).Rows(0).Item("warning_assignment_index").ToString = "3" Then
                            l_assign_asset_menuitem.visible = False
                            l_assign_model_menuitem.visible = True
                        Else
                            l_assign_asset_menuitem.visible = True
                            l_assign_model_menuitem.visible = False
                        End If

                    Catch ex As Exception

                    End Try
                Else
                    ' Runs outside monitor mode only, so the monitor-mode block above keeps its own
                    ' visibility. If the summary has no rows, reading Rows(0) throws into the outer
                    ' handler.
                    If lds_assign_to_asset_settings.Tables(0).Rows(0).Item("warning_assignment_index") = "2" Then
                        l_assign_asset_menuitem.Visible = False
                    Else
                        l_assign_asset_menuitem.Visible = True
                    End If
                End If

                'check the default alarm selection from database and mark on menu accordingly
                'local_aa values = (2 - global, 1 - asset, 0 - EMAX)
                'Warning_assignment_index values =  (1 - local, 2 - global, 3 model)
                If lds_assign_to_asset_settings.Tables(0).Rows(0).Item("local_aa") = "0" Then
                    ' Example: local_aa "0" with index "1" checks only the asset item, and with
                    ' index "3" checks only the model item. Any other index clears all three check
                    ' marks.
                    Select Case lds_assign_to_asset_settings.Tables(0).Rows(0).Item("warning_assignment_index").ToString
                        Case "1"
                            l_assign_asset_menuitem.Checked = True
                            l_assign_model_menuitem.Checked = False
                            l_assign_global_menuitem.Checked = False
                        Case "2", "3"
                            l_assign_model_menuitem.Checked = True
                            l_assign_asset_menuitem.Checked = False
                            l_assign_global_menuitem.Checked = False
                        Case Else
                            l_assign_asset_menuitem.Checked = False
                            l_assign_model_menuitem.Checked = False
                            l_assign_global_menuitem.Checked = False
                    End Select
                Else
                    ' Any local_aa other than "0", such as "1" or "2", checks only the global
                    ' item.
                    l_assign_global_menuitem.Checked = True
                    l_assign_asset_menuitem.Checked = False
                    l_assign_model_menuitem.Checked = False
                End If

                'always default it to visible
                l_assign_global_menuitem.Visible = True

                '1-Asset, 2-Global, 3-Model
                Dim lds_default_alarm_settings As DataSet = _pdo.getEAMOnSegment(_ui.activeselection.segment.segment_uuid)

                ' This runs last, so it overrides the visibility set above. When the active
                ' segment returns at least one row and local_aa is "1", the asset and model items
                ' are hidden. The global item was made visible just before this and is not touched
                ' here.
                If lds_default_alarm_settings.Tables(0).Rows.Count > 0 Then
                    'check local and global template
                    '2-local, 1-global
                    If lds_assign_to_asset_settings.Tables(0).Rows(0).Item("local_aa") = "1" Then
                        l_assign_asset_menuitem.visible = False
                        l_assign_model_menuitem.visible = False
                    End If
                End If

            Catch ex As Exception
                ' This is the single error path for the whole method; the exception detail is not
                ' shown.
                MessageBox.Show(MultiLang.Translate("Error in checking default alarm setting"), MultiLang.Translate("Alarm Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub


        ''' <summary>
        ''' Each of these handlers only forwards the menu action to the matching form method.
        ''' </summary>
        Private Sub TestLocationMenuItem_Click(sender As Object, e As EventArgs)
            ChangeSelectedTestLocation()
        End Sub

        Private Sub HideRows_Click(sender As Object, e As EventArgs)
            hideRows()
        End Sub

        Private Sub HideColumns_Click(sender As Object, e As EventArgs)
            hideColumn()
        End Sub

        Private Sub ShowAllRows_Click(sender As Object, e As EventArgs)
            showAllRows()
        End Sub

        Private Sub ShowAllColumns_Click(sender As Object, e As EventArgs)
            showAllColumns()
        End Sub

        ''' <summary>
        ''' Check marks are recomputed each time this handler runs rather than kept from an earlier
        ''' state.
        ''' </summary>
        Private Sub MenuItem_Select(sender As Object, e As EventArgs)
            refreshAssetAndGlobalCheckMenu()
        End Sub

        ''' <summary>
        ''' The order matters. The baseline is undone first, then caches keyed by the active test's
        ''' type and section are reset so that no stale values are reused, and then the panel is
        ''' reloaded. Only a class name exactly equal to "EMAX" loads the EMAX panel; any other
        ''' name, including a different letter case, loads AXIAL.
        ''' </summary>
        Private Sub SetAsBaseLineOff_Click(sender As Object, e As EventArgs)
            UndoAsBaseline()
            ResetAllCache(_ui.activeSelection.testHistory.test_type_id, _ui.activeSelection.testHistory.belmemex_as_sect_id)
            If _ui.activeSelection.testHistory.belmemex_class_name = "EMAX" Then
                LoadTechClassTypePanel(ZenroLin.BelmemexTechClass.EMAX)
            Else
                LoadTechClassTypePanel(ZenroLin.BelmemexTechClass.AXIAL)
            End If
        End Sub

        ''' <summary>
        ''' Same reset-and-reload sequence as the handler above, but it marks the baseline instead
        ''' of removing it.
        ''' </summary>
        Private Sub SetAsBaseLine_Click(sender As Object, e As EventArgs)
            SetAsBaseline()
            ResetAllCache(_ui.activeSelection.testHistory.test_type_id, _ui.activeSelection.testHistory.belmemex_as_sect_id)
            If _ui.activeSelection.testHistory.belmemex_class_name = "EMAX" Then
                LoadTechClassTypePanel(ZenroLin.BelmemexTechClass.EMAX)
            Else
                LoadTechClassTypePanel(ZenroLin.BelmemexTechClass.AXIAL)
            End If
        End Sub

        Private Sub AssetTemplateWarningSettings_Click(sender As Object, e As EventArgs)
            ViewAssetTemplateWarningSettings()
        End Sub

        Private Sub GlobalTemplateWarningSettings_Click(sender As Object, e As EventArgs)
            ViewGlobalTemplateWarningSettings()
        End Sub

        Private Sub modelTemplateWarningSettings_Click(sender As Object, e As EventArgs)
            ViewModelTemplateWarningSettings()
        End Sub

        Private Sub DataGraphMenuItem_Click(sender As Object, e As EventArgs)
            DisplayWaterfallGraph()
        End Sub

        ''' <summary>
        ''' Valid counts are 1 through 5 inclusive. Example: 6 gives the too-large message, and 0 or
        ''' a negative value gives the too-small one. Each failure informs the user before returning
        ''' False.
        ''' </summary>
        Private Function IsValidWaterfallTestSelectionCount(count As Integer) As Boolean

            If count > 5 Then
                InformUser.Info(MultiLang.Translate("You can only view up to 5 tests at one time."), MultiLang.Translate("Tests Selection Too Large"))
                Return False
            End If

            If count <= 0 Then
                InformUser.Info(MultiLang.Translate("You must select at least 1 test in order to view the graph."), MultiLang.Translate("Tests Selection Too Small"))
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' For each date, the scalar event table is filtered on that gmt_event and on
        ''' belmemex_mloc_type_id 209, and only the first matching row is used. A date counts when
        ''' that row's data_value equals 6; a date with no matching row does not count.
        ''' </summary>
        Private Function IsValidInrushTestSelection(date_list As List(Of String), selection_count As Integer) As Boolean
            'get measured data
            Dim lds_dataset As DataSet = _rightTabAttribs.ScalarDataset

            Dim inrush_count As Integer = 0
            For Each gmt_date As String In date_list

                Dim lstr_filter As String = $"gmt_event = '{gmt_date}' AND belmemex_mloc_type_id = 209 "
                Dim ldra_rows() As DataRow = lds_dataset.Tables("q_belmemex_test_event_num_data").Select(lstr_filter)
                If ldra_rows.Length > 0 Then
                    If ldra_rows(0).Item("data_value") = 6 Then
                        inrush_count += 1
                    End If
                End If
            Next

            ' Only a partial match fails. Example: with 3 selected and 1 counted, the mismatch
            ' error is shown. With 0 or 3 counted, the result is True.
            If inrush_count = selection_count Then

            ElseIf inrush_count > 0 AndAlso inrush_count < selection_count Then
                InformUser.ProgramError(MultiLang.Translate("All tests selected must be of the same Capture Type."), MultiLang.Translate("Capture Type Mismatch"))
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Each selected range is expanded into all of its column indices, in selection order.
        ''' Example: a range starting at column 2 with ColumnCount 3 adds 2, 3 and 4. Overlapping
        ''' ranges add duplicates. On an error, such as a sender that is not an FpSpread, the error
        ''' is displayed and the indices gathered so far are returned.
        ''' </summary>
        Private Function GetIndicesOfSelectedColumns() As List(Of Integer)
            Dim indices_list As New List(Of Integer)

            Try
                Dim test_column_indices_list() As FarPoint.Win.Spread.Model.CellRange = CType(_memberSpreadSender, FpSpread).ActiveSheet.GetSelections()

                For Each test_column_index_ref As FarPoint.Win.Spread.Model.CellRange In test_column_indices_list
                    Dim column_end_index As Integer = test_column_index_ref.Column + test_column_index_ref.ColumnCount - 1
                    For i As Integer = test_column_index_ref.Column To column_end_index
                        indices_list.Add(i)
                    Next
                Next
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try


            Return indices_list
        End Function

        ''' <summary>
        ''' The checks run in this order: no spread, no selection, a first range only one column
        ''' wide, and then the 12-point limit. Only the first range's shape is examined. Example:
        ''' one range of 3 columns by 5 rows is graphed, while 3 columns by 13 rows gets the limit
        ''' message.
        ''' </summary>
        Private Sub MenuItemGraph_Click(sender As Object, e As EventArgs)

            If _memberSpreadSender Is Nothing Then
                MessageBox.Show(MultiLang.Translate("A selection of data must be made to populate the graph"),
                                MultiLang.Translate("Graph Data"),
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            Else
                Dim cellRange As FarPoint.Win.Spread.Model.CellRange() = _memberSpreadSender.ActiveSheet.GetSelections()
                If _memberSpreadSender.ActiveSheet.GetSelections().length = 0 Then
                    MessageBox.Show(MultiLang.Translate("A selection of data must be made to populate the graph."),
                                    MultiLang.Translate("Graph Data"),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                ElseIf cellRange(0).ColumnCount = 1 Then
                    MessageBox.Show(MultiLang.Translate("Please select measured data across columns from multiple tests to graph."),
                                    MultiLang.Translate("Graph Data"),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)

                ElseIf (_memberSpreadSender.ActiveSheet.GetSelections().length <= 12 And cellRange(0).RowCount <= 12) Then
                    graphHistoryChartSelection()
                ElseIf (_memberSpreadSender.ActiveSheet.GetSelections().length > 12 Or cellRange(0).RowCount > 12) Then
                    MessageBox.Show(MultiLang.Translate("The maxium number of data points to graph cannot exceed 12. Select fewer rows to compare the data."),
                                    MultiLang.Translate("Graph Data"),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                End If
            End If
        End Sub

        ''' <summary>
        ''' The report is built from whatever spread _memberSpreadSender currently refers to.
        ''' </summary>
        Private Sub MenuItemReport_Click(sender As Object, e As EventArgs)

            Try
                ' Any failure while building the report is shown to the user.
                _report.showSinglePageHistoryReport(_memberSpreadSender)

            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("There was an error in creating the report."), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        ''' <summary>
        ''' dataButtonClick runs only when showSelectedColumnGraph returns True. Otherwise the error
        ''' is shown and the handler returns without opening the data view.
        ''' </summary>
        Private Sub MenuItemRawData_Click(sender As Object, e As EventArgs)
            If Not showSelectedColumnGraph(_memberSpreadSender) Then

                MessageBox.Show(MultiLang.Translate("Please select a valid test."),
                        MultiLang.Translate("View Raw Data"),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error)
                Return
            End If

            dataButtonClick()
        End Sub

#End Region

    End Class


End Namespace
