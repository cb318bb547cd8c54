Imports System.Drawing

''' <summary>
''' calcFaultZone of component "CalcFaultZone" as the program calls it, through the real data layer
''' (PDL over the SQL Server stand-in) and component "Alert Alarm", on a motor whose fault-zone
''' template, alert/alarm limits and test readings the test puts into the database.
''' </summary>
Public Class FaultZoneTests
    Implements IClassFixture(Of ProgramComponents)

    Private Const ASSET As String = "5A1E0C3B-7D2F-4B61-9C11-0F6A2B3C4D5E"
    Private Const AGENT As String = "9B2D4E6F-1A3C-4E5F-8A7B-6C5D4E3F2A1B"
    Private Const SEGMENT As String = "2C4E6A8B-3D5F-4A1B-9E8D-7C6B5A4F3E2D"
    Private ReadOnly _program As ProgramComponents

    Public Sub New(ByVal program As ProgramComponents)
        _program = program
    End Sub

    ''' <summary>
    ''' A motor (the induction motor, asset type 1, section 1) rated from its alert/alarm template 7: a standard test (type 5)
    ''' on 1 June 2024 with a baseline standard test on 10 January 2024, and a PI test (type 2) on 1 June 2024. Zone 1 reads a
    ''' phase resistance (29) over its alarm limit, zone 3 an imbalance (4) 50% above its baseline (alert at 20%), zone 2 the
    ''' PI (56) with no limit, zone 5 the four peaks of an eccentricity test (type 11, 48, 133, 134, 166 on its measurement
    ''' event) against its noise level (104, on its test event), and zone 6 asks for a power test (type 13) that the motor never
    ''' had. Asset types, sections, tests, their measurement locations and the fault-zone template are the schema's.
    ''' </summary>
    Private Sub PutMotorIntoDatabase()
        Dim limits As New DataSet
        Dim mlocs As DataTable = limits.Tables.Add("Asset_AA_Mlocs")
        For Each column In {"belmemex_mloc_id", "calc_type_id", "severity_rank_id", "belmemex_as_sect_id", "value", "rstat_type_code"}
            mlocs.Columns.Add(column)
        Next
        mlocs.Rows.Add("29", "5", "10", "1", "10", "1")
        mlocs.Rows.Add("4", "3", "5", "1", "20", "1")

        For Each statement In {
            "INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code, lc_user_as_tag, lc_aa_tmp_id, lc_aa_local_as, lc_active_session_id) VALUES ('" & ASSET & "', 1, 'BELMEMEX', 1, 'S300', 'Motor 7', 5, 1, 'M-7', 7, '0', 1)",
            "INSERT INTO segment (segment_UUID, user_tag_ident, rstat_type_code) VALUES ('" & SEGMENT & "', 'Pump House', 1)",
            "INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES ('S300', '" & SEGMENT & "', 1)",
            "INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, asset_org_site, segment_site, rstat_type_code, lc_session_id) VALUES ('" & ASSET & "', '" & SEGMENT & "', '2023-01-01', 'S300', 'S300', 1, 1)",
            "INSERT INTO agent (agent_uuid, name) VALUES ('" & AGENT & "', 'Engineer')",
            "INSERT INTO aa_user_global (user_g_aa_id, belmemex_as_type_id, by_agent_uuid, tmp_name, data_value, rstat_type_code) VALUES (7, 1, '" & AGENT & "', 'Motor limits', @p0, 1)"}
            _program.Exec(statement, System.Text.Encoding.UTF8.GetBytes(limits.GetXml))
        Next

        ' The motor's measurement locations of the readings (the schema's locations 29, 4 and 56 of its stator).
        For Each m In {"29", "4", "56", "48", "133", "134", "166"}
            _program.Exec("INSERT INTO meas_location (UUID, lc_belmemex_mloc_id, meas_loc_site, asset_UUID, lc_belmemex_as_sect_id, ml_db_id, ml_db_site, ml_type_code, asset_org_site) VALUES ('" & MlocUuid(m) & "', " & m & ", 'S300', '" & ASSET & "', 1, 1, 'BELMEMEX', " & m & ", 'S300')")
        Next

        ' Tests and their readings.
        For Each t In {({"2024-01-10 08:00:00", "5", "1"}), ({"2024-06-01 08:00:00", "5", "0"}), ({"2024-06-01 08:00:00", "2", "0"}), ({"2024-06-01 08:00:00", "11", "0"})}
            _program.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, baseline, lc_test_status) VALUES ('" & ASSET & "', '" & t(0) & "', " & t(1) & ", 1, 'S300', 1, " & t(2) & ", 1)")
        Next
        ' The eccentricity's peaks in dB, its noise level at -80 dB.
        _program.Exec("INSERT INTO belmemex_test_event_num_data (gmt_event, belmemex_as_sect_id, belmemex_mloc_id, test_type_id, asset_UUID, eu_db_site, eu_db_id, eu_type_code, data_value) VALUES ('2024-06-01 08:00:00', 1, 104, 11, '" & ASSET & "', 'BELMEMEX', 1, 1, -80)")
        For Each r In {({"4", "2024-01-10 08:00:00", "2"}), ({"29", "2024-06-01 08:00:00", "12"}), ({"4", "2024-06-01 08:00:00", "3"}), ({"56", "2024-06-01 08:00:00", "4"}),
                       ({"48", "2024-06-01 08:00:00", "-50"}), ({"133", "2024-06-01 08:00:00", "-55"}), ({"134", "2024-06-01 08:00:00", "-58"}), ({"166", "2024-06-01 08:00:00", "-75"})}
            _program.Exec("INSERT INTO mevent_num_data (meas_loc_site, meas_loc_UUID, gmt_event, lc_status, data_value, eu_db_site, eu_db_id, eu_type_code) VALUES ('S300', '" & MlocUuid(r(0)) & "', '" & r(1) & "', 0, " & r(2) & ", 'BELMEMEX', 1, 1)")
        Next
    End Sub

    Private Shared Function MlocUuid(ByVal mloc_id As String) As String
        Return "00000000-0000-0000-0000-" & CInt(mloc_id).ToString("D12")
    End Function

    Private Shared Function Win32(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer) As String
        Return ColorTranslator.ToWin32(Color.FromArgb(r, g, b)).ToString
    End Function

    ''' <summary>
    ''' Each zone gets the caption and colours of its worst reading: the alarm (Severe, red with bold
    ''' white text), the alert against the baseline (Caution, yellow), the PI without a limit (Normal,
    ''' green); the zones whose tests are missing Not Tested (all white).
    ''' </summary>
    <Fact>
    Public Sub CalcFaultZoneRatesEachZoneFromTheDatabase()
        PutMotorIntoDatabase()
        Dim fault_zones As DataSet = Nothing
        Assert.True(_program.getComponentRef("CalcFaultZone").calcFaultZone(fault_zones, "S300", ASSET))

        Dim zones = fault_zones.Tables("Abstract").Rows.Cast(Of DataRow).ToDictionary(Function(r) r("FaultZone_ID").ToString,
            Function(r) String.Join("|", r("FaultZone"), r("Condition"), r("backcolor"), r("forecolor"), r("bold")))
        Assert.Equal("Stator|Severe|" & Win32(255, 0, 0) & "|" & Win32(255, 255, 255) & "|True", zones("1"))
        Assert.Equal("Insulation|Normal|" & Win32(0, 255, 0) & "|" & Win32(0, 0, 0) & "|False", zones("2"))
        Assert.Equal("Power Circuit|Caution|" & Win32(255, 255, 0) & "|" & Win32(0, 0, 0) & "|False", zones("3"))
        Assert.Equal("Power Quality|Not Tested|" & Win32(255, 255, 255) & "|" & Win32(0, 0, 0) & "|False", zones("6"))
        ' Three peaks 20 dB or more above the noise (red): Caution (was Insufficient Data, every peak white at a negative
        ' distance: the noise level was not in the data).
        Assert.Equal("Air Gap|Caution|" & Win32(255, 255, 0) & "|" & Win32(0, 0, 0) & "|False", zones("5"))
        Assert.Equal(5, zones.Count)

        ' The readings behind them (the first of each zone), with the date of the latest test.
        Dim details = fault_zones.Tables("Details").Rows.Cast(Of DataRow).GroupBy(Function(r) r("FaultZone_ID").ToString).ToDictionary(Function(g) g.Key, Function(g) g.First)
        Assert.Equal({"12", Win32(255, 0, 0)}, {details("1")("Value"), details("1")("backColor")})
        Assert.Equal({"3", Win32(255, 255, 0)}, {details("3")("Value"), details("3")("backColor")})
        Assert.Equal({"30", "25", "22", "5"}, fault_zones.Tables("Details").Select("FaultZone_ID = '5'").Select(Function(r) r("Value").ToString))
        Assert.Equal({"Not Tested", ""}, {details("6")("Value"), details("6")("TestDate")})
        Assert.Equal(New DateTime(2024, 6, 1, 8, 0, 0), CDate(details("1")("TestDate")))
        Assert.Equal({"Motor 7", "Pump House"}, {fault_zones.Tables("AssetInfo").Rows(0)("AssetName"), fault_zones.Tables("AssetInfo").Rows(0)("AssetLocation")})

        ' Then an asset that is not in the database: Not Available, with nothing of the motor before it.
        Assert.False(_program.getComponentRef("CalcFaultZone").calcFaultZone(fault_zones, "S300", Guid.NewGuid.ToString))
        Assert.Equal("Not Available", fault_zones.Tables("Abstract").Rows(0)("FaultZone"))
        Assert.Equal({"", ""}, {fault_zones.Tables("AssetInfo").Rows(0)("AssetName").ToString, fault_zones.Tables("AssetInfo").Rows(0)("AssetLocation").ToString})
    End Sub
End Class
