Namespace belmemex.report
''' <summary>
''' What the EMAX Summary, EMAX Detail and PI/DA Summary reports gather for their selected assets: the Alert Alarm lists, the
''' last test events of their test types (those outside the selected dates left out) and the assets' alert settings; then per
''' asset the Alert Alarm rating of its tests and the asset's rows.
''' </summary>
Friend Class LastTestReportData
    Private ReadOnly _ui As Object
    Private ReadOnly _exceptionDS As DataSet
    Private ReadOnly _overrangeDS As DataSet
    Private ReadOnly _textDS As DataSet
    Private ReadOnly _lookupDS As DataSet
    ''' <summary>The selection's last test events of the test types.</summary>
    Public ReadOnly Events As DataSet
    ''' <summary>The selected assets' alert settings.</summary>
    Public ReadOnly YearBegin As DataSet

    Public Sub New(pdo As Object, ui As Object, selection As DataSet, test_type_ids As Integer(), sel_dates As Boolean, from_date As DateTime, to_date As DateTime)
        Dim timestamp As String
        _ui = ui
        _exceptionDS = pdo.getMlocExceptionList
        _overrangeDS = pdo.getMlocOverRangeList
        _textDS = pdo.getMlocTextList
        _lookupDS = pdo.getAAMlocsByBelmemexList(, test_type_ids(0))
        Events = pdo.getlasttestevent(selection, test_type_ids(0))
        For idx As Integer = 1 To test_type_ids.GetUpperBound(0)
            _lookupDS.Merge(pdo.getAAMlocsByBelmemexList(, test_type_ids(idx)))
            Events.Merge(pdo.getlasttestevent(selection, test_type_ids(idx)))
        Next

        ' Selected dates: tests outside from..to (to's whole day) are left out.
        If sel_dates Then
            For Each row As DataRow In Events.Tables("q_belmemex_last_test_event").Select()
                timestamp = row("gmt_event")
                If System.Text.RegularExpressions.Regex.IsMatch(timestamp, "-[0-9]{7}") Then
                    timestamp = timestamp.Substring(0, 19)
                End If
                If Not (CDate(timestamp) > from_date And CDate(timestamp) < to_date.AddDays(1)) Then row.Delete()
            Next
        End If
        Events.AcceptChanges()
        YearBegin = General.GetAASettingsDataSet(pdo, selection, "item")
    End Sub

    ''' <summary>
    ''' Has the Alert Alarm component rate the asset's tests (rated: the asset's tests with their baselines, whose AABatchData
    ''' the rating fills) and returns the asset's rows of ds (last test events, scalar and numeric data) and of the rating.
    ''' </summary>
    Public Function AssetData(row As DataRow, ds As DataSet, rated As DataSet) As DataSet
        Dim assets As DataSet = General.GetAAFromDataSet(YearBegin, row("asset_org_site"), row("asset_UUID").ToString, row("lc_aa_local_as"), row("lc_aa_tmp_id"))
        Dim testevents As DataSet = General.copySelectionToNewDataset(_lookupDS.Tables(0), "belmemex_g_aa_id = '" & row("belmemex_as_type_id") & "'", "NewDataSet")
        Dim aa As Object = _ui.getComponentRef("Alert Alarm")
        aa.setOverRangeDataSet = _overrangeDS.Copy
        aa.setExceptionDataSet = _exceptionDS.Copy
        aa.setTextDataSet = _textDS.Copy
        aa.calcAABatch(rated, assets, testevents)

        Dim filter As String = "asset_org_site = '" & row("asset_org_site") & "' AND asset_UUID = '" & row("asset_UUID").ToString & "'"
        Dim asset_ds As DataSet = General.copySelectionToNewDataset(ds.Tables("q_belmemex_last_test_event"), filter, "NewDataSet")
        asset_ds.Merge(General.copySelectionToNewDataset(ds.Tables("q_belmemex_last_test_scalar_data"), filter, "NewDataSet"))
        asset_ds.Merge(General.copySelectionToNewDataset(rated.Tables("AABatchData"), filter, "NewDataSet"))
        asset_ds.Merge(General.copySelectionToNewDataset(ds.Tables("q_belmemex_last_test_event_num_data"), filter, "NewDataSet"))
        Return asset_ds
    End Function
End Class
End Namespace
