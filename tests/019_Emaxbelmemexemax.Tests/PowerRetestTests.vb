''' <summary>
''' A power test run from component "2" as the power windows' Retest runs it (methodInterface "testpower"), with the
''' main program behind the licence check (a P-series EMAX) on the SQL Server stand-in and the P-series board's
''' stand-in: the capture's counts are turned into volts and amps with the P-series calibration shipped in the
''' program's folder (EmaxCal.xml) for the probe of the asset's test set-up.
''' </summary>
Public Class PowerRetestTests

    <Fact>
    Public Sub PowerRetest_OnThePSeriesBoard_IsCalculatedWithTheShippedCalibration()
        Using program As New ProgramBehindTheCheck
            Dim uuid = NewPowerTestAsset(program, "Motor 5", 2)

            Dim atd As Object = Nothing
            Dim boxes = MessageBoxAnswerer.Run(Sub() atd = program.Emax.methodInterface("testpower"), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Assert.NotNull(atd)

            ' The P-series calibration of probe 1: 10 counts a volt, 100 an ampere.
            Assert.Equal(1, CInt(atd.power.ProbeSetting))
            Assert.Equal(10.0F, CSng(atd.power.VoltageScaleFactorA), 5)
            Assert.Equal(100.0F, CSng(atd.power.CurrentScaleFactorC), 5)
            ' The board's motor: 460 V line to line, 20 A lagging 25 degrees with a 3 % 5th harmonic, so
            ' 3 x 460 / sqrt 3 x 20 x cos 25 = 14.44 kW.
            Dim r As Object = atd.com.vType
            Assert.Equal(460.0, r.VoltLtLFundRMS1_0, 0)
            Assert.InRange(CDbl(r.CurrentFundRMS1_31), 19.9, 20.1)
            Assert.InRange(CDbl(r.PF_Phase1_60), 0.904, 0.908)
            Assert.InRange(CDbl(r.KW_PhaseTotal_69), 14.3, 14.6)
            For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
                form.Close()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A new motor with its EMAX auto-test set-up (test type 16, as the test selection saves it) on a probe of the
    ''' given tech class: probe 1, a 60 Hz line, no transformers (1), phase to ground, clockwise, 120 degrees, no missing
    ''' current (set-up items 2 to 8), selected for its power test; returns its id.
    ''' </summary>
    Friend Shared Function NewPowerTestAsset(program As ProgramBehindTheCheck, name As String, tech_class_id As Integer) As String
        Dim uuid = program.NewAsset(name)
        program.Exec("insert into ref_belmemex_probes (probe_id, name) values (1, 'Probe 1');" &
                     "insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 16, 1, @tech, 1, @asset)",
                     "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode, "@tech", tech_class_id)
        For Each item In {({2, 60}), ({3, 1}), ({4, 1}), ({5, 0}), ({6, 0}), ({7, 0}), ({8, 0})}
            program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                         "@ts", item(0), "@asset", New Guid(uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
        Next
        With program.Form.activeSelection
            .asset.asset_UUID = uuid
            .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
            .asset.belmemex_as_type_id = "1"
            .test.belmemex_as_sect_id = "1"
            .test.test_name = "Power"
        End With
        Return uuid
    End Function

End Class
