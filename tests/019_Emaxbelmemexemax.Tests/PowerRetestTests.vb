''' <summary>
''' A power test as the user runs it from the test selection, with the main program behind the licence check (a P-series
''' EMAX) on the SQL Server stand-in and the P-series board's stand-in: component "2"'s set-up panel on the asset's power
''' set-up, the PT typed on it, its Test command (Req\emaxComp.xml, testpower) run on the panel (RunPowerTest: the start
''' window, then the imbalance check); the counts turned into volts and amps with the P-series calibration shipped in the
''' program's folder (EmaxCal.xml), saved from the window's File menu, then the window's Retest.
''' </summary>
Public Class PowerRetestTests

    <Fact>
    Public Sub PowerTest_FromTheTestSelection_IsCalculatedWithThePanelsSetUp_SavedAndRetested()
        Using program As New ProgramBehindTheCheck
            Dim uuid = NewPowerTestAsset(program, "Motor 5", 2)
            ' Its power-test set-up (test type 13, items 9 to 15: 60 Hz, CT and PT of 1, phase to ground, clockwise, the
            ' first angle, no missing current) on probe 1.
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 13, 1, 2, 1, @asset)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            For Each item In {({9, 60}), ({10, 1}), ({11, 1}), ({12, 0}), ({13, 0}), ({14, 0}), ({15, 0})}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", item(0), "@asset", New Guid(uuid), "@value", item(1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            program.Form.activeSelection.test.test_type_id = "13"
            program.Emax.loadConfigEmaxXml()
            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   Dim panel As Object = program.Emax.testSelection()
                                                   Dim host As New Form
                                                   host.Controls.Add(panel.PanelMain)
                                                   panel.forminitialize(program.Form, program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid))
                                                   ' A PT of 2 typed on the panel (not saved).
                                                   Dim pt As Control = host.Controls.Find("txtPotentialTrans", True).Single
                                                   pt.Text = "2"
                                                   ProgramBehindTheCheck.Invoke(panel, "txtPotentialTrans_LostFocus", pt, EventArgs.Empty)
                                                   program.Emax.methodInterface(program.Emax.getMethodName("Test", "13"), New Object)
                                               End Sub, Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            Dim phasor As Object = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "FormPowerPhasor")
            Dim atd As Object = phasor.ActiveTestData
            ' The P-series calibration of probe 1: 10 counts a volt, 100 an ampere.
            Assert.Equal(10.0F, CSng(atd.power.VoltageScaleFactorA), 5)
            Assert.Equal(100.0F, CSng(atd.power.CurrentScaleFactorC), 5)
            ' The board's motor: 460 V line to line through the PT of 2, 20 A lagging 25 degrees, so
            ' 3 x 920 / sqrt 3 x 20 x cos 25 = 28.88 kW.
            Dim r As Object = atd.com.vType
            Assert.Equal(920.0, r.VoltLtLFundRMS1_0, 0)
            Assert.InRange(CDbl(r.CurrentFundRMS1_31), 19.9, 20.1)
            Assert.InRange(CDbl(r.KW_PhaseTotal_69), 28.6, 29.2)

            boxes = MessageBoxAnswerer.Run(Sub() CType(phasor.SaveTestDataMenu, ToolStripMenuItem).PerformClick(),
                                           Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK))
            Assert.Equal("Data Saved|Save Complete!", boxes(0))
            Assert.Equal("13", CStr(program.Scalar("select test_type_id from belmemex_test_event")))

            ' The window's Retest: a new test on a new window.
            Assert.Empty(MessageBoxAnswerer.Run(Sub() ProgramBehindTheCheck.Invoke(phasor, "btnRetest_Click", Nothing, EventArgs.Empty), Function(caption, text) DialogResult.OK))
            Assert.Equal(2, program.Form.MdiChildren.Count(Function(f) f.GetType.Name = "FormPowerPhasor"))
            For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
                form.Close()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The pre-EMAX power test's Quick Power window (RunPreEmaxPowerTest) retested twice: its nameplate box holds the
    ''' newest capture's nameplate panel alone.
    ''' </summary>
    <Fact>
    Public Sub QuickPower_Retest_KeepsOneNameplatePanel()
        Using program As New ProgramBehindTheCheck
            Dim uuid = NewPowerTestAsset(program, "Motor 13", 2)
            DemodTestTests.AddNameplate(program, uuid)
            Dim panels As New List(Of Integer)
            Dim boxes = MessageBoxAnswerer.Run(Sub() program.Emax.RunPreEmaxPowerTest(program.Emax.testSelection(), True, program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid)),
                                               Function(caption, text) DialogResult.OK,
                                               Sub(window)
                                                   If window.GetType.Name <> "FormQuickPower" Then Return
                                                   Dim box = window.Controls.Find("PanelNamePlate", True).Single
                                                   For retest = 1 To 2
                                                       ProgramBehindTheCheck.Invoke(window, "btnRetest_Click", Nothing, EventArgs.Empty)
                                                       panels.Add(box.Controls.Count)
                                                   Next
                                                   CType(window.Controls.Find("btnCancel", True).Single, Button).PerformClick()
                                               End Sub)
            Assert.Empty(boxes)
            ' Was 2, then 3: each Retest added its panel beside (under) the old ones.
            Assert.Equal({1, 1}, panels)
        End Using
    End Sub

    ''' <summary>
    ''' The same window on an M-series tester (as MSeriesPowerTests): its Retest's logging cancelled, the window keeps the
    ''' first capture, and Continue takes it.
    ''' </summary>
    <Fact>
    Public Sub QuickPower_RetestCancelledWhileLogged_KeepsTheFirstCapture()
        Using program As New ProgramBehindTheCheck
            BehindTheCheck.PassCheck(program.Form, Global.belmemex.util.AppMode.NetworkDesktop, ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0))
            program.Form.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0)
            BehindTheCheck.SetField(program.Form, "_isMSeries", program.Form.Licensing.isMSeries)
            Dim uuid = NewPowerTestAsset(program, "Motor 14", 5)
            Dim kept As Boolean, first As Object = Nothing, shown As Object = Nothing
            Dim boxes = MessageBoxAnswerer.Run(Sub() kept = program.Emax.RunPreEmaxPowerTest(program.Emax.testSelection(), True, program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid)),
                                               Function(caption, text) DialogResult.OK,
                                               Sub(window)
                                                   If window.GetType.Name <> "FormQuickPower" Then Return
                                                   first = CObj(window).ActiveTestData
                                                   ' The logging window's Cancel pressed as soon as it shows (as CaptureErrorTests).
                                                   Using look As New Timer With {.Interval = 1, .Enabled = True}
                                                       AddHandler look.Tick, Sub()
                                                                                 Dim logging = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "LogDataForm")
                                                                                 If logging IsNot Nothing Then look.Stop() : CType(logging.Controls.Find("Cancel", True).Single, Button).PerformClick()
                                                                             End Sub
                                                       ProgramBehindTheCheck.Invoke(window, "btnRetest_Click", Nothing, EventArgs.Empty)
                                                   End Using
                                                   shown = CObj(window).ActiveTestData
                                                   If window.Visible Then CType(window.Controls.Find("btnContinue", True).Single, Button).PerformClick()
                                               End Sub)
            ' Failed before: the capture became Nothing, 'Object reference not set' and the window closed as Cancel.
            Assert.Equal({"Power Capture|Data Logging Cancelled by User"}, boxes)
            Assert.Same(first, shown)
            Assert.True(kept)
        End Using
    End Sub

    ''' <summary>
    ''' A new motor with its EMAX auto-test set-up (test type 16, as the test selection saves it) on a probe of the
    ''' given tech class: probe 1, a 60 Hz line, no transformers (1), phase to ground, clockwise, 120 degrees, no missing
    ''' current (set-up items 2 to 8), selected for its power test; returns its id.
    ''' </summary>
    Friend Shared Function NewPowerTestAsset(program As ProgramBehindTheCheck, name As String, tech_class_id As Integer) As String
        Dim uuid = program.NewAsset(name)
        program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 16, 1, @tech, 1, @asset)",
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
