''' <summary>
''' The continuous power test's window on the selected asset, with the main program behind the licence check (a P-series
''' EMAX) on the SQL Server stand-in and the P-series board's stand-in: Start takes a power reading at once and saves it,
''' and the window counts the asset's power tests.
''' </summary>
Public Class ContinuousPowerTests

    <Fact>
    Public Sub ContinuousPower_Start_SavesAReadingAndCountsIt()
        Using program As New ProgramBehindTheCheck
            Dim uuid = PowerRetestTests.NewPowerTestAsset(program, "Motor 6", 2)
            ' Its power-test set-up (test type 13, items 9 to 15: 60 Hz, CT and PT of 1, phase to ground, clockwise, the
            ' first angle, no missing current) on probe 1.
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 13, 1, 2, 1, @asset)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            For Each item In {({9, 60}), ({10, 1}), ({11, 1}), ({12, 0}), ({13, 0}), ({14, 0}), ({15, 0})}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", item(0), "@asset", New Guid(uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            program.Emax.loadConfigEmaxXml()
            Dim window As Form = Nothing
            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   window = CType(Activator.CreateInstance(program.Emax.GetType.Assembly.GetType("Emax.belmemex.emax.ContinuousPower"), New ReferenceObjects(program.Form)), Form)
                                                   window.Show()
                                                   CType(window.Controls("btnStart"), Button).PerformClick()
                                                   CType(window.Controls("btnStop"), Button).PerformClick()
                                               End Sub, Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Dim history = CType(window.Controls("listBoxStatusHistory"), ListBox).Items.Cast(Of String)
            Assert.Equal({"Prepped for testing!", "Timer stopped while testing."}, history.Take(2))
            Assert.Contains("Saved data.", history)
            Assert.Equal("13", CStr(program.Scalar("select test_type_id from belmemex_test_event")))
            Assert.Equal("1", window.Controls("lblTestCount").Text)
            window.Close()
        End Using
    End Sub

End Class
