''' <summary>
''' Checks the dataset helpers of General and BelmemexDataset on one small three-row "asset" table:
''' copying a filtered selection or only the changed rows into a new named DataSet, splitting off
''' rows whose rstat_type_code is "0", cutting a DataSet into parts, storing Single arrays as
''' Base64, site codes and test-time strings. It also checks that DatasetDataPopulateHelper fills a
''' user DataSet from a defaults DataSet.
''' </summary>
Public Class DatasetHelperTests

    Private Shared Function Rows() As DataTable
        Dim table As New DataTable("asset")
        table.Columns.Add("asset_UUID")
        table.Columns.Add("rstat_type_code")
        table.Rows.Add("a", "1")
        table.Rows.Add("b", "0")
        table.Rows.Add("c", "1")
        ' AcceptChanges marks all three rows Unchanged, so a change copy made before any edit has
        ' no tables, as asserted below.
        table.AcceptChanges()
        Return table
    End Function

    <Fact>
    Public Sub CopiesSelectionsAndChanges()
        Dim table = Rows()
        Dim selected = General.copySelectionToNewDataset(table, "rstat_type_code = '1'", "kept")
        Assert.Equal("kept", selected.DataSetName)
        Assert.Equal(2, selected.Tables("asset").Rows.Count)

        Assert.Equal(0, General.copyTableChangesToNewDataset(table, "asset_upd").Tables.Count)
        ' Editing one cell makes only that row Modified, so the next copy holds a single row.
        table.Rows(0)("asset_UUID") = "a2"
        Dim changes = General.copyTableChangesToNewDataset(table, "asset_upd")
        Assert.Equal("asset_upd", changes.DataSetName)
        Assert.Equal(1, changes.Tables("asset").Rows.Count)
        Assert.Equal(DataRowState.Modified, changes.Tables("asset").Rows(0).RowState)
    End Sub

    <Fact>
    Public Sub SoftDeletedRowsAreSplitOff()
        Dim ds As New DataSet
        ds.Tables.Add(Rows())
        Dim deleted = General.getSoftDeletedRows(ds)
        Assert.Equal("b", deleted.Tables(0).Rows(0)("asset_UUID"))
        General.removeSoftDeletedRows(ds)
        Assert.Equal(2, ds.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub SplitsIntoParts()
        Dim ds As New DataSet("list")
        ds.Tables.Add(Rows())
        ' Three rows in parts of two give two DataSets: "a" and "b" in the first, "c" alone in the
        ' second.
        Dim parts = BelmemexDataset.ConvertDatasetToArray(ds, 2)
        Assert.Equal(2, parts.Length)
        Assert.Equal(2, parts(0).Tables(0).Rows.Count)
        Assert.Equal("c", parts(1).Tables(0).Rows(0)("asset_UUID"))
    End Sub

    <Fact>
    Public Sub SinglesRoundTripThroughBase64()
        Dim ds As New DataSet
        Dim table = ds.Tables.Add("raw")
        table.Columns.Add("raw_data", GetType(Object))
        table.Rows.Add(New Object() {New Single() {1.5F, -2.25F}})
        ' The column is typed Object so that it can hold the Single array first and the Base64
        ' string after the conversion.
        General.convertSinglestoBase64(ds, "raw_data")
        Dim values() As Single = Nothing
        General.BinarytoIEEE(Convert.FromBase64String(CStr(table.Rows(0)("raw_data"))), values)
        Assert.Equal(New Single() {1.5F, -2.25F}, values)
    End Sub

    <Fact>
    Public Sub SiteCodeIsEnterpriseAndSerialInHex()
        ' Enterprise "31" becomes 0000001F and serial 1000 becomes 000003E8, each as eight hex
        ' digits, joined.
        Assert.Equal("0000001F000003E8", General.generateSiteCode("31", 1000))
    End Sub

    <Fact>
    Public Sub FillsWhatThePreferencesLackFromTheDefaults()
        Dim defaults As New DataSet
        Dim system = defaults.Tables.Add("System")
        system.Columns.Add("DefaultSaveLocation")
        system.Columns.Add("isSystemTimeZone", GetType(Boolean))
        system.Rows.Add("C:\MCEGold", True)
        defaults.Tables.Add("SearchOptions").Columns.Add("results_count", GetType(Integer))
        defaults.Tables("SearchOptions").Rows.Add(25)

        Dim user As New DataSet
        user.Tables.Add("System").Columns.Add("DefaultSaveLocation")
        user.Tables("System").Rows.Add(DBNull.Value)
        ' The user set lacks the isSystemTimeZone column and the SearchOptions table, and it has
        ' DBNull for the save location; all three come from the defaults.
        DatasetDataPopulateHelper.IterateAndFill(defaults, user)
        Assert.Equal("C:\MCEGold", user.Tables("System").Rows(0)("DefaultSaveLocation"))
        Assert.Equal(True, user.Tables("System").Rows(0)("isSystemTimeZone"))
        Assert.Equal(25, user.Tables("SearchOptions").Rows(0)("results_count"))

        Dim zone As Object = "keep"
        ' With no such column, the ByRef value is left as it was.
        DatasetDataPopulateHelper.SetValueIfExisting(user.Tables("System").Rows(0), "no_such_column", zone)
        Assert.Equal("keep", zone)
    End Sub

    <Fact>
    Public Sub StoredTestTimeCarriesTheTestType()
        Dim moment As New DateTime(2020, 1, 2, 3, 4, 5)
        ' The test type 14 fills the last digits of a nine-digit fraction; without a type, only
        ' whole seconds are written, and parsing drops the fraction again.
        Assert.Equal("2020-01-02 03:04:05.000000014", General.convertTestDateTime(moment, 14))
        Assert.Equal("2020-01-02 03:04:05", General.convertTestDateTime(moment))
        Assert.Equal(moment, General.parseTestDateTime("2020-01-02 03:04:05.000000014"))
    End Sub

End Class
