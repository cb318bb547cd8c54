Imports belmemex.util
Imports FarPoint.Win.Spread

Namespace belmemex.assetmanager
Partial Public Class FormTestHistory

    ''' <summary>Back returns to the screen the history was opened from: the history closes.</summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Close()
    End Sub

    Private Sub SetAsBaseline()
        TestHistoryActions.SetBaseline(_ui, _pdo, 1)
    End Sub

    Private Sub UndoAsBaseline()
        TestHistoryActions.SetBaseline(_ui, _pdo, 0)
    End Sub

    ''' <summary>True when the chosen test was deleted (deleteSelectedTest reads it so; DeleteChosenTest answers True on a failure).</summary>
    Private Function deleteTest() As Boolean
        Return Not TestHistoryActions.DeleteChosenTest(_ui, _pdo)
    End Function

    ''' <summary>Graphs the selected measurements across the selected tests.</summary>
    Private Sub graphHistoryChartSelection()
        ShowHistoryGraph(TestHistoryActions.SelectedMlocTypeIds(_memberSpreadSender), _rightTabAttribs.ScalarDataset)
    End Sub

    Private Function AddReportInfo(ByVal test_count As Integer) As DataSet
        Return TestHistoryActions.ReportInfo(_ui, test_count)
    End Function

    Private Sub SetActiveMenuItem()
        TestHistoryActions.SetMenuRights(_ui, _menuBar.Items)
    End Sub

    ''' <summary>
    ''' Shows the SCM configuration the PdMAEYE unit had for the test of the column: the test's time
    ''' becomes the chosen test, then the channel's configuration window opens.
    ''' </summary>
    Private Sub showSelectedColumnSCMConfig(ByVal column_index As Integer)
        Try
            Dim sheet As SheetView = CType(_memberSpreadSender, FpSpread).ActiveSheet
            _ui.activeSelection.testHistory.gmt_date_time = sheet.Cells(0, column_index).Tag
            Dim channel_uuid As String = _ui.activeSelection.segment.channelUUID
            Dim scm_dataset As DataSet = _pdo.getChannelSCMAndCorrectionsConfigDatasetByChannel(channel_uuid)
            Dim frm As New FormEAC_SCMConfigurationAdvanced(_references, channel_uuid, scm_dataset, _ui.activeSelection.EAC.UUID, False,
                                                            _assetUUIDVal, _assetOrgSiteVal, _ui.activeSelection.asset.drive_on_asset = 1, Nothing)
            frm.ShowDialog(Me)
        Catch ex As Exception
            Debug.DisplayError(ex, "showSelectedColumnSCMConfig")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the tab's sheet with the asset's tests of the tab's test type and section from the
    ''' process layer; update_test_loc also refills the test-location list. The package and its tests'
    ''' dates (_dateList, which the count of tests reads) go into the cache of the tab's test type and section.
    ''' </summary>
    Private Sub addDataToWorkBook(ByRef fp_spread As FpSpread, ByVal asset_org_site As String, ByVal asset_UUID As String,
                                  ByRef right_tab_attribs As belmemexTechSummaryAttribs, ByVal update_test_loc As Boolean, ByVal refresh_from_database As Boolean)
        If _firstNumTestsRunOnce Then _firstNumTestsRunOnce = False
        Try
            Dim package = TestHistoryActions.LoadHistoryPackage(_references, asset_org_site, asset_UUID, right_tab_attribs)
            _plTestPACKAGE = package
            _dateList = New List(Of String)
            For Each entry In package.testEventEntries
                _dateList.Add(CStr(entry.testEventDataVal.gmt_event))
            Next
            UpdateCacheForTest(CInt(right_tab_attribs.test_type_id), CInt(right_tab_attribs.belmemex_as_sect_id))
            Dim generator As New HistorySpreadGenerationObj(_references)
            generator.addDataToWorkBook(fp_spread, package, right_tab_attribs, update_test_loc, ComboBoxTestLocation)
        Catch ex As Exception
            Debug.DisplayError(ex, "addDataToWorkBook")
        End Try
    End Sub

End Class
End Namespace
