''' <summary>
''' The rotor evaluation, in-rush, DC power, DC current and power tests as the user starts them from the test selection, behind
''' the licence check (a P-series EMAX) on the SQL Server stand-in and the board's stand-in: each test type's Test command
''' (Req\emaxComp.xml) run on component "2"'s set-up panel opens the test's start window (Req\FormControlDef.xml), whose
''' File > Save Test Data saves it; the test history's Data command of its type reopens it.
''' </summary>
Public Class TestSelectionCurrentTestsTests

    <Fact>
    Public Sub CurrentTests_FromTheTestSelection_OpenTheirWindows()
        Using program As New ProgramBehindTheCheck
            Dim uuid = program.NewAsset("Motor 14")
            DemodTestTests.AddNameplate(program, uuid)
            program.Emax.loadConfigEmaxXml()
            ' The DC power's PT of 1 and the in-rush's 15 s capture (set-up items 28, 29), the power test's PT of 1, phase to
            ' ground, clockwise, first angle, no missing current (11 to 15); each test type, name, its set-up items (60 Hz line, CT 1) and window.
            program.Exec("insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), 28, @asset, 1, @site, 1), (newid(), 29, @asset, 15, @site, 1), " &
                         "(newid(), 11, @asset, 1, @site, 1), (newid(), 12, @asset, 0, @site, 1), (newid(), 13, @asset, 0, @site, 1), (newid(), 14, @asset, 0, @site, 1), (newid(), 15, @asset, 0, @site, 1)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            For Each t In {({"14", "Rotor Evaluation", "20", "FormCurrentSpectrum", "gridTestData", "10"}), ({"12", "In-Rush", "22", "FormInRush", "gridSpectrum", "2"}),
                           ({"19", "DC Power", "24", "FormDCPowerTimeDomain", "gridRMSData", "1"}), ({"20", "DC Current", "26", "FormDCCurrentSpectrum", "gridTestData", "2"}),
                           ({"13", "Power", "9", "FormPowerPhasor", "gridPhasor", "1"})}
                program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, @type, 1, 2, 1, @asset);" &
                             "insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), @ts, @asset, 60, @site, 1), (newid(), @ts + 1, @asset, 1, @site, 1)",
                             "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode, "@type", CInt(t(0)), "@ts", CInt(t(2)))
                Dim boxes = RunFromTheTestSelection(program, uuid, "1", "1", t(0), t(1))
                Assert.Empty(boxes)
                Dim window As Form = program.Form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).First(Function(f) f.GetType.Name = t(3))
                ' A click on it makes it the main window's selected window (its focus handler; the border colour reads it).
                ProgramBehindTheCheck.Invoke(window, "OnGotFocus", EventArgs.Empty)
                Assert.Equal(window.GetHashCode, ProgramBehindTheCheck.GetField(program.Form.OpenFormData, "selectedFormVal"))
                ' The rotor evaluation's speed estimated from the nameplate (1770 rpm at full load); the DC power's two currents.
                Dim grid = Function(name As String) CType(window.Controls.Find(name, True).Single, Object).ActiveSheet
                If t(0) = "14" Then Assert.Equal("1769.98", grid("gridTestData").Cells(10, 1).Text)
                If t(0) = "19" Then Assert.Equal({"20.00", "20.00"}, {grid("gridRMSData").Cells(1, 1).Text, grid("gridRMSData").Cells(2, 1).Text})
                ' File > Save Test Data stores it on the motor's measurement locations (their events keyed by the second: the
                ' next test a second later).
                boxes = MessageBoxAnswerer.Run(Sub() CType(window, Object).SaveTestDataMenu.PerformClick(),
                                               Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK))
                Assert.Equal({"Data Saved|Save Complete!", "Compose Message|Do you want to compose a message for this test?"}, boxes)
                Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = @type", "@asset", New Guid(uuid), "@type", CInt(t(0)))))
                ' Its main value: the speed, the in-rush's peak, the DC power's Current 1, the DC current's RMS, the power's I1.
                Dim shown As String = grid(t(4)).Cells(CInt(t(5)), 1).Text
                Dim saved_at As String = CStr(CType(window, Object).ActiveTestData.com.m_GMTTestDateTime)
                Threading.Thread.Sleep(1000)
                window.Close()
                ' Reopened from the motor's test history: its Data command (Req\emaxComp.xml) opens the saved test on its window.
                With program.Form.activeSelection.testHistory
                    .asset_UUID = uuid
                    .asset_org_site = ProgramBehindTheCheck.SiteCode
                    .asset_name = "Motor 14"
                    .asset_location = "Plant"
                    .belmemex_as_type_id = "1"
                    .belmemex_as_sect_id = "1"
                    .test_type_id = CInt(t(0))
                    .test_name = t(1)
                    .gmt_date_time = saved_at
                End With
                boxes = MessageBoxAnswerer.Run(Sub() program.Emax.methodInterface(program.Emax.getMethodName("Data", t(0)), 0), Function(caption, text) DialogResult.OK)
                Assert.Empty(boxes)
                window = program.Form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).Single(Function(f) f.GetType.Name = t(3))
                Assert.Equal(shown, grid(t(4)).Cells(CInt(t(5)), 1).Text)
                ' The power test's V12, 460 V on the board, also in its View > Results window.
                If t(0) = "13" Then
                    Assert.Equal("460.00", grid("gridPhasor").Cells(7, 1).Text)
                    Dim view As ToolStripMenuItem = CType(window, Object).viewMenu
                    Assert.Empty(MessageBoxAnswerer.Run(Sub() view.DropDownItems.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Results").PerformClick(), Function(caption, text) DialogResult.OK))
                    Dim results As Form = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "FormPowerResults")
                    Assert.Equal("460.00", CType(results.Controls.Find("gridVoltage", True).Single, Object).ActiveSheet.Cells(3, 2).Text)
                    results.Close()
                End If
                window.Close()
            Next
        End Using
    End Sub

    ''' <summary>The DC in-rush (type 22, Test command testdcinrush) on its set-up (a 60 Hz line, CT 1, 15 s: items 50, 34, 38): the
    ''' in-rush window on the board's capture, saved from its File menu and reopened from the test history.</summary>
    <Fact>
    Public Sub DCInRush_FromTheTestSelection_OpensItsWindow()
        Using program As New ProgramBehindTheCheck
            Dim uuid = program.NewAsset("Motor 22")
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 22, 1, 2, 1, @asset);" &
                         "insert into ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, rstat_type_code) values (newid(), 50, @asset, 60, @site, 1), (newid(), 34, @asset, 1, @site, 1), (newid(), 38, @asset, 15, @site, 1)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            program.Emax.loadConfigEmaxXml()
            Dim boxes = RunFromTheTestSelection(program, uuid, "1", "1", "22", "DC In-Rush")
            Assert.Empty(boxes)
            Dim window As Form = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "FormInRush")
            Dim grid As Object = CType(window.Controls.Find("gridSpectrum", True).Single, Object).ActiveSheet
            ' The board's start: its in-rush peak, as the AC in-rush shows it.
            Assert.Equal("120.59", grid.Cells(2, 1).Text)
            boxes = MessageBoxAnswerer.Run(Sub() CType(window, Object).SaveTestDataMenu.PerformClick(),
                                           Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK))
            ' File > Save Test Data stores it on the in-rush's measurement locations.
            Assert.Equal({"Data Saved|Save Complete!", "Compose Message|Do you want to compose a message for this test?"}, boxes)
            Dim saved_at As String = CStr(CType(window, Object).ActiveTestData.com.m_GMTTestDateTime)
            window.Close()
            ' Reopened from the motor's test history (its Data command): the saved capture's peak.
            With program.Form.activeSelection.testHistory
                .asset_UUID = uuid
                .asset_org_site = ProgramBehindTheCheck.SiteCode
                .belmemex_as_type_id = "1"
                .belmemex_as_sect_id = "1"
                .test_type_id = 22
                .test_name = "DC In-Rush"
                .gmt_date_time = saved_at
            End With
            boxes = MessageBoxAnswerer.Run(Sub() program.Emax.methodInterface(program.Emax.getMethodName("Data", "22"), 0), Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            window = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "FormInRush")
            Assert.Equal("120.59", CType(window.Controls.Find("gridSpectrum", True).Single, Object).ActiveSheet.Cells(2, 1).Text)
            window.Close()
        End Using
    End Sub

    ''' <summary>The in-rush (type 12, Test command testinrush) on an M-series tester (the licence's modular EMAX, no hybrid) and a
    ''' motor with the set-up the Add Asset window gives it (its type's global values): its capture type offered, Six Channels
    ''' picked, the six-channel window on the tester's capture, saved from its File menu and reopened from the test history.</summary>
    <Fact>
    Public Sub InRush_OnAnMSeriesTester_OffersANewMotorsCaptureType_SavesItsSixChannels_AndReopensThem()
        Using program As New ProgramBehindTheCheck
            BehindTheCheck.PassCheck(program.Form, Global.belmemex.util.AppMode.NetworkDesktop, ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0))
            program.Form.activeSelection.TechComponent = ProgramComponents.OneRow("emax", "Modular", 1, "Hybrid", 0)
            BehindTheCheck.SetField(program.Form, "_isMSeries", program.Form.Licensing.isMSeries)
            Dim uuid = NewAssetThroughPdl(program.Pdl, "Motor 12", ProgramBehindTheCheck.SiteCode, program.Folder, setup:=True)
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 12, 1, 2, 1, @asset)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            program.Emax.loadConfigEmaxXml()
            Dim offered As New List(Of String)
            Dim boxes = RunFromTheTestSelection(program, uuid, "1", "1", "12", "In-Rush",
                                                Sub(panel)
                                                    Dim combo As ComboBox = panel.Controls.Find("cboxCaptureType", True).Single
                                                    offered.Add(panel.Controls.Find("lblCaptureType", True).Single.Text)
                                                    offered.AddRange(combo.Items.Cast(Of Object).Select(Function(i) CStr(i.Text)))
                                                    If combo.Items.Count > 1 Then combo.SelectedIndex = 1
                                                End Sub)
            ' The capture type of the new motor (none before: its set-up had no item 26, and the panel stayed hidden).
            Assert.Equal({"Capture Type", "Single Channel", "Six Channels"}, offered)
            Assert.Empty(boxes)
            Dim window As Form = program.Form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).First(Function(f) f.GetType.Name = "FormInRushSixChannel")
            ' The tester's motor, 22 A and 480 V line to line: peaks of I1-I3 and V1-V3 (the peak grid's rows 2 to 7).
            Dim peaks = Function(w As Form)
                            Dim sheet As Object = CType(w.Controls.Find("gridSpectrum", True).Single, Object).ActiveSheet
                            Return Enumerable.Range(2, 6).SelectMany(Function(r) {CStr(sheet.Cells(r, 1).Text), CStr(sheet.Cells(r, 2).Text)}).ToArray
                        End Function
            Assert.Equal({"I1", "30.85", "I2", "30.85", "I3", "31.13", "V1", "392.00", "V2", "388.50", "V3", "388.50"}, peaks(window))
            boxes = MessageBoxAnswerer.Run(Sub() CType(window, Object).SaveTestDataMenu.PerformClick(),
                                           Function(caption, text) If(caption = "Compose Message", DialogResult.No, DialogResult.OK))
            Assert.Equal({"Data Saved|Save Complete!", "Compose Message|Do you want to compose a message for this test?"}, boxes)
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_test_event where asset_UUID = @asset and test_type_id = 12", "@asset", New Guid(uuid))))
            Dim saved_at As String = CStr(CType(window, Object).ActiveTestData.com.m_GMTTestDateTime)
            window.Close()
            ' Reopened from the motor's test history (its Data command, datainrush): the six-channel window with the same peaks
            ' (was the single-channel window at 22.00 A, after 'Specified cast is not valid' in InRush.CalculateRMSData), and no
            ' error reported on the way (Debug.DisplayError writes to the console).
            With program.Form.activeSelection.testHistory
                .asset_UUID = uuid
                .asset_org_site = ProgramBehindTheCheck.SiteCode
                .belmemex_as_type_id = "1"
                .belmemex_as_sect_id = "1"
                .test_type_id = 12
                .test_name = "In-Rush"
                .gmt_date_time = saved_at
            End With
            Dim reported As New IO.StringWriter, console_out = Console.Out
            Console.SetOut(reported)
            Try
                boxes = MessageBoxAnswerer.Run(Sub() program.Emax.methodInterface(program.Emax.getMethodName("Data", "12"), 0), Function(caption, text) DialogResult.OK)
            Finally
                Console.SetOut(console_out)
            End Try
            Assert.Empty(boxes)
            window = program.Form.MdiChildren.Concat(Application.OpenForms.Cast(Of Form)).Single(Function(f) f.GetType.Name.StartsWith("FormInRush"))
            Assert.Equal("FormInRushSixChannel", window.GetType.Name)
            Assert.Equal({"I1", "30.85", "I2", "30.85", "I3", "31.13", "V1", "392.00", "V2", "388.50", "V3", "388.50"}, peaks(window))
            Assert.DoesNotContain("--- Error ---", reported.ToString)
            window.Close()
        End Using
    End Sub

    ''' <summary>The AC auto test (type 16, Test command testauto) on the motor's auto-test set-up: one capture of every
    ''' channel, its demodulation, power, eccentricity and rotor evaluation tests calculated and saved, each on its own second.</summary>
    <Fact>
    Public Sub AutoTest_FromTheTestSelection_SavesItsTests()
        Using program As New ProgramBehindTheCheck
            Dim uuid = PowerRetestTests.NewPowerTestAsset(program, "Motor 16", 2)
            DemodTestTests.AddNameplate(program, uuid)
            ' Its 25 hp at 460 V, 93.6 % efficient, typed as its Nameplate tab takes the efficiency (a fraction, 0 to 1).
            program.AddNameplateValue(uuid, 96, 25)
            program.AddNameplateValue(uuid, 98, 460)
            program.AddNameplateValue(uuid, 118, 0.936)
            program.Form.activeSelection.nodeType = "asset"
            program.Emax.loadConfigEmaxXml()
            ' The main window shown, as the user has it: its tiled windows are laid out (the results window's grids, squeezed
            ' out of its tile, broke Mono's scroll bars, whose error closed every window: 'FormPowerResults' was not present).
            program.Form.Show()
            ' Its current imbalance alert set below the board's reading (0.0004 %) through Assets > Warning Settings.
            Assert.Equal({"Alert Alarm|Alert Alarm Settings have been Updated"}, MessageBoxAnswerer.Run(Sub() SetWarningLimit(program.Form, "CurrentFundRMSImbal_47", "TextBoxAlertAbove1", "0"), Function(caption, text) DialogResult.OK))
            Dim boxes = RunFromTheTestSelection(program, uuid, "1", "1", "16", "Power")
            Assert.Empty(boxes)
            ' Its result windows: the manager and the six start screens (Req\FormControlDef.xml) in the container in the main
            ' window; the phasor's V12, 460 V on the board.
            Dim container = program.Form.MdiChildren.Single(Function(f) f.GetType.Name = "FormAutoTestContainer")
            Dim windows = Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot program.Form AndAlso f IsNot container).ToList
            Assert.Equal({"formAutoTestManager", "FormPowerPhasor", "FormPowerTimeDomain", "FormPowerResults", "FormInstantPower", "FormPowerHarmonics", "FormPowerFFT"}, windows.Select(Function(f) f.GetType.Name))
            Assert.True(windows.All(Function(f) container.Contains(f)))
            For Each window In windows.Skip(1)
                ProgramBehindTheCheck.Invoke(window, "OnGotFocus", EventArgs.Empty)
                Assert.Equal(window.GetHashCode, ProgramBehindTheCheck.GetField(program.Form.OpenFormData, "selectedFormVal"))
            Next
            Assert.Equal("460.00", CType(windows(1).Controls.Find("gridPhasor", True).Single, Object).ActiveSheet.Cells(7, 1).Text)
            ' The results window's grids: V12 and I1 (were empty: the grid's fill stopped at the alarm batch's Precision), beside
            ' their labels (were blank: the layout had none).
            Dim results = Function(name As String) CType(windows(3).Controls.Find(name, True).Single, Object).ActiveSheet
            Assert.Equal({"460.00", "20.02"}, {results("gridVoltage").Cells(3, 2).Text, results("gridCurrent").Cells(3, 2).Text})
            ' The current imbalance in the alert's colour (yellow); the voltage imbalance, under its alert (2 %), white.
            Assert.Equal({Drawing.Color.White.ToArgb, Drawing.Color.Yellow.ToArgb}, {results("gridVoltage").Cells(7, 1).BackColor.ToArgb, results("gridCurrent").Cells(7, 1).BackColor.ToArgb})
            ' Its efficiency and output from the nameplate's 0.936 (were 8668.94 % and 1680.23 hp from a nameplate in percent, which
            ' the schema's item asked for: the EMAX calculation takes a fraction, as the cost analysis's formula does), and the
            ' nameplate beside them shows it without a percent sign.
            Assert.Equal({"96.19", "18.64"}, {results("gridEfficiency").Cells(3, 1).Text, results("gridEfficiency").Cells(4, 1).Text})
            Dim nameplate As Object = CType(windows(3).Controls.Find("PanelNP", True).Single.Controls(0).Controls(0), Object).ActiveSheet
            Assert.Equal({"Efficiency", "0.936"}, {nameplate.Cells(6, 0).Text, nameplate.Cells(6, 1).Text})
            Assert.Equal({"Voltage 1-2", "Tot RMS", "Current 1", "Phase 1"}, {results("gridVoltage").Cells(3, 0).Text, results("gridVoltage").Cells(1, 2).Text, results("gridCurrent").Cells(3, 0).Text, results("gridPower").Cells(3, 0).Text})
            Assert.Equal(4, CInt(program.Scalar("select count(distinct gmt_event) from belmemex_test_event where asset_UUID = @asset and test_type_id in (11, 13, 14, 15)", "@asset", New Guid(uuid))))
            ' The manager's tree: the first closed window (the eccentricity spectrum) opened from its menu's Open Full Size joins
            ' the others in the container, with the board's 20.02 A.
            Dim tree As TreeView = windows(0).Controls.Find("treAvailableTestView", True).Single
            tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.ImageIndex = 0)
            Assert.Empty(MessageBoxAnswerer.Run(Sub() CType(windows(0), Object).ctxtMenuShowFullSize.PerformClick(), Function(caption, text) DialogResult.OK))
            Dim spectrum As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "FormEccenSpectrum")
            Assert.True(container.Contains(spectrum))
            Assert.Equal("20.02", CType(spectrum.Controls.Find("gridTestData", True).Single, Object).ActiveSheet.Cells(2, 1).Text)
            ' Its speed, the demodulation's, shown as a number (the demodulation found it).
            Assert.InRange(Double.Parse(CStr(CType(spectrum.Controls.Find("gridTestData", True).Single, Object).ActiveSheet.Cells(10, 1).Text), Globalization.CultureInfo.InvariantCulture), 1760, 1775)
            For Each form As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot program.Form).ToList
                form.Close()
            Next
        End Using
    End Sub

    ''' <summary>The DC auto test (type 18, Test command testdcauto) on a DC motor's armature, with its default start screens:
    ''' its DC current and DC power tests saved, each on its own second, and shown in the DC power and DC current windows.</summary>
    <Fact>
    Public Sub DCAutoTest_FromTheTestSelection_SavesItsTests()
        Using program As New ProgramBehindTheCheck
            Dim uuid = NewAssetThroughPdl(program.Pdl, "DC Motor 18", ProgramBehindTheCheck.SiteCode, program.Folder, as_type_code:=4)
            program.Exec("insert into ts_probe (UUID, probe_id, asset_org_site, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, rstat_type_code, asset_UUID) values (newid(), 1, @site, 18, 4, 2, 1, @asset)",
                         "@asset", New Guid(uuid), "@site", ProgramBehindTheCheck.SiteCode)
            program.Form.activeSelection.nodeType = "asset"
            program.Emax.loadConfigEmaxXml()
            Dim boxes = RunFromTheTestSelection(program, uuid, "4", "4", "18", "EMAX DC Auto")
            ' Both saved (the DC power, on the DC current's second, was not: 'The following test did not save: DC Power').
            Assert.Empty(boxes)
            Assert.Equal(2, CInt(program.Scalar("select count(distinct gmt_event) from belmemex_test_event where asset_UUID = @asset and test_type_id in (19, 20)", "@asset", New Guid(uuid))))
            ' Its start screens, the armature's (on the induction motor's stator they were the AC power windows, which failed on
            ' the DC power's data): the DC power's time domain with the board's Current 1 and Current 2 (its phase configuration 1,
            ' single phase, gave Current 2 .00 and a differential current of 100 %), and the DC current's spectrum.
            Dim sheet As Object = CType(Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType.Name = "FormDCPowerTimeDomain").Controls.Find("gridRMSData", True).Single, Object).ActiveSheet
            Assert.Equal({"20.00", "20.00", ".00"}, {sheet.Cells(1, 1).Text, sheet.Cells(2, 1).Text, sheet.Cells(4, 1).Text})
            Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) f.GetType.Name = "FormDCCurrentSpectrum")
            For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
                form.Close()
            Next
        End Using
    End Sub

    ''' <summary>The set-up panel's pretest checks asked through its view (IFormTestSelect.RunPretestChecks) for a motor with no
    ''' probe for its rotor evaluation: the panel's own check asks for a probe and fails (the view called itself until the
    ''' stack overflowed).</summary>
    <Fact>
    Public Sub PretestChecks_ThroughThePanelsView_RunThePanelsChecks()
        Using program As New ProgramBehindTheCheck
            Dim uuid = program.NewAsset("Motor 15")
            program.Emax.loadConfigEmaxXml()
            With program.Form.activeSelection
                .asset.asset_UUID = uuid
                .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
                .asset.belmemex_as_type_id = "1"
                .asset.as_type_code = "1"
                .test.belmemex_as_sect_id = "1"
                .test.test_type_id = "14"
                .test.test_name = "Rotor Evaluation"
            End With
            Dim passed As Boolean = True
            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   Dim panel As Object = program.Emax.testSelection()
                                                   Dim host As New Form
                                                   host.Controls.Add(panel.PanelMain)
                                                   panel.forminitialize(program.Form, program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid))
                                                   passed = panel.View.RunPretestChecks()
                                               End Sub, Function(caption, text) DialogResult.OK)
            Assert.False(passed)
            Assert.Equal({"Missing Input Value|Please select a probe from the list."}, boxes)
        End Using
    End Sub

    ''' <summary>
    ''' The asset (of the type) and its section's test picked in the test selection: the test type's Test command
    ''' (Req\emaxComp.xml) run on component "2"'s set-up panel opened on the asset's set-up (pick: what the user chooses on the
    ''' panel first), as the test selection runs it; the message boxes shown (answered OK).
    ''' </summary>
    Private Shared Function RunFromTheTestSelection(program As ProgramBehindTheCheck, uuid As String, asset_type As String, section As String, test_type As String, test_name As String, Optional pick As Action(Of Panel) = Nothing) As List(Of String)
        With program.Form.activeSelection
            .asset.asset_UUID = uuid
            .asset.asset_org_site = ProgramBehindTheCheck.SiteCode
            .asset.belmemex_as_type_id = asset_type
            .asset.as_type_code = asset_type
            .test.belmemex_as_sect_id = section
            .test.test_type_id = test_type
            .test.test_name = test_name
        End With
        Return MessageBoxAnswerer.Run(Sub()
                                          Dim panel As Object = program.Emax.testSelection()
                                          Dim host As New Form
                                          host.Controls.Add(panel.PanelMain)
                                          panel.forminitialize(program.Form, program.Pdl.getTestSetupDatasetByAsset(ProgramBehindTheCheck.SiteCode, uuid))
                                          If pick IsNot Nothing Then pick(panel.PanelMain)
                                          program.Emax.methodInterface(program.Emax.getMethodName("Test", test_type), New Object)
                                      End Sub, Function(caption, text) DialogResult.OK)
    End Function
End Class
