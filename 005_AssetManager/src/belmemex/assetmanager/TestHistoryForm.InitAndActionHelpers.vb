' Prepares the test-history form and hands its actions to TestHistoryActions and
' HistorySpreadGenerationObj. FormInitialize can run more than once: the chart component and the
' menu are set up only the first time, while the asset's technology summary is read again on every
' call. The start overload records the test type and section on the shared
' _ui.activeSelection.testHistory before calling the parameterless start, which picks them up
' there.
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class TestHistoryForm

    ''' <summary>Gets the components the history uses (charting), its menus and the asset's technologies and tests before start loads it (as FormTestHistory.FormInitialize).</summary>
    Public Sub FormInitialize()
        ' The chart component is looked up only while the field is still Nothing, so later calls
        ' keep the first reference.
        If _charting Is Nothing Then _charting = _ui.getComponentRef("Charting")
        ' An empty menu bar marks the first call; without this check a second call would build the
        ' menu again and add the bar twice.
        If _menuBar.Items.Count = 0 Then
            initMenu()
            Controls.Add(_menuBar)
        End If
        ' This runs on every call, so the summary always matches the AssetUUID at the time of the
        ' call.
        _belmemexTechSummaryListDS = _pdo.getBelmeMexTechSummaryByAssetList(AssetUUID)
    End Sub

    ''' <summary>Starts on the given technology, test type and section.</summary>
    Public Sub start(ByVal tech_type_id As Object, ByVal test_type_id As Object, ByVal belmemex_as_sect_id As Object)
        ' Both values are stored as strings on the shared selection; they must be set before
        ' start() runs.
        _ui.activeSelection.testHistory.test_type_id = CStr(test_type_id)
        _ui.activeSelection.testHistory.belmemex_as_sect_id = CStr(belmemex_as_sect_id)
        start()
    End Sub

    Private Sub graphHistoryChartSelection()
        ShowHistoryGraph(TestHistoryActions.SelectedMlocTypeIds(_memberSpreadSender), _rightTabAttribs.ScalarDataset)
    End Sub

    Private Sub SetActiveMenuItem()
        TestHistoryActions.SetMenuRights(_ui, _menuBar.Items)
    End Sub

    Private Sub addDataToWorkBook(ByRef fp_spread As FarPoint.Win.Spread.FpSpread, ByVal asset_org_site As String, ByVal asset_UUID As String,
                                  ByRef right_tab_attribs As belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean)
        Try
            ' Any exception from loading the package or filling the spread is shown through
            ' Debug.DisplayError and not rethrown, so the caller carries on.
            Dim package = TestHistoryActions.LoadHistoryPackage(refs, asset_org_site, asset_UUID, right_tab_attribs)
            Dim generator As New HistorySpreadGenerationObj(refs)
            generator.addDataToWorkBook(fp_spread, package, right_tab_attribs, update_test_loc, ComboBoxTestLocation)
        Catch ex As Exception
            Debug.DisplayError(ex, "addDataToWorkBook")
        End Try
    End Sub

End Class
End Namespace
