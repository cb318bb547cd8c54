''' <summary>
''' The simplified GUI's EMAX auto test (its home screen's button, SimpleContainerController.RunEmaxTest, in the container
''' the main program starts), behind the licence check on the P-series board's stand-in: its power test runs first through
''' component "2" (RunPreEmaxPowerTest on the auto test's set-up) and shows the capture in its verification window; on
''' Continue the auto test (RunDataCapture: AutoTestCapture.RunTest) saves its tests and the motor's fault zones are shown.
''' </summary>
Public Class SimplifiedAutoPowerTests

    <Fact>
    Public Sub EmaxAutoTest_ShowsItsPowerCaptureForVerification()
        Using program As New ProgramBehindTheCheck
            Dim uuid = PowerRetestTests.NewPowerTestAsset(program, "Motor 11", 2)
            ' Its nameplate and the motor's node selected (the tester's serial and Z number as the program starts them: the
            ' P-series board's finder gives none).
            DemodTestTests.AddNameplate(program, uuid)
            ' No test location in its set-up (its tests are saved at location 0); the signed-in tester's account.
            program.Exec("insert into belmemex_agent (agent_uuid, logon, rstat_type_code) values (@agent, 'jtester', 1)", "@agent", New Guid(program.Form.activeSelection.agent.agent_uuid))
            program.Form.activeSelection.nodeType = "asset"
            BehindTheCheck.Invoke(program.Form, "StartAnalystGUI")
            program.Form.isSimplifiedMode = True ' as SetupDisplayMode sets it after StartAnalystGUI
            ' The set-up the home screen's EMAX Auto Test button hands on for the selected motor.
            Dim setup As New ZenroLin.Emax.Test.EmaxAutoTestSetup(program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid)) With {
                .SelectionIdentification = New ZenroLin.SelectionIdentifier(ProgramBehindTheCheck.SiteCode, "1", uuid), .IsStandAloneAutoTest = True}
            Dim cells As New List(Of String)
            Dim boxes = MessageBoxAnswerer.Run(Sub() program.Form.SimpleContainer.RunEmaxTest(Nothing, setup), Function(caption, text) DialogResult.OK,
                Sub(window)
                    If window.GetType.Name <> "FormQuickPower" Then Return
                    Dim sheet As Object = CType(window.Controls.Find("GridPhasor", True).Single, Object).Sheets(0)
                    cells.AddRange({sheet.Cells(1, 1).Text, sheet.Cells(7, 1).Text})
                    CType(window.Controls.Find("btnContinue", True).Single, Button).PerformClick()
                End Sub)
            Assert.Empty(boxes)
            ' The board's motor: 460 V line to line, 20 A with its 5th harmonic and ripple.
            Assert.Equal({"20.02", "460.00"}, cells)
            ' On Continue its four tests (eccentricity, power, rotor evaluation, demodulation) were taken in one capture and
            ' saved, and the motor's fault zones shown: its power quality normal (no window before: the capture had no run step).
            Assert.Equal(4, CInt(program.Scalar("select count(distinct test_type_id) from belmemex_test_event where asset_UUID = @asset and test_type_id in (11, 13, 14, 15)", "@asset", New Guid(uuid))))
            Dim zones As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "stackedDoughnutForm")
            Dim chart = CType(zones.Controls.Find("Chart1", True).Single, System.Windows.Forms.DataVisualization.Charting.Chart)
            Assert.Equal(Drawing.Color.Lime.ToArgb, chart.Series("INNER_SERIES").Points.Single(Function(p) p.AxisLabel = "Power Quality").Color.ToArgb)
            ' Its preview panes show the date of the EMAX tests just saved (nothing showed the last-test events: "Last EMAX Test:"), none of MCE.
            Assert.Matches("Last EMAX Test: \d", zones.Controls.Find("LastEmaxTestControl1", True).Single.Controls(0).Text)
            Assert.Equal("Last MCE Test:", zones.Controls.Find("LastMceTestControl1", True).Single.Controls(0).Text)
            ' Its View Raw Data and View Test History buttons lie inside the container's panel, below the last-test panes (were below the panel: the test-set-up summary took 308 of its 700 points).
            Dim raw = zones.Controls.Find("viewRawDataBT", True).Single
            Assert.InRange(raw.Top, zones.Controls.Find("LastEmaxTestControl1", True).Single.Bottom, zones.ClientSize.Height - raw.Parent.Top - raw.Height)
            ' A click on Power Quality shows its reading; View Raw Data then shows the saved power test in the container: its phasor window with the board's values, in the panel's size (was 100 x 12).
            Dim hit = (From y In Enumerable.Range(0, chart.Height \ 3) From x In Enumerable.Range(0, chart.Width \ 3) Let r = chart.HitTest(3 * x, 3 * y)
                       Where r.Series IsNot Nothing AndAlso r.Series.Name = "INNER_SERIES" AndAlso r.Series.Points(r.PointIndex).AxisLabel = "Power Quality" Select New Drawing.Point(3 * x, 3 * y)).First
            Dim panel = zones.Parent
            Assert.Empty(MessageBoxAnswerer.Run(Sub()
                                                    BehindTheCheck.Invoke(chart, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, hit.X, hit.Y, 0))
                                                    BehindTheCheck.Invoke(raw, "OnClick", EventArgs.Empty)
                                                End Sub, Function(caption, text) DialogResult.OK))
            Dim phasor = panel.Controls(0).Controls.Find("gridPhasor", True).Single
            Dim grid As Object = phasor
            Assert.Equal({"20.02", "460.00"}, {grid.Sheets(0).Cells(1, 1).Text, grid.Sheets(0).Cells(7, 1).Text})
            Assert.True(phasor.FindForm.Height > panel.Height / 2, phasor.FindForm.Bounds.ToString)
            ' Its last window button within the panel too (was at 904 to 1024).
            Assert.InRange(panel.Controls(0).Controls.Find("btnTimeDomain", True).Single.Right, 0, panel.Width)
            ' View Test History shows the history of the power tests on its Power tab, with the test just saved.
            Assert.Empty(MessageBoxAnswerer.Run(Sub() BehindTheCheck.Invoke(zones.Controls.Find("viewTestHistoryBT", True).Single, "OnClick", EventArgs.Empty), Function(caption, text) DialogResult.OK))
            Assert.Equal("1/1", panel.Controls(0).Controls.Find("numberOfTestsNumLabel", True).Single.Text)
            ' Its location, user and tester serial, none from a P-series board (the location was "0/0": location 0 had no row).
            Dim power As Object = panel.Controls(0).Controls.Find("FpSpread1", True).Cast(Of Object).First(Function(sp) sp.Sheets(0).RowHeader.Cells(3, 0).Text = "User")
            Assert.Equal({"Not Selected", "jtester", ""}, {power.Sheets(0).Cells(2, 0).Text, power.Sheets(0).Cells(3, 0).Text, power.Sheets(0).Cells(4, 0).Text})
            ' Its buttons below its menu (File, Edit and Test lay under them).
            Assert.InRange(panel.Controls(0).Controls.Find("btnMCE", True).Single.Top, panel.Controls(0).Controls.OfType(Of MenuStrip).Single.Bottom, panel.Height)
        End Using
    End Sub

    ''' <summary>
    ''' The simplified GUI's power test (its set-up from the test selection), run as its Run button runs it: captured by component
    ''' "2" and shown in its power window; leaving it with Back saves it on Yes to the save question, and the GUI's Test History
    ''' reopens it in its power window. No tester serial or Z number is set: the P-series board's finder gives none.
    ''' </summary>
    <Fact>
    Public Sub SimplifiedPowerTest_ShowsTheBoardsValuesInItsPowerWindow_IsSavedOnLeaving_AndReopensFromTheTestHistory()
        Using program As New ProgramBehindTheCheck
            Dim uuid = PowerRetestTests.NewPowerTestAsset(program, "Motor 12", 2)
            ' The power test's own set-up (test type 13, items 9 to 15) as the auto test's.
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 13, 1, 2, 1, @asset);" &
                         "insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) select newid(), ts_id + 7, asset_UUID, data_value, asset_org_site, 1 from ts_asset_num_data where asset_UUID = @asset",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            ' The main window shown, the GUI in it.
            program.Form.Show()
            BehindTheCheck.Invoke(program.Form, "StartAnalystGUI")
            ' The motor chosen in the GUI (its Test History lists the motor's tests).
            ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {.AssetOrgSite = ProgramBehindTheCheck.SiteCode, .AssetUUID = uuid})
            Dim setup As New ZenroLin.Emax.Test.PowerTestSetup(program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid)) With {
                .SelectionIdentification = New ZenroLin.SelectionIdentifier(ProgramBehindTheCheck.SiteCode, "1", uuid)}
            Dim container = program.Form.SimpleContainer.GetContainerForm()
            Dim phasor, results, reopened As String()
            Dim saved As Integer
            ' Its save question answered Yes, no message composed.
            Dim boxes = MessageBoxAnswerer.Run(
                Sub()
                    program.Form.SimpleContainer.RunEmaxTest(Nothing, setup)
                    Dim sheet As Object = CType(container.Controls.Find("gridPhasor", True).Single, Object).Sheets(0)
                    phasor = {sheet.Cells(1, 1).Text, sheet.Cells(7, 1).Text}
                    ' Its Results button (a motor with its own alert/alarm limits) opens the Results view: the average current.
                    BehindTheCheck.Invoke(container.Controls.Find("btnResults", True).Single, "OnClick", EventArgs.Empty)
                    sheet = CType(container.Controls.Find("gridCurrent", True).Single, Object).Sheets(0)
                    results = {sheet.Cells(6, 0).Text, sheet.Cells(6, 2).Text}
                    ' Back leaves the test: its windows close (as the message loop goes on) and ask to save it.
                    BehindTheCheck.Invoke(container.Controls.Find("btnBack", True).Single, "OnClick", EventArgs.Empty)
                    Application.DoEvents()
                    saved = CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = 13", "@asset", New Guid(uuid)))
                    ' The GUI's Test History, EMAX, its Power tab: a double-click on the test's column reopens it in the power window.
                    ProgramFixture.ReopenFromAnalystTestHistory(container, "btnEMAX", "Power")
                    sheet = CType(container.Controls.Find("gridPhasor", True).Single, Object).Sheets(0)
                    reopened = {sheet.Cells(1, 1).Text, sheet.Cells(7, 1).Text}
                End Sub, Function(caption, text) If(caption = "Save Test Data", DialogResult.Yes, If(caption = "Compose Message", DialogResult.No, DialogResult.OK)))
            ' The board's motor: 20 A, 460 V line to line; its average current in the Results view.
            Assert.Equal({"20.02", "460.00"}, phasor)
            Assert.Equal("Average", results(0))
            Assert.StartsWith("20.02", results(1))
            ' Saved on leaving: the motor's one power test (failed before: 'Saving Data Failed' and none, the save's TestDataFiller
            ' comparing the tester's Z number "" with 0).
            Assert.Equal({"Save Test Data|Do you want to save the test data?", "Data Saved|Save Complete!", "Compose Message|Do you want to compose a message for this test?"}, boxes)
            Assert.Equal(1, saved)
            Assert.Equal(phasor, reopened)
        End Using
    End Sub

    ''' <summary>The simplified GUI's DC power test (test type 19), run the same way: shown in its DC power window.</summary>
    <Fact>
    Public Sub SimplifiedDCPowerTest_ShowsTheBoardsValuesInItsWindow()
        Using program As New ProgramBehindTheCheck
            ' Its DC line frequency 60 Hz, CT and PT of 1 (set-up items 30, 25, 28).
            Dim sheet = RunDCSetupWindow(program, ZenroLin.BelmemexTestTypes.DCPowerAnalysis, {30, 25, 28}, "gridRMSData")
            ' The board's two DC currents as its DC power capture (PowerType 2) gives them (20.02 before: captured as AC power).
            Assert.Equal({"20.00", "20.00"}, {sheet.Cells(1, 1).Text, sheet.Cells(2, 1).Text})
        End Using
    End Sub

    ''' <summary>The simplified GUI's DC current test (test type 20), run the same way: shown in its DC current spectrum window.</summary>
    <Fact>
    Public Sub SimplifiedDCCurrentTest_ShowsTheBoardsCurrentInItsSpectrumWindow()
        Using program As New ProgramBehindTheCheck
            ' Its DC line frequency 60 Hz and CT of 1 (set-up items 32, 27).
            Dim sheet = RunDCSetupWindow(program, ZenroLin.BelmemexTestTypes.DCCurrentAnalysis, {32, 27}, "gridTestData")
            ' The board's 20 A (RMS) as the rotor evaluation capture of EmaxDataCapture.DCCurrentAnalysis gives it.
            Assert.Equal({"I1", "20.00"}, {sheet.Cells(2, 0).Text, sheet.Cells(2, 1).Text})
        End Using
    End Sub

    ''' <summary>The simplified GUI's DC in-rush test (test type 22), run the same way: its in-rush window shows the board's peak current.</summary>
    <Fact>
    Public Sub SimplifiedDCInRushTest_ShowsTheBoardsPeakCurrentInItsWindow()
        Using program As New ProgramBehindTheCheck
            ' Its DC line frequency 60 Hz, the other set-up items (ts 34-39) their first choice.
            Dim sheet = RunDCSetupWindow(program, ZenroLin.BelmemexTestTypes.DCInRush, {33, 34, 35, 36, 37, 38, 39}, "gridSpectrum")
            ' The board's start current; without the tester's capabilities the in-rush calculation failed and showed .00.
            Assert.Equal("120.59", sheet.Cells(2, 1).Text)
        End Using
    End Sub

    ''' <summary>The simplified GUI's AC in-rush test (test type 12) on a single channel (its capture type 1), run the same way: its in-rush window shows the board's peak current.</summary>
    <Fact>
    Public Sub SimplifiedInRushTest_ShowsTheBoardsPeakCurrentInItsWindow()
        Using program As New ProgramBehindTheCheck
            ' Its line frequency 60 Hz, the other set-up items (CT, capture length, PT, phase configuration, channel,
            ' pre-trigger, trigger type and factor, capture type, phase angle, missing currents) 1.
            Dim sheet = RunDCSetupWindow(program, ZenroLin.BelmemexTestTypes.InRush, {22, 23, 29, 40, 41, 42, 43, 44, 45, 46, 47, 48}, "gridSpectrum")
            ' The board's start current on I2 (its set-up window failed on the missing items; then the capture, taken as a
            ' sensor read, was not calculated and the six-channel window failed).
            Assert.Equal("120.35", sheet.Cells(2, 1).Text)
        End Using
    End Sub

    ''' <summary>
    ''' The same on an M-series tester (the licence's modular EMAX, no hybrid) with Six Channels chosen (capture type 6): its
    ''' six-channel window shows the tester's peaks.
    ''' </summary>
    <Fact>
    Public Sub SimplifiedInRushTest_SixChannels_ShowsTheTestersPeaksInItsSixChannelWindow()
        Using program As New ProgramBehindTheCheck
            Dim licence = ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0)
            BehindTheCheck.PassCheck(program.Form, Global.belmemex.util.AppMode.NetworkDesktop, licence)
            program.Form.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0)
            BehindTheCheck.SetField(program.Form, "_isMSeries", program.Form.Licensing.isMSeries)
            Dim sheet = RunDCSetupWindow(program, ZenroLin.BelmemexTestTypes.InRush, {22, 23, 29, 40, 41, 42, 43, 44, 45, 46, 47, 48}, "gridSpectrum", capture_type:=6)
            ' The tester's motor, 22 A and 480 V line to line: peaks of I1-I3 and V1 (failed before: the tester had no in-rush
            ' capture; then 'Specified cast is not valid' in the missing current, and the RMS charting; no window).
            Assert.Equal({"30.85", "30.85", "31.13", "V1", "392.00"}, {sheet.Cells(2, 2).Text, sheet.Cells(3, 2).Text, sheet.Cells(4, 2).Text, sheet.Cells(5, 1).Text, sheet.Cells(5, 2).Text})
            ' Its save (ISaveTestData) stores the six-channel capture, as all channels.
            Dim window As Object = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "SixChannelInRushForm")
            Dim boxes = MessageBoxAnswerer.Run(Sub() window.SaveTestData(), Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK))
            Assert.Equal("Data Saved|Save Complete!", boxes(0))
        End Using
    End Sub

    ''' <summary>
    ''' The simplified GUI's DC auto test (test type 18) on a DC motor's armature, run as its set-up window's Start runs it: its
    ''' DC current and DC power tests saved, then the motor's fault zones shown.
    ''' </summary>
    <Fact>
    Public Sub SimplifiedDCAutoTest_SavesItsTests_AndGoesToTheMotorsFaultZones()
        Using program As New ProgramBehindTheCheck
            Dim uuid = NewAssetThroughPdl(program.Pdl, "DC Motor 19", ProgramBehindTheCheck.SiteCode, program.Folder, as_type_code:=4)
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 18, 4, 2, 1, @asset)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            ' Its DC line frequency 60 Hz, CT and PT 1 (set-up items 58-60).
            For Each ts_id In {58, 59, 60}
                program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                             "@ts", ts_id, "@asset", New Guid(uuid), "@value", If(ts_id = 58, 60, 1), "@site", ProgramBehindTheCheck.SiteCode)
            Next
            With program.Form.activeSelection
                .asset.asset_UUID = uuid
                .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset.belmemex_as_type_id = "4"
                .test.belmemex_as_sect_id = "4"
            End With
            BehindTheCheck.Invoke(program.Form, "StartAnalystGUI")
            Dim view = MCEGoldGUI.Simplified.TestSetup.TestSetupFormRepository.GetTestSetupForm(ZenroLin.BelmemexTestTypes.DcEmaxAuto, ZenroLin.BelmemexSectionType.Armature,
                program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid), Nothing)
            view.TestSetup.SelectionIdentification = New ZenroLin.SelectionIdentifier(ProgramBehindTheCheck.SiteCode, "4", uuid)
            AddHandler view.RunTestRequested, AddressOf program.Form.SimpleContainer.RunEmaxTest
            CType(view, Form).Show()
            Dim boxes = MessageBoxAnswerer.Run(Sub() CType(CType(view, Form).Controls.Find("btnStart", True).Single, Button).PerformClick(), Function(caption, text) DialogResult.OK)
            ' Its tests took the selected motor's data (they were given a mode of their own, which loaded nothing: 'Invalid
            ' EMAX Probes Information' twice, then a save without the asset's keys), the DC power a second after the DC current.
            ' Its capture (typed Auto) goes to the motor's fault zones, its insulation zone rated by the DC power's differential
            ' current, 0.00 for the board's equal currents, its RTG not tested (no window before: 'Found nothing for the desired
            ' test type', then 'No FaultZone information exists for this asset.', the schema having no template for a DC motor).
            Assert.Empty(boxes)
            Assert.Equal(2, CInt(program.Scalar("select count(distinct gmt_event) from belmemex_test_event where asset_UUID = @asset and test_type_id in (19, 20)", "@asset", New Guid(uuid))))
            Dim zones As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "stackedDoughnutForm")
            Dim chart = CType(zones.Controls.Find("Chart1", True).Single, System.Windows.Forms.DataVisualization.Charting.Chart)
            Assert.Equal(Drawing.Color.Lime.ToArgb, chart.Series("INNER_SERIES").Points.Single(Function(p) p.AxisLabel = "Insulation").Color.ToArgb)
            Assert.Contains("Differential Current" & Environment.NewLine & "0.00", chart.Series("OUTER_SERIES").Points.Select(Function(p) p.AxisLabel))
        End Using
    End Sub

    ''' <summary>
    ''' A new motor with the DC test's probe and set-up items (the first 60, the in-rush capture type (46) capture_type, the
    ''' others 1), its set-up window as the test selection builds it, whose Start runs it; gives the first sheet of the result
    ''' window's grid.
    ''' </summary>
    Private Shared Function RunDCSetupWindow(program As ProgramBehindTheCheck, test_type As ZenroLin.BelmemexTestTypes, ts_ids As Integer(), grid As String, Optional capture_type As Integer = 1) As Object
        Dim uuid = PowerRetestTests.NewPowerTestAsset(program, "Motor 13", 2)
        program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, @type, 1, 2, 1, @asset)",
                     "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode, "@type", CInt(test_type))
        For Each ts_id In ts_ids
            program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, @value, @site, 1)",
                         "@ts", ts_id, "@asset", New Guid(uuid), "@value", If(ts_id = ts_ids(0), 60, If(ts_id = 46, capture_type, 1)), "@site", ProgramBehindTheCheck.SiteCode)
        Next
        BehindTheCheck.Invoke(program.Form, "StartAnalystGUI")
        Dim view = MCEGoldGUI.Simplified.TestSetup.TestSetupFormRepository.GetTestSetupForm(test_type, ZenroLin.BelmemexSectionType.Stator,
            program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid), Nothing)
        view.TestSetup.SelectionIdentification = New ZenroLin.SelectionIdentifier(ProgramBehindTheCheck.SiteCode, "1", uuid)
        AddHandler view.RunTestRequested, AddressOf program.Form.SimpleContainer.RunEmaxTest
        CType(view, Form).Show()
        Dim boxes = MessageBoxAnswerer.Run(Sub() CType(CType(view, Form).Controls.Find("btnStart", True).Single, Button).PerformClick(), Function(caption, text) DialogResult.OK)
        Assert.Empty(boxes)
        Return CType(program.Form.SimpleContainer.GetContainerForm().Controls.Find(grid, True).Single, Object).Sheets(0)
    End Function
End Class
