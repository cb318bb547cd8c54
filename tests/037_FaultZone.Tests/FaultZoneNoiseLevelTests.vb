' Cases of the fault-zone calculation that share the program and database of FaultZoneTests.
Partial Public Class FaultZoneTests

    ''' <summary>
    ''' The air gap of a second motor whose eccentricity noise level lies at -100 dB (three digits) and its
    ''' peaks at -75, -78, -82 and -90 dB (two digits): 25 and 22 dB above the noise are red, 18 yellow, 10 white.
    ''' </summary>
    <Fact>
    Public Sub EccentricityPeaksAreRatedByTheirDistanceToANoiseLevelOfMoreDigits()
        ' A motor of its own, apart from ASSET, because the class fixture shares one database
        ' between the tests of FaultZoneTests.
        Const MOTOR As String = "6B2F1D4C-8E3A-4C72-AD22-1F7B3C4D5E6F"
        ' lc_aa_tmp_id 8 ties the motor to the alert/alarm template row 8 inserted below.
        _program.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code, lc_user_as_tag, lc_aa_tmp_id, lc_aa_local_as, lc_active_session_id) VALUES ('" & MOTOR & "', 1, 'BELMEMEX', 1, 'S300', 'Motor 8', 5, 1, 'M-8', 8, '0', 1)")
        ' The limits table gets its columns but no rows, so no alert or alarm limit applies and
        ' the peaks are rated only by their distance to the noise.
        Dim limits As New DataSet
        Dim mlocs As DataTable = limits.Tables.Add("Asset_AA_Mlocs")
        For Each column In {"belmemex_mloc_id", "calc_type_id", "severity_rank_id", "belmemex_as_sect_id", "value", "rstat_type_code"}
            mlocs.Columns.Add(column)
        Next
        ' The agent that the template row names in by_agent_uuid.
        _program.Exec("INSERT INTO agent (agent_uuid, name) VALUES ('7C3E5A9B-2B4D-4F6A-9B8C-5D4E3F2A1B0C', 'Engineer 2')")
        ' The empty limits table's XML, as UTF-8 bytes, is bound to @p0 by Exec.
        _program.Exec("INSERT INTO aa_user_global (user_g_aa_id, belmemex_as_type_id, by_agent_uuid, tmp_name, data_value, rstat_type_code) VALUES (8, 1, '7C3E5A9B-2B4D-4F6A-9B8C-5D4E3F2A1B0C', 'No limits', @p0, 1)", System.Text.Encoding.UTF8.GetBytes(limits.GetXml))
        ' The segment on site S300 that the motor is installed on.
        Const SITE_SEGMENT As String = "3D5F7B9C-4E6A-4B2C-8F9E-8D7C6B5A4F3E"
        _program.Exec("INSERT INTO segment (segment_UUID, user_tag_ident, rstat_type_code) VALUES ('" & SITE_SEGMENT & "', 'Boiler House', 1)")
        _program.Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES ('S300', '" & SITE_SEGMENT & "', 1)")
        _program.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, rstat_type_code, lc_session_id) VALUES ('" & MOTOR & "', '" & SITE_SEGMENT & "', '2023-01-01', 'S300', 'S300', 1, 1)")
        ' The eccentricity test (type 11) that the readings below belong to, not a baseline.
        _program.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) VALUES ('" & MOTOR & "', '2024-06-01 08:00:00', 11, 1, 'S300', 1, 0, 1)")
        ' The noise level, location 104, stored on the test event's own data at the same time.
        _program.Exec("INSERT INTO belmemex_test_event_num_data (gmt_event, belmemex_as_sect_id, belmemex_mloc_id, test_type_id, asset_UUID, eu_db_site, eu_db_id, eu_type_code, data_value) VALUES ('2024-06-01 08:00:00', 1, 104, 11, '" & MOTOR & "', 'BELMEMEX', 1, 1, -100)")
        ' Each pair is a measurement location id and its peak in dB.
        For Each r In {({"48", "-75"}), ({"133", "-78"}), ({"134", "-82"}), ({"166", "-90"})}
            ' The UUID prefix 1 keeps these locations apart from MlocUuid's zero-prefixed ones,
            ' e.g. 48 gives 10000000-0000-0000-0000-000000000048.
            Dim mloc As String = "10000000-0000-0000-0000-" & CInt(r(0)).ToString("D12")
            _program.Exec("INSERT INTO meas_location (UUID, lc_belmemex_mloc_id, meas_loc_site, asset_UUID, lc_belmemex_as_sect_id, ml_db_id, ml_db_site, ml_type_code, asset_org_site) VALUES ('" & mloc & "', " & r(0) & ", 'S300', '" & MOTOR & "', 1, 1, 'BELMEMEX', " & r(0) & ", 'S300')")
            _program.Exec("INSERT INTO mevent_num_data (meas_loc_site, meas_loc_UUID, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code) VALUES ('S300', '" & mloc & "', '2024-06-01 08:00:00', 0, " & r(1) & ", 'BELMEMEX', 1, 1)")
        Next

        Dim fault_zones As DataSet = Nothing
        ' calcFaultZone fills fault_zones, which the lines below read.
        _program.getComponentRef("CalcFaultZone").calcFaultZone(fault_zones, "S300", MOTOR)

        ' Distances are peak minus noise: -75 - (-100) = 25, -78 gives 22, -82 gives 18, -90 gives
        ' 10.
        Dim peaks = fault_zones.Tables("Details").Select("FaultZone_ID = '5'").Select(Function(r) r("Value").ToString & "|" & r("backColor").ToString)
        Assert.Equal({"25|" & Win32(255, 0, 0), "22|" & Win32(255, 0, 0), "18|" & Win32(255, 255, 0), "10|" & Win32(255, 255, 255)}, peaks)
    End Sub

End Class
