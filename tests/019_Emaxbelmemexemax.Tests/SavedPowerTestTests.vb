''' <summary>
''' The saving of a power test through the data layer over the SQL Server stand-in, with component "2" loaded by the main
''' program behind the licence check: the test template the component asks the data layer for (getBelmeMexTestTemplate,
''' as PowerTest.RunPowerTestInternal does) with its peak and alarm tables, filled by SavePowerData from a calculated test
''' and created.
''' </summary>
Public Class SavedPowerTestTests
    Private Shared ReadOnly PowerCalculation As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.Power")
    Private Shared ReadOnly SavePower As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.SavePowerData")
    Private Shared ReadOnly ValueRetriever As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.DatasetValueRetriever")
    Private Shared ReadOnly RawDataFormatter As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.RawDataFormatter")

    <Fact>
    Public Sub PowerTest_CalculatedFromItsCounts_IsSavedOnTheAssetsMeasurementLocations()
        Using program As New ProgramBehindTheCheck
            Dim uuid = program.NewAsset("Motor 1")
            With program.Form.activeSelection
                .asset.asset_UUID = uuid
                .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
            End With
            Dim refs As Object = ProgramComponents.LibraryType("belmemex.util", "ReferenceObjects").GetMethod("CreateReferenceObject").Invoke(Nothing, {program.Form})

            ' The template of the asset's power test (type 13, motor section 1): the event row, the set-up values,
            ' a scalar result on each of the asset's power-test measurement locations and the six raw channels.
            Dim template As DataSet = refs.Pdo.getBelmeMexTestTemplate("13", "1", uuid, ProgramBehindTheCheck.SiteCode)
            Assert.Equal(1, template.Tables("belmemex_test_event").Rows.Count)
            Assert.Equal(18, template.Tables("belmemex_test_event_num_data").Rows.Count)
            Assert.Equal(82, template.Tables("mevent_num_data").Rows.Count)
            Assert.Equal(6, template.Tables("belmemex_sp_raw_data").Rows.Count)
            ' The peak and alarm rows seeded from the first raw channel, which the save posts after the test.
            Assert.Equal(template.Tables("belmemex_sp_raw_data").Rows(0)("meas_loc_UUID").ToString, template.Tables("q_belmemex_spa_peak").Rows(0)("meas_loc_UUID").ToString)
            Assert.Equal(template.Tables("belmemex_sp_raw_data").Rows(0)("meas_loc_UUID").ToString, template.Tables("q_belmemex_spa_alarm_reg").Rows(0)("meas_loc_UUID").ToString)
            Dim locations = program.Scalar("select count(*) from meas_location where asset_UUID = @asset and lc_belmemex_mloc_id in (select belmemex_mloc_id from ref_belmemex_test_mloc where test_type_id = 13)", "@asset", New Guid(uuid))
            Assert.Equal(CInt(locations), template.Tables("mevent_num_data").Rows.Cast(Of DataRow).Concat(template.Tables("belmemex_sp_raw_data").Rows.Cast(Of DataRow)).Select(Function(r) r("meas_loc_UUID").ToString).Where(Function(l) l <> "").Distinct.Count)

            ' 120 V and 10 A a phase, calculated, then filled into the template as the power windows' Save does.
            Dim atd As Object = PowerTestTests.CapturedPowerTest()
            atd.setUiRef(program.Form)
            atd.setpdoRef(refs.Pdo)
            atd.com.m_TestDataTemplate = template
            atd.com.m_AssetUUID = uuid
            atd.com.m_AssetOrgSite = ProgramBehindTheCheck.SiteCode
            atd.com.m_BelmemexAssetSectionId = "1"
            atd.com.m_TestTypeId = 13
            ' The EMAX technology class, as ATDRetriever sets it for the active selection.
            atd.com.m_BelmemexTechClassId = 2
            atd.com.m_GMTTestDateTime = "2026-12-14 20:00:00"
            Assert.True(Activator.CreateInstance(PowerCalculation, refs, atd).CalcPower(True, CShort(1)))
            ' The fill steps of SavePowerData.Save.
            Dim save As Object = Activator.CreateInstance(SavePower, atd)
            save.FillPowerTestEventNumData(template, atd.com.m_GMTTestDateTime, uuid, ProgramBehindTheCheck.SiteCode)
            save.FillPowerScalarData(template)

            ' Saved (SavePowerData.Save: the create through the data layer, then the reload of the saved test,
            ' getBelmeMexTestDataDataSet): the test event, the results on the asset's measurement locations and
            ' the six raw channels are in the database.
            Assert.True(save.Save())
            Assert.Equal("13", CStr(program.Scalar("select test_type_id from belmemex_test_event")))
            ' By the signed-in agent, whom the data layer puts on the test event.
            Assert.Equal(program.Form.activeSelection.agent.agent_uuid, program.Scalar("select agent_uuid from belmemex_test_event").ToString, ignoreCase:=True)
            Assert.Equal(82, CInt(program.Scalar("select count(*) from mevent_num_data")))
            Assert.Equal(120.0, CDbl(program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = 79")), 1)
            Dim line_to_neutral = template.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '79'")(0)
            Assert.Equal(120.0, CDbl(line_to_neutral("data_value")), 1)
            Dim samples = template.Tables("belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '45'")(0)
            Assert.Equal(4096.0, CDbl(samples("data_value")))
            Assert.Equal(6, CInt(program.Scalar("select count(*) from belmemex_sp_raw_data")))

            ' Read back as the program reads a saved test: the reloaded test (m_TestDataDataSet) with its
            ' event, its set-up values read through DatasetValueRetriever, and the raw channels
            ' rebuilt into the captured counts by RawDataFormatter, as the power windows do.
            Dim saved As DataSet = atd.com.m_TestDataDataSet
            Assert.Equal(1, saved.Tables("q_belmemex_test_event_by_asset").Rows.Count)
            Assert.Equal("13", saved.Tables("q_belmemex_test_event_by_asset").Rows(0)("test_type_id").ToString)
            Dim values As Object = Activator.CreateInstance(ValueRetriever, saved)
            Dim sample_count As Double
            Assert.True(values.GetEventNumData(45, sample_count))
            Assert.Equal(4096.0, sample_count)
            ' The scalar results, read by their measurement-location type as the result windows read them.
            Assert.Equal(82, saved.Tables("q_belmemex_test_scalar_data").Rows.Count)
            Dim line_to_neutral_saved As Double
            Assert.True(values.GetScalarNumData(79, line_to_neutral_saved))
            Assert.Equal(120.0, line_to_neutral_saved, 1)
            Assert.Equal(6, saved.Tables("q_belmemex_test_raw_data").Rows.Count)
            Dim counts As Integer() = Nothing
            Dim args As Object() = {saved, counts, 13}
            RawDataFormatter.GetMethod("FomatPowerRawData").Invoke(Nothing, args)
            Assert.Equal(CType(atd.power.RawData, Integer()), CType(args(1), Integer()))
        End Using
    End Sub
End Class
