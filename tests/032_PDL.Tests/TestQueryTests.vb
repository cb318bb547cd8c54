''' <summary>
''' Queries of the test data layer (clsDBTestQrys) through the facade as the desktop parts call it:
''' the advanced motor search (getAssetListByAdvancedSearch, as 005's FormAdvancedSearch sends it),
''' by an asset field and by the date of the last test.
''' </summary>
<Collection("pdl")>
Public Class TestQueryTests
    Private ReadOnly _f As PdlFixture

    Public Sub New(ByVal f As PdlFixture)
        _f = f
    End Sub

    ''' <summary>An asset with horsepower 250 on a folder of site <paramref name="site_code"/>.</summary>
    Private Function NewMotor(ByVal site_code As String, ByVal serial_number As String) As String
        Dim asset_uuid As String = Guid.NewGuid().ToString().ToUpper()
        Dim segment_uuid As String = Guid.NewGuid().ToString().ToUpper()
        _f.Exec("INSERT INTO asset (UUID, asset_org_site, user_tag_ident, serial_number) VALUES ('" & asset_uuid & "', '" & site_code & "', 'Motor', '" & serial_number.Replace("'", "''") & "')")
        _f.Exec("INSERT INTO asset_num_data (UUID, asset_UUID, an_type_code, data_value) VALUES ('" & Guid.NewGuid().ToString() & "', '" & asset_uuid & "', 96, 250)")
        _f.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed) VALUES ('" & asset_uuid & "', '" & segment_uuid & "', '2024-01-01')")
        _f.Exec("INSERT INTO segment_on_site (site_code, segment_UUID) VALUES ('" & site_code & "', '" & segment_uuid & "')")
        Return asset_uuid
    End Function

    Private Shared Function FoundAssets(ByVal result As DataSet) As String()
        Return result.Tables("q_belmemex_motor_search").Rows.Cast(Of DataRow).Select(Function(r) r("asset_UUID").ToString.ToUpper).ToArray()
    End Function

    <Fact>
    Public Sub AdvancedSearch_BySerialNumberWithAnApostrophe_FindsTheMotor()
        Dim motor As String = NewMotor("S731", "O'Neil 7")
        NewMotor("S731", "Other 7")
        Dim template As DataSet = _f.Pdl.getAdvancedAssetSearchTemplate()
        template.Tables("dsAssetData").Rows.Add("serial_number", "O'Neil 7", "=")

        Dim result As DataSet = _f.Pdl.getAssetListByAdvancedSearch("", "", "", 0, False, True, template, "S731")

        Assert.Equal({motor}, FoundAssets(result))
    End Sub

    <Fact>
    Public Sub AdvancedSearch_TestedSinceADateWithATestType_FindsTheTestedMotor()
        Dim tested As String = NewMotor("S732", "A1")
        NewMotor("S732", "A2")
        _f.Exec("INSERT INTO BelmeMex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id) VALUES ('" & tested & "', '2024-05-02 10:00:00', 14, 1)")
        Dim template As DataSet = _f.Pdl.getAdvancedAssetSearchTemplate()

        ' Date search type 2 (a test after the date) with a test type chosen.
        Dim result As DataSet = _f.Pdl.getAssetListByAdvancedSearch("", "14", "2024-05-01 00:00:00", 2, False, True, template, "S732")

        Assert.Equal({tested}, FoundAssets(result))
    End Sub

    <Fact>
    Public Sub AdvancedSearch_ByCriticalityBelowAValue_FindsTheMotor()
        Dim motor As String = NewMotor("S733", "K1")
        _f.Exec("UPDATE asset SET lc_criticality = 1 WHERE UUID = '" & motor & "'")
        _f.Exec("UPDATE asset SET lc_criticality = 3 WHERE UUID = '" & NewMotor("S733", "K3") & "'")
        Dim template As DataSet = _f.Pdl.getAdvancedAssetSearchTemplate()
        template.Tables("dsAssetData").Rows.Add("lc_criticality", "2", "<")

        Dim result As DataSet = _f.Pdl.getAssetListByAdvancedSearch("", "", "", 0, False, True, template, "S733")

        Assert.Equal({motor}, FoundAssets(result))
    End Sub

    ''' <summary>
    ''' The num data of a motor since a date with its baseline event added (as getBELMEMEXTestScalarDataDataSet sends
    ''' it): another motor's reading at the baseline's time is not among them.
    ''' </summary>
    <Fact>
    Public Sub TestEventNumData_WithAnAdditionalEvent_KeepsTheAssetFilter()
        Dim motor As String = Guid.NewGuid().ToString().ToUpper()
        Dim other As String = Guid.NewGuid().ToString().ToUpper()
        ' Tests of type 22 with their sampling frequency (location 58 of section 1).
        For Each reading In {({motor, "2024-01-01 10:00:00"}), ({motor, "2024-06-01 10:00:00"}), ({other, "2024-01-01 10:00:00"})}
            _f.Exec("INSERT INTO belmemex_test_event_num_data (gmt_event, belmemex_as_sect_id, belmemex_mloc_id, test_type_id, asset_UUID, eu_db_site, eu_db_id, eu_type_code, data_value) VALUES ('" & reading(1) & "', 1, 58, 22, '" & reading(0) & "', 'BELMEMEX', 1, 1, 5000)")
            _f.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id) VALUES ('" & reading(0) & "', '" & reading(1) & "', 22, 1)")
        Next
        Dim params As String(,) = {{"asset_UUID", motor, "200"}, {"min_gmt_event", "2024-05-01 00:00:00", "50"},
                                   {"additional_gmt_event_list", "2024-01-01 10:00:00.000", "3"}, {"show_all", "1", "3"}}

        Dim result As DataSet = _f.ListFromDB("getBelmeMexTestEventNumData", params, "")

        Assert.Equal({motor, motor}, result.Tables("q_belmemex_test_event_num_data").Rows.Cast(Of DataRow).Select(Function(r) r("asset_UUID").ToString.ToUpper))
    End Sub

    ''' <summary>The count of the last tests' scalar values of a test type (getReportTestScalarData with count_only).</summary>
    <Fact>
    Public Sub ReportTestScalarDataCount_OfATestType_GivesTheCount()
        Dim assets As New DataSet
        assets.Tables.Add("asset_list").Columns.Add("asset_UUID")
        assets.Tables(0).Columns.Add("gmt_event")
        Dim mloc_types As New DataSet
        mloc_types.Tables.Add("mloc_type_list").Columns.Add("belmemex_mloc_type_id")
        Dim result As New DataSet

        _f.Process().getReportTestScalarData(_f.NewToken().GetSqlAuthenticationConnectionString, New Object(,) {{"test_type_id", "22", "3"}, {"count_only", "1", "3"}},
                                             _f.Level2Queries(), assets, mloc_types, result)

        Assert.Equal(0, CInt(result.Tables("q_belmemex_last_test_scalar_data").Rows(0)(0)))
    End Sub
End Class
