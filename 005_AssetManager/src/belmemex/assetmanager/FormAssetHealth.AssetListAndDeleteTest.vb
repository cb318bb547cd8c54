' Builds the asset health list's rows for one of three display modes and deletes an unsaved
' network test from that list. AssetList_FillDataSet recreates the list's data table for the mode,
' queries the data layer and adds rows: one per asset in the tested and untested modes, one per
' test in the unsaved mode. btnEAMDeleteTest_Click relies on the AssetUUID and EAMTestDateGMT
' columns, which only the unsaved mode fills, and refills the list after deleting.
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormAssetHealth

    ''' <summary>
    ''' Fills the list's data: the site's tested assets at the chosen health level (with condition) or at
    ''' level 0 (without) (getAssetLastTestDateByHealthLevel), the untested ones (getAssetNotTested), or the
    ''' assets with unsaved network tests (getAssetWithUnsavedNetworkTests), one row each with its tag.
    ''' </summary>
    Private Function AssetList_FillDataSet() As Boolean
        Dim source As DataSet
        If _currentDisplayMode = enumDisplayMode.Unsaved Then
            ' Each mode's table is created before its query runs. If the query returns nothing,
            ' the method returns False and leaves that fresh table empty.
            AssetList_CreateDataSetUnsaved()
            source = PdO.getAssetWithUnsavedNetworkTests(_siteVal)
        ElseIf _currentDisplayMode = enumDisplayMode.NotTested Then
            AssetList_CreateDataSet()
            source = PdO.getAssetNotTested(_siteVal, _eamLinkedAssetsOnly)
        Else
            ' Tested without condition comes with level 0 (Not Assigned).
            AssetList_CreateDataSet()
            source = PdO.getAssetLastTestDateByHealthLevel(False, _siteVal, Nothing, _health_levelVal.ToString, "1", _eamLinkedAssetsOnly)
        End If
        ' A missing result or a result with no table gives False. The delete handler then skips
        ' reloading the grid.
        If source Is Nothing OrElse source.Tables.Count = 0 Then Return False

        Dim data As DataTable = _dsAssetList.Tables("data")
        Dim item_id As Short = 0
        ' The last-test query answers a row per asset and technology class (1 MCE, 2 EMAX), newest first: one list row per asset.
        Dim asset_rows As New Dictionary(Of String, DataRow)
        For Each row As DataRow In source.Tables(0).Rows
            Dim unsaved As Boolean = _currentDisplayMode = enumDisplayMode.Unsaved
            Dim value = Function(column As String) As String
                            ' A missing column and a DBNull value both read as an empty string, so
                            ' the three queries' differing columns can share this loop.
                            If row.Table.Columns.Contains(column) AndAlso Not row.IsNull(column) Then Return row(column).ToString
                            Return ""
                        End Function
            Dim test_date = Function(tech_class As String) As String
                                ' Each source row carries the date of one technology only, so the
                                ' other technology's column gets an empty string from this row.
                                If value("belmemex_tech_class_id") = tech_class Then Return value("Latest_Test_Date")
                                Return ""
                            End Function
            Dim listed_row As DataRow = Nothing
            ' Only the tested and untested modes merge rows; in unsaved mode every test gets its
            ' own row. For example, if asset A's rows arrive as (class 1, D1), (class 2, D2),
            ' (class 1, D0), the first creates A's row with MCE date D1. The second fills the
            ' empty EMAX date with D2, and the third changes nothing because the MCE date is
            ' already set.
            If Not unsaved AndAlso asset_rows.TryGetValue(value("asset_UUID"), listed_row) Then
                If listed_row("LastMCETestDateGMT").ToString = "" AndAlso test_date("1") <> "" Then listed_row("LastMCETestDateGMT") = test_date("1") : listed_row("LastMCETestDate") = General.getDisplayTimeViaTZ(test_date("1"), PdO.TimeZone)
                If listed_row("LastEmaxTestDateGMT").ToString = "" AndAlso test_date("2") <> "" Then listed_row("LastEmaxTestDateGMT") = test_date("2") : listed_row("LastEmaxTestDate") = General.getDisplayTimeViaTZ(test_date("2"), PdO.TimeZone)
                Continue For
            End If
            Dim tag As TagDataTreeList = LoadTagDataFromRow(row, unsaved)
            Dim new_row As DataRow = data.NewRow
            ' ItemID numbers the rows 1, 2, 3 in the order they are added.
            item_id += 1S
            new_row("ItemID") = item_id
            new_row("AssetName") = tag.name
            new_row("AssetType") = value("belmemex_as_type_name")
            new_row("Criticality") = value("criticality")
            new_row("Health") = tag.belmemex_health_name
            new_row("HealthImage") = tag.healthImage
            Dim level_id As Short
            ' ImageIndex is set only when the health level id parses as a Short; otherwise that
            ' column is left unset.
            If Short.TryParse(tag.lc_health_level_id, level_id) Then new_row("ImageIndex") = level_id
            new_row("Tag") = tag
            new_row("LastEmaxTestDateGMT") = test_date("2")
            new_row("LastMCETestDateGMT") = test_date("1")
            new_row("LastHealthLevelChangeGMT") = value("lc_gmt_last_health_level_chg")
            new_row("LastEmaxTestDate") = General.getDisplayTimeViaTZ(test_date("2"), PdO.TimeZone)
            new_row("LastMCETestDate") = General.getDisplayTimeViaTZ(test_date("1"), PdO.TimeZone)
            new_row("LastHealthLevelChange") = General.getDisplayTimeViaTZ(value("lc_gmt_last_health_level_chg"), PdO.TimeZone)
            If Not unsaved Then new_row("AssetLocation") = General.GetPathForDisplay(PdO, tag.asset_segmentsite, tag.asset_segment_uuid)
            ' These test columns are the ones the delete handler later matches against.
            If unsaved Then
                new_row("TestType") = value("test_name")
                new_row("EAMTestDateGMT") = value("gmt_event")
                new_row("EAMTestDate") = General.getDisplayTimeViaTZ(value("gmt_event"), PdO.TimeZone)
                new_row("AssetUUID") = tag.asset_UUID
                new_row("AssetOrgSite") = tag.asset_org_site
                new_row("TestTypeID") = value("test_type_id")
            End If
            data.Rows.Add(new_row)
            ' The row is recorded after it is added, so later rows for the same asset update it
            ' instead of adding another row.
            If Not unsaved Then asset_rows(value("asset_UUID")) = new_row
        Next
        Return True
    End Function

    ''' <summary>
    ''' Deletes the selected unsaved network test (its test event: the asset's unsaved test of that type
    ''' and time) after the user confirms, and reloads the list.
    ''' </summary>
    Private Sub btnEAMDeleteTest_Click(sender As Object, e As EventArgs)
        Dim selection = _ssAssetList.GetSelections()
        If selection Is Nothing OrElse selection.Length = 0 Then Exit Sub
        ' Only the first selection is used, and its grid row index is taken directly as the index
        ' into the data table.
        Dim row_index As Integer = selection(0).Row
        Dim data_row As DataRow = _dsAssetList.Tables("data").Rows(row_index)
        ' No is the default button, so pressing Enter cancels the delete.
        If MessageBox.Show(MultiLang.Translate("Delete the selected unsaved test?"), MultiLang.Translate("Delete Test"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Exit Sub
        Try
            Dim tests As DataSet = PdO.getAssetWithUnsavedNetworkTests(_siteVal)
            ' The unsaved tests are fetched again and matched only on asset and event time, not on
            ' test type. Every matching test whose table has a test_event_UUID column is removed.
            For Each test As DataRow In tests.Tables(0).Rows
                If test("asset_UUID").ToString = data_row("AssetUUID").ToString AndAlso test("gmt_event").ToString = data_row("EAMTestDateGMT").ToString AndAlso
                   test.Table.Columns.Contains("test_event_UUID") Then
                    PdO.removeTest(test("test_event_UUID").ToString)
                End If
            Next
            ' The grid is reloaded only when the refill returns True.
            If AssetList_FillDataSet() Then AssetList_Load_dsAssetList()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Delete Failed."), MultiLang.Translate("Delete Test"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
