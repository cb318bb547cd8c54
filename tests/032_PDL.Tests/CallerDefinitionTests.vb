''' <summary>
''' Definitions written from their callers, through the loaded data layer over the stand-in: the
''' fault zones of an asset type (getBelmeMexFaultZoneList, as 017's FaultZoneMessage and 005's
''' template window read them), the operating speed 019's demodulation windows store
''' (editAssetOperatingSpeed: getAssetNumDataEntry, then update_asset_num_data) and the site type
''' the main program adds at its start (016 MainForm: getSiteTypeTemplate, createSiteType with
''' insert_site_type, getSiteTypeList) and the controller of a segment that 005's asset windows
''' look up (getEACEAMOnSegmentList: the segment's EAM and the EAC it is on), and the global warning
''' settings of an asset type that 005's new-template window starts from (getAAPDMAGlobalByAsTypeList), and
''' the EAM linked to a new segment as 005's FormAddSegment links it (getEAMOnSegmentTemplate, createEAMOnSegment).
''' </summary>
<Collection("pdl")>
Public Class CallerDefinitionTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub FaultZonesOfAnAssetType_AreListedWithTheirNames()
        ' The induction motor's fault zones (the schema's); the wound-rotor motor (type 3) has none.
        Dim zones As DataSet = _f.Pdl.getBelmeMexFaultZoneList("1")
        Dim listed = zones.Tables("q_belmemex_faultzone_list").Rows.Cast(Of DataRow).Select(Function(r) r("faultzone_id").ToString & " " & r("name").ToString).OrderBy(Function(s) s)
        Assert.Equal({"1 Stator", "2 Insulation", "3 Power Circuit", "5 Air Gap", "6 Power Quality"}, listed)
        Dim other As DataSet = _f.Pdl.getBelmeMexFaultZoneList("3")
        Assert.Empty(other.Tables("q_belmemex_faultzone_list").Rows)
    End Sub

    <Fact>
    Public Sub OperatingSpeed_IsStoredInTheAssetsSpeedCharacteristic()
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' The asset's numeric characteristics: its operating speed (123) and its rated power (5).
        _f.Exec("INSERT INTO asset_num_data (UUID, asset_UUID, an_type_code, an_db_site, an_db_id, asset_org_site, data_value, rstat_type_code) VALUES ('" & Guid.NewGuid().ToString() & "', '" & asset_uuid & "', 123, 'R', 0, 'S300', 1780, 1)")
        _f.Exec("INSERT INTO asset_num_data (UUID, asset_UUID, an_type_code, an_db_site, an_db_id, asset_org_site, data_value, rstat_type_code) VALUES ('" & Guid.NewGuid().ToString() & "', '" & asset_uuid & "', 5, 'R', 0, 'S300', 75, 1)")

        _f.Pdl.editAssetOperatingSpeed("S300", asset_uuid, 1745, "S300")

        Assert.Equal(1745.0, CDbl(_f.Scalar("SELECT data_value FROM asset_num_data WHERE asset_UUID = '" & asset_uuid & "' AND an_type_code = 123")))
        Assert.Equal(75.0, CDbl(_f.Scalar("SELECT data_value FROM asset_num_data WHERE asset_UUID = '" & asset_uuid & "' AND an_type_code = 5")))
    End Sub

    <Fact>
    Public Sub SiteType_IsCreatedFromItsTemplateAndListed()
        Dim template As DataSet = _f.Pdl.getSiteTypeTemplate()
        Dim row As DataRow = template.Tables(0).NewRow()
        row("st_db_site") = "000003F0066FD34F"
        row("st_db_id") = 0
        row("st_type_code") = 1
        row("name") = "Field Tester"
        row("mobile_yn") = "Y"
        row("gmt_last_updated") = "2007-01-10T08:30:00.000000000"
        row("last_upd_db_site") = "000003F0066FD34F"
        row("last_upd_db_id") = 1
        template.Tables(0).Rows.Add(row)
        _f.Pdl.createSiteType(template, , "S300")

        Dim types As DataSet = _f.Pdl.getSiteTypeList()
        Dim found = types.Tables(0).Select("st_db_site = '000003F0066FD34F' AND st_db_id = 0 AND st_type_code = 1")
        Assert.Equal(1, found.Length)
        Assert.Equal("Field Tester", found(0)("name"))
    End Sub

    <Fact>
    Public Sub ControllerOfASegment_IsFoundThroughItsEam()
        Dim segment_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim eam_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim eac_uuid As String = Guid.NewGuid().ToString().ToUpper()
        _f.Exec("INSERT INTO segment (segment_UUID, user_tag_ident, rstat_type_code, gmt_last_updated) VALUES ('" & segment_uuid & "', 'Line 7', 1, '2024-01-01')")
        _f.Exec("INSERT INTO eam_on_segment (segment_UUID, eam_uuid) VALUES ('" & segment_uuid & "', '" & eam_uuid & "')")
        _f.Exec("INSERT INTO eam_on_eac (eam_UUID, eac_uuid) VALUES ('" & eam_uuid & "', '" & eac_uuid & "')")

        Dim found As DataSet = _f.Pdl.getEACEAMOnSegmentList("", segment_uuid)
        Assert.Equal(1, found.Tables(0).Rows.Count)
        Assert.Equal(eac_uuid, found.Tables(0).Rows(0)("eac_UUID").ToString().ToUpper())
        Assert.Equal(eam_uuid, found.Tables(0).Rows(0)("eam_uuid").ToString().ToUpper())
        Dim none As DataSet = _f.Pdl.getEACEAMOnSegmentList("", Guid.NewGuid().ToString())
        Assert.Equal(0, none.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub GlobalWarningSettingsOfAnAssetType_GiveItsTypeAndState()
        ' The induction motor's global warning settings, the schema's (by the system agent).
        ' As 005 FormAddTemplate asks for the chosen asset type (site, id and code of its row).
        Dim found As DataSet = _f.Pdl.getAAPDMAGlobalByAsTypeList("BELMEMEX", "1", "1", "")
        Assert.Equal(1, found.Tables(0).Rows.Count)
        Assert.Equal(1, CInt(found.Tables(0).Rows(0)("belmemex_as_type_id")))
        Assert.Equal(1, CInt(found.Tables(0).Rows(0)("rstat_type_code")))
    End Sub

    <Fact>
    Public Sub EamIsLinkedToANewSegment()
        Dim segment_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim eam_uuid As String = Guid.NewGuid().ToString().ToUpper()
        ' As 005 FormAddSegment fills the template for the chosen EAM.
        Dim link As DataSet = _f.Pdl.getEAMOnSegmentTemplate()
        Dim row As DataRow = link.Tables(0).NewRow
        row("eam_UUID") = eam_uuid
        row("segment_site") = "S300"
        row("segment_uuid") = segment_uuid
        row("gmt_last_updated") = General.convertTestDateTime(Now.ToUniversalTime, 0)
        row("last_upd_db_site") = "S300"
        row("last_upd_db_id") = 1
        row("rstat_type_code") = 1
        row("lc_IsPending") = 0
        link.Tables(0).Rows.Add(row)
        Assert.True(_f.Pdl.createEAMOnSegment(link))

        Assert.Equal(eam_uuid, _f.Scalar("SELECT eam_uuid FROM eam_on_segment WHERE segment_UUID = '" & segment_uuid & "' AND segment_site = 'S300' AND rstat_type_code = 1").ToString().ToUpper())
    End Sub

    <Fact>
    Public Sub TestOfAnAsset_IsFoundByItsEntryAndRemoved()
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim first_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim second_uuid As String = Guid.NewGuid().ToString().ToUpper()
        _f.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, UUID) VALUES ('" & asset_uuid & "', '2024-03-01 10:00:00', 1, 1, 2, '" & first_uuid & "')")
        _f.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, UUID) VALUES ('" & asset_uuid & "', '2024-03-02 10:00:00', 1, 1, 2, '" & second_uuid & "')")

        ' As 005's test history deletes the chosen test: the asset's test events, then the one removed by its UUID.
        Dim events As DataSet = _f.Pdl.getTestEventEntry(asset_uuid)
        Assert.Equal({second_uuid, first_uuid}, events.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("UUID").ToString().ToUpper()))
        Assert.True(_f.Pdl.removeTest(first_uuid))

        Assert.Equal(1, CInt(_f.Scalar("SELECT count(*) FROM belmemex_test_event WHERE asset_UUID = '" & asset_uuid & "'")))
        Assert.Equal(second_uuid, _f.Scalar("SELECT UUID FROM belmemex_test_event WHERE asset_UUID = '" & asset_uuid & "'").ToString().ToUpper())
    End Sub
End Class
