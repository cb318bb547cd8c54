' Wires the test history form's menus to its operations and sets up the assign-to submenu from an
' assignment summary fetched for the current asset. showRelevantAssignToMenu finds three submenu
' items by name and sends a one-row request built from the form's asset org site and UUID. It then
' sets each item's enabled, visible and checked state from the first summary row, and review mode
' changes which items show. The selection helpers check the spread selection or test list against
' count limits and capture-type matching before any graph is drawn. Most handlers swallow errors
' or turn them into message boxes, so a failure ends the handler instead of propagating.
Imports System.Collections.Generic
Imports ZenroLin

Namespace belmemex.assetmanager
Partial Public Class FormEACTestHistory
    Inherits Global.belmemex.util.BelmemexForm

#Region "Data members"

#End Region

#Region "Methods - General"
    ''' <summary>
    ''' The parameter is late bound, so any object with a DropDownItems collection works. Items are
    ''' matched by Name, so renaming the designer items silently breaks this method. If any of the
    ''' three items is missing, its variable stays Nothing, the first late-bound call on it throws,
    ''' and the outer handler shows the error box.
    ''' </summary>
    Friend Sub showRelevantAssignToMenu(ByRef menu_item_ref_array_list As Object)
        Dim sentDs As DataSet
        Dim recDs As DataSet = Global.belmemex.util.BelmemexDataset.GetMultiAssetDataset()
        Dim assetGlobalAss As Object = Nothing
        Dim localAssMenuItem As Object = Nothing
        Dim modelAssMenuItem As Object = Nothing
        Try
            ' The loop scans every child item, so if two children share a name, the later one
            ' wins.
            For i As Integer = 0 To menu_item_ref_array_list.DropDownItems.Count - 1 Step 1
                If menu_item_ref_array_list.DropDownItems(i) IsNot Nothing Then
                    If menu_item_ref_array_list.DropDownItems(i).Name IsNot Nothing Then
                        If menu_item_ref_array_list.DropDownItems(i).Name = "assignToAsset" Then
                            assetGlobalAss = menu_item_ref_array_list.DropDownItems(i)
                        End If
                        If menu_item_ref_array_list.DropDownItems(i).Name = "assignToGlobal" Then
                            localAssMenuItem = menu_item_ref_array_list.DropDownItems(i)
                        End If
                        If menu_item_ref_array_list.DropDownItems(i).Name = "assignToModel" Then
                            modelAssMenuItem = menu_item_ref_array_list.DropDownItems(i)
                        End If
                    End If
                End If
            Next
            ' The service takes a dataset of assets, so a single row carrying the current asset's
            ' org site and UUID is added to the empty MultiAssetDataset table.
            Dim r1 As DataRow = recDs.Tables("MultiAssetDataset").NewRow()
            r1("asset_org_site") = _assetOrgSiteVal
            r1("asset_UUID") = _assetUUIDVal
            recDs.Tables("MultiAssetDataset").Rows.Add(r1)
            Dim rdB As Object 'Report Data Bus Object type passed by reference. Do not strongly type this declaration
            ' Only the first row of the first table in the returned dataset is read below. An
            ' empty result throws in the review block's inner handler, or else in the outer one.
            rdB = _pdo.GetAssetAssignmentSummaryList(recDs)
            sentDs = CType(rdB, System.Data.DataSet)
            ' Internal users and development mode always get the model item enabled. Everyone else
            ' gets whatever the component access check returns for id 4.
            If _ui.IsInternal Or _ui.DevelopmentMode Then
                modelAssMenuItem.enabled = True
            Else
                modelAssMenuItem.enabled = _ui.checkComponentAccess(4)
            End If
            ' In review mode the summary decides visibility. lc_aa_tmp_id "1" hides both the
            ' global-named and model items. Otherwise a warning_assignment_index of "2" or "3"
            ' shows only the model item, and any other index shows only the global-named item.
            If MyBase.References.ActiveSelection.appMode = Global.belmemex.util.AppMode.Review Then
                Try
                    If sentDs.Tables(0).Rows(0).Item("lc_aa_tmp_id") = "1" Then
                        localAssMenuItem.visible = False
                        modelAssMenuItem.visible = False
                    Else
                        Select Case sentDs.Tables(0).Rows(0).Item("warning_assignment_index").ToString
                            Case "2", "3"
                                localAssMenuItem.visible = False
                                modelAssMenuItem.visible = True
                            Case Else
                                localAssMenuItem.visible = True
                                modelAssMenuItem.visible = False
                        End Select
                    End If
                Catch ex As Exception
                    ' nothing
                End Try
            Else
                ' Runs outside review mode only, so the review block above keeps its own
                ' visibility for localAssMenuItem.
                If sentDs.Tables(0).Rows(0).Item("warning_assignment_index") = "2" Then
                    localAssMenuItem.Visible = False
                Else
                    localAssMenuItem.Visible = True
                End If
            End If
            ' A local_aa of "0" picks one checked item from the index: "1" checks the global-named
            ' item, "2" or "3" checks the model item, and anything else leaves all three
            ' unchecked. Any other local_aa value checks only the asset item. For example,
            ' local_aa "0" with index "3" checks only the model item.
            If sentDs.Tables(0).Rows(0).Item("local_aa") = "0" Then
                Select Case sentDs.Tables(0).Rows(0).Item("warning_assignment_index").ToString
                    Case "1"
                        localAssMenuItem.Checked = True
                        modelAssMenuItem.Checked = False
                        assetGlobalAss.Checked = False
                    Case "2", "3"
                        modelAssMenuItem.Checked = True
                        localAssMenuItem.Checked = False
                        assetGlobalAss.Checked = False
                    Case Else
                        localAssMenuItem.Checked = False
                        modelAssMenuItem.Checked = False
                        assetGlobalAss.Checked = False
                End Select
            Else
                'then set the global test templ to false.
                assetGlobalAss.Checked = True
                localAssMenuItem.Checked = False
                modelAssMenuItem.Checked = False
            End If
            ' This runs last, so it is skipped whenever an earlier step throws. In that case the
            ' asset item keeps its previous visibility.
            assetGlobalAss.Visible = True
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Error in checking default alarm setting"), Global.belmemex.util.MultiLang.Translate("Alarm Template"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Interface Events"

    Private Sub TestLocationMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChangeSelectedTestLocation()
    End Sub
    Private Sub HideRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        hideRows()
    End Sub

    Private Sub HideColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        hideColumn()
    End Sub

    Private Sub ShowAllRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        showAllRows()
    End Sub

    Private Sub ShowAllColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        showAllColumns()
    End Sub

    ''' <summary>
    ''' Runs when the menu is selected, so the asset and global check marks are recomputed each time
    ''' the menu opens.
    ''' </summary>
    Private Sub MenuItem_Select(ByVal sender As System.Object, ByVal e As System.EventArgs)
        refreshAssetAndGlobalCheckMenu()

    End Sub
    Private Sub SetAsBaseLineOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UndoAsBaseline()
    End Sub

    Private Sub SetAsBaseLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetAsBaseline()

    End Sub
    Private Sub AssetTemplateWarningSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ViewAssetTemplateWarningSettings()
    End Sub

    Private Sub GlobalTemplateWarningSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ViewGlobalTemplateWarningSettings()
    End Sub

    Private Sub modelTemplateWarningSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ViewModelTemplateWarningSettings()
    End Sub


    Private Sub DataGraphMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DisplayWaterfallGraph()
    End Sub

    ''' <summary>
    ''' Accepts 1 to 5 tests and tells the user why any other count fails. For example, 6 fails with
    ''' the too-large message and 0 fails with the too-small one.
    ''' </summary>
    Private Function IsValidWaterfallTestSelectionCount(count As Integer) As Boolean
        If count > 5 Then
            InformUser.Info(Global.belmemex.util.MultiLang.Translate("You can only view up to 5 tests at one time."), Global.belmemex.util.MultiLang.Translate("Tests Selection Too Large"))
            Return False
        ElseIf count <= 0 Then
            InformUser.Info(Global.belmemex.util.MultiLang.Translate("You must select at least 1 test in order to view the graph."), Global.belmemex.util.MultiLang.Translate("Tests Selection Too Small"))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True when every selected test is counted or none is, and False only for a partial
    ''' mix.
    ''' </summary>
    Private Function IsValidInrushTestSelection(date_list As List(Of String), selection_count As Integer) As Boolean
        Dim ds As DataSet = _rightTabAttribs.ScalarDataset
        Dim inrush_test_count As Integer = 0
        For Each dte As String In date_list
            ' Only rows whose gmt_event equals the date string and whose belmemex_mloc_type_id is
            ' 209 match. A test counts toward inrush_test_count when the first match has
            ' data_value 6. Dates with no matching row are not counted.
            Dim gmt_criteria As String = String.Format("gmt_event = '{0}' AND belmemex_mloc_type_id = 209 ", dte)
            Dim num_rows = ds.Tables("q_belmemex_test_event_num_data").Select(gmt_criteria)
            If num_rows.Length > 0 Then
                If num_rows(0).Item("data_value") = 6 Then
                    inrush_test_count += 1
                End If
            End If
        Next

        ' With 3 tests selected, a count of 1 gives False, while 0 or 3 gives True. A count larger
        ' than selection_count (from duplicate dates) also gives True.
        If selection_count <> inrush_test_count Then
            If inrush_test_count > 0 AndAlso inrush_test_count < selection_count Then
                InformUser.ProgramError(Global.belmemex.util.MultiLang.Translate("All tests selected must be of the same Capture Type."), Global.belmemex.util.MultiLang.Translate("Capture Type Mismatch"))
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Expands every selected range into its column indices. A range at column 2 spanning 3 columns
    ''' adds 2, 3 and 4. Overlapping ranges add duplicates. If an error occurs, the indices
    ''' collected so far are returned.
    ''' </summary>
    Private Function GetIndicesOfSelectedColumns() As List(Of Integer)
        Dim res As New List(Of Integer)
        Try
            Dim crs() As FarPoint.Win.Spread.Model.CellRange = DirectCast(_memberSpreadSender, FarPoint.Win.Spread.FpSpread).ActiveSheet.GetSelections()
            For Each selection As FarPoint.Win.Spread.Model.CellRange In crs
                Dim last As Integer = selection.Column + selection.ColumnCount - 1
                For i As Integer = selection.Column To last Step 1
                    res.Add(i)
                Next
            Next

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
        Return res
    End Function

    Private Sub MenuItemGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _memberSpreadSender Is Nothing Then
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("A selection of data must be made to populate the graph"), Global.belmemex.util.MultiLang.Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Only the first range's row and column counts are checked below. Extra ranges add only to
        ' the range count.
        Dim crs() As FarPoint.Win.Spread.Model.CellRange = CType(_memberSpreadSender.ActiveSheet.GetSelections(), FarPoint.Win.Spread.Model.CellRange())
        If _memberSpreadSender.ActiveSheet.GetSelections().length = 0 Then
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("A selection of data must be made to populate the graph."), Global.belmemex.util.MultiLang.Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        ElseIf crs(0).ColumnCount = 1 Then
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please select measured data across columns from multiple tests to graph."), Global.belmemex.util.MultiLang.Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        ElseIf _memberSpreadSender.ActiveSheet.GetSelections().length <= 12 And crs(0).RowCount <= 12 Then
            graphHistoryChartSelection()
        ElseIf _memberSpreadSender.ActiveSheet.GetSelections().length > 12 Or crs(0).RowCount > 12 Then
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("The maxium number of data points to graph cannot exceed 12. Select fewer rows to compare the data."), Global.belmemex.util.MultiLang.Translate("Graph Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub MenuItemReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Any report error is swallowed, so the menu click just does nothing.
            _report.showSinglePageHistoryReport(_memberSpreadSender)
        Catch ex As Exception
            'Nothing
        End Try
    End Sub

    Private Sub MenuItemRawData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Raw data opens only when showSelectedColumnGraph accepts the current spread. Otherwise
        ' the user is asked to pick a valid test.
        If showSelectedColumnGraph(_memberSpreadSender) Then
            dataButtonClick()
        Else
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please select a valid test."), Global.belmemex.util.MultiLang.Translate("View Raw Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        deleteSelectedTest()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ComposeDiagnosticMessage()
    End Sub

    ''' <summary>
    ''' Fills a composeDiagnosticMsg with the form's asset details and passes it by method name
    ''' through the Messaging component's late-bound methodInterface. Errors, including a missing
    ''' component, are swallowed with no message.
    ''' </summary>
    Private Sub ComposeDiagnosticMessage()
        Dim messagingCom As Object
        Dim dgMsg As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            messagingCom = MyBase.References.GetComponentRef("Messaging") 'Use of IDispatch for the weak-typed interfaces, and, further, these IDispatch'es turn into VB.Objects thru late-binding at your convenience.
            dgMsg.AssetOrgSite = _assetOrgSiteVal
            ' The message type id is set to 1 on every diagnostic message composed here.
            dgMsg.MsgTypeId = 1
            dgMsg.BelmemexAssetSectionId = _belmemexASSectIDLocalCopy
            dgMsg.TestTypeID = _testTypeIDLocalCopy
            dgMsg.AssetName = _assetName
            dgMsg.AssetUUID = _assetUUIDVal
            messagingCom.methodInterface("composeDiagnosticMsg", dgMsg)
        Catch ex As Exception
            'nothing
        End Try
    End Sub

    Private Sub saveExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveToExcel()
    End Sub

    Private Sub Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RefreshTests()

    End Sub

    Private Sub Asset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ViewAssetWarnings()
    End Sub
    Private Sub Global_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ViewGlobalWarnings()
    End Sub

    Private Sub Model_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ViewModelWarnings()
    End Sub

    Private Sub MenuItemAllTests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The sender is cast to ToolStripMenuItem so the view method can work on the clicked item.
        ' Wiring this handler to any other control type makes the cast throw.
        ViewAllTests(CType(sender, System.Windows.Forms.ToolStripMenuItem))
    End Sub

    Private Sub MenuItemFromLastBaseline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ViewFromLastBaseline(CType(sender, System.Windows.Forms.ToolStripMenuItem))
    End Sub

    Private Sub printMenu_Click(sender As Object, e As EventArgs)
        ' print takes a preview flag: False prints directly, and the preview menu below passes
        ' True.
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(sender As Object, e As EventArgs)
        print(True)
    End Sub
#End Region

End Class
End Namespace
