''' <summary>
''' Asset jobs through the loaded data layer over the stand-in: a create from the asset template as
''' 005 FormAddAsset fills it (getAssetTemplate, the asset and asset_on_segment rows, createAsset with
''' the NewDataSet insert definition), the asset rows (getTableDataList, as editAsset takes them), an
''' edit (update_asset) and the remove by asset id (delete_asset_using_asset_id) that 023's site
''' removal uses.
''' </summary>
<Collection("pdl")>
Public Class AssetTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub AssetIsCreatedFromItsTemplateReadEditedAndRemoved()
        Dim pdl As Object = _f.Pdl
        Dim segment_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' 005 FormAddAsset: the template of the chosen asset type, one asset row, then
        ' FillOutAssetOnSegment's asset_on_segment row.
        Dim template As DataSet = pdl.getAssetTemplate("BELMEMEX", "1", "1", "")
        Dim asset_row As DataRow = template.Tables("asset").NewRow
        asset_row("as_type_code") = 1
        asset_row("as_db_site") = "BELMEMEX"
        asset_row("as_db_id") = 1
        asset_row("user_tag_ident") = "Motor 1"
        asset_row("serial_number") = "SN-1"
        asset_row("lc_health_level_id") = 5
        asset_row("asset_org_site") = "S300"
        template.Tables("asset").Rows.Add(asset_row)
        Dim aos_row As DataRow = template.Tables("asset_on_segment").NewRow
        aos_row("asset_org_site") = "S300"
        aos_row("segment_site") = "S300"
        aos_row("segment_uuid") = segment_uuid
        aos_row("gmt_installed") = "2024-01-01T00:00:00"
        aos_row("lc_ordering_seq") = 1
        aos_row("lc_status") = 1
        aos_row("rstat_type_code") = 1
        template.Tables("asset_on_segment").Rows.Add(aos_row)

        Dim keys As New DataSet
        pdl.createAsset(template, "", "S300", keys)
        Dim asset_uuid As String = keys.Tables("keys").Rows(0)("value").ToString()

        ' The new asset key was carried into its place on the segment.
        Assert.Equal(1, CInt(_f.Scalar("SELECT COUNT(*) FROM asset_on_segment WHERE asset_UUID = '" & asset_uuid & "' AND segment_uuid = '" & segment_uuid & "'")))
        ' Its measurement locations, one for each location the tests of the induction motor's stator store values or set-up
        ' values under (the EMAX power test's line-to-line voltage 87, the MCE tests' test voltage 71 among them), on the
        ' asset's site.
        Assert.Equal(CInt(_f.Scalar("SELECT COUNT(*) FROM ref_belmemex_meas_loc l WHERE l.belmemex_as_sect_id = 1 AND (l.belmemex_mloc_id IN (SELECT belmemex_mloc_id FROM ref_belmemex_test_mloc WHERE belmemex_as_sect_id = 1) OR l.belmemex_mloc_id IN (SELECT belmemex_mloc_id FROM ref_belmemex_test_event_num_prop WHERE belmemex_as_sect_id = 1))")),
                     CInt(_f.Scalar("SELECT COUNT(*) FROM meas_location WHERE asset_UUID = '" & asset_uuid & "'")))
        Assert.Equal("S300", _f.Scalar("SELECT meas_loc_site FROM meas_location WHERE asset_UUID = '" & asset_uuid & "' AND lc_belmemex_mloc_id = 87"))
        Assert.Equal(1, CInt(_f.Scalar("SELECT COUNT(*) FROM meas_location WHERE asset_UUID = '" & asset_uuid & "' AND lc_belmemex_mloc_id = 71")))
        Dim where As String = "where UUID = '" & asset_uuid & "'"
        Dim assets As DataSet = pdl.getTableDataList("asset", , where)
        Assert.Equal("Motor 1", assets.Tables("asset").Rows(0)("user_tag_ident"))
        Assert.Equal("SN-1", assets.Tables("asset").Rows(0)("serial_number"))
        Assert.Equal("S300", assets.Tables("asset").Rows(0)("last_upd_db_site"))

        assets.Tables("asset").Rows(0)("user_tag_ident") = "Motor 2"
        Assert.True(pdl.editAsset(assets, "S300"))
        Assert.Equal("Motor 2", CType(pdl.getTableDataList("asset", , where), DataSet).Tables("asset").Rows(0)("user_tag_ident"))

        Assert.True(pdl.removeAsset("S300", asset_uuid))
        Assert.Equal(0, CInt(_f.Scalar("SELECT COUNT(*) FROM asset WHERE UUID = '" & asset_uuid & "'")))
    End Sub

    ''' <summary>A motor (asset type 1) with a horsepower and an excitation type nameplate value.</summary>
    Private Function NewMotorWithNameplate() As String
        Dim motor As String = Guid.NewGuid().ToString().ToUpper()
        _f.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, rstat_type_code) VALUES ('" & motor & "', 1, 'BELMEMEX', 1, 'S310', 'Motor', 1)")
        _f.Exec("INSERT INTO asset_num_data (UUID, asset_UUID, an_type_code, an_db_site, an_db_id, asset_org_site, rstat_type_code, data_value) VALUES ('" & Guid.NewGuid().ToString().ToUpper() & "', '" & motor & "', 96, '0000000000000000', 1, 'S310', 1, 250)")
        _f.Exec("INSERT INTO asset_chr_data (UUID, asset_UUID, ac_type_code, ac_db_site, ac_db_id, asset_org_site, rstat_type_code, data_value) VALUES ('" & Guid.NewGuid().ToString().ToUpper() & "', '" & motor & "', 14, '0000000000000000', 1, 'S310', 1, '1')")
        Return motor
    End Function

    ''' <summary>A count of an asset's nameplate values (count_only with its UUID) counts what the list gives.</summary>
    <Theory>
    <InlineData("getAssetNumData")>
    <InlineData("getAssetChrData")>
    Public Sub NameplateDataCount_OfOneAsset_IsTheNumberOfItsRows(ByVal interface_name As String)
        Dim motor As String = NewMotorWithNameplate()
        NewMotorWithNameplate()
        Dim rows As String = ""
        Dim count As String = ""

        _f.ListFromDB(interface_name, New String(,) {{"UUID", motor, "200"}}, rows)
        _f.ListFromDB(interface_name, New String(,) {{"UUID", motor, "200"}, {"count_only", "1", "3"}}, count)

        Assert.Equal(rows, count)
    End Sub
End Class
