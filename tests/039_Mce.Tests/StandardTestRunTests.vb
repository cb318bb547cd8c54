''' <summary>
''' The standard tests run as a user runs them: the command of component "1" opens the test window on the
''' selected asset (in the main window, as its child), Test runs the sequence over MCERunNet and the P-series
''' tester stand-in (out/PSeriesTester) and the readings show in the grid.
''' </summary>
Public Class StandardTestRunTests

    ''' <summary>Pumps the window's messages until done() or the time is up.</summary>
    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return done()
    End Function

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    ''' <summary>A control's place in its window's client area.</summary>
    Private Shared Function InWindow(c As Control) As Drawing.Rectangle
        Dim place As Drawing.Rectangle = c.Bounds
        Dim p As Control = c.Parent
        Do Until TypeOf p Is Form
            place.Offset(p.Location)
            p = p.Parent
        Loop
        Return place
    End Function

    <Fact>
    Public Sub ACStandardTest_FromComponent1_RunsOnTheTester_AndShowsItsReadings()
        Using program As New MceProgram
            Dim uuid = program.SelectNewAsset("Motor 1", 1, 5)
            Dim grid As New Dictionary(Of Integer, String)
            Dim colours As Drawing.Color() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    ' Perform RTG ticked in the test selection's set-up.
                    program.Part.Component.testSelection.FormInitialize(program.Part.Form, CType(program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid), DataSet))
                    CType(ProgramFixture.Member(program.Part.Component.testSelection, "cboxPerformRTG"), CheckBox).Checked = True
                    ' The motor's resistance imbalance alert set below its reading (2.642 %) through Assets > Warning Settings.
                    SetWarningLimit(program.Part.Form, "ResistanceImbalance", "TextBoxAlertAbove1", "2")
                    program.Part.Component.methodInterface("showacstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    Assert.True(test.Visible)
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 150), "the test did not end")
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To sheet.RowCount - 1
                        grid(r) = sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text & "|" & sheet.Cells(r, 2).Text
                    Next
                    colours = {sheet.Rows(8).BackColor, sheet.Rows(12).BackColor}
                    ' The grid in sight with its header and every reading's row, Save and the log beside it.
                    Dim readings = InWindow(CType(Control(test, "DataGrid"), Control))
                    Dim rows = sheet.ColumnHeader.Rows(0).Height + Enumerable.Range(0, sheet.RowCount).Where(Function(r) sheet.Rows(r).Visible).Sum(Function(r) sheet.Rows(r).Height)
                    Assert.True(test.ClientRectangle.Contains(readings) AndAlso readings.Height >= rows, "the readings are out of sight: " & readings.ToString)
                    For Each name In {"btnSave", "TestText"}
                        Dim place = InWindow(CType(Control(test, name), Control))
                        Assert.True(test.ClientRectangle.Contains(place) AndAlso Not place.IntersectsWith(readings), name & " is out of sight: " & place.ToString)
                    Next
                    ' Closed without saving.
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))

            Assert.Equal({"Alert Alarm|Alert Alarm Settings have been Updated", "Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?"}, shown.Take(2))
            ' The winding on the stand-in: 24.5 nF to ground (shown as the code labels it), 1.25 Ω a phase
            ' plus the leads the tester reads with it (1.305, 1.360, 1.310 Ω), 18.4 mH a phase.
            Assert.Equal("Cap. Ph 1 to Gnd|24.500|pF", grid(4))
            Assert.Equal("Res. Ph 1 to 2|1.305|ohms", grid(5))
            Assert.Equal("Res. Ph 2 to 3|1.360|ohms", grid(6))
            Assert.Equal("Res. Ph 3 to 1|1.310|ohms", grid(7))
            ' Imbalance: the largest deviation from the mean (1.325): 0.035 / 1.325 = 2.642 %.
            Assert.Equal("Res. Imbalance|2.642|%", grid(8))
            ' In the alert's colour (yellow), under its alarm (5 %, red); the inductance imbalance, with no limit, stays white.
            Assert.Equal({Drawing.Color.Yellow.ToArgb, Drawing.Color.White.ToArgb}, colours.Select(Function(c) c.ToArgb))
            Assert.Equal("Ind. Ph 1 to 2|17.323|mH", grid(9))
            Assert.Equal("Ind. Ph 2 to 3|18.395|mH", grid(10))
            Assert.Equal("Ind. Ph 3 to 1|17.420|mH", grid(11))
            ' Mean 17.7127; largest deviation 0.6825: 3.853 %, kept to two decimals by the test: 3.85.
            Assert.Equal("Ind. Imbalance|3.850|%", grid(12))
            Assert.Equal("Lead Res. Ph 1|PASSED|", grid(13))
            Assert.Equal("Lead Res. Gnd|PASSED|", grid(16))
            ' The resistance to ground after its 60 s charge, in its row (the window stayed at "Charging circuit" before).
            Assert.Equal("Res. Ph 1 to Gnd|2200.000|Mohm", grid(17))
        End Using
    End Sub

    <Fact>
    Public Sub ACStandardTest_SavedWithTheSaveButton_IsInTheDatabase()
        Using program As New MceProgram
            Dim uuid = program.SelectNewAsset("Motor 3", 1, 5)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showacstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 50), "the test did not end")
                    CType(Control(test, "btnSave"), Button).PerformClick()
                    WaitFor(Function() False, 1)
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))

            Assert.Contains("Save Completed|Save Completed!", shown)
            ' The test event of the asset's AC standard test, its set-up values and its results on the asset's locations.
            Assert.Equal(5, CInt(program.Scalar("select test_type_id from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))))
            Assert.Equal(500.0, CDbl(program.Scalar("select data_value from belmemex_test_event_num_data where belmemex_mloc_id = 71")))
            Assert.Equal(13, CInt(program.Scalar("select count(*) from mevent_num_data")))
            Dim result As Func(Of Integer, Double) = Function(mloc) CDbl(program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = @mloc", "@mloc", mloc))
            ' Resistances 1-2, 1-3 (the grid's 3 to 1), 2-3 and the imbalance, as the grid shows them.
            Assert.Equal(1.305, result(29), 3)
            Assert.Equal(1.31, result(117), 3)
            Assert.Equal(1.36, result(118), 3)
            Assert.Equal(2.642, result(4), 3)
        End Using
    End Sub

    <Fact>
    Public Sub ACStandardTest_Saved_ReopensFromTheTestHistory_WithItsValues()
        Using program As New MceProgram
            Dim uuid = program.SelectNewAsset("Motor 4", 1, 5)
            MainWindow.GrantRights(program.Part.Form, Global.belmemex.util.agentRightsEnum.CreateStandardData)
            Dim temperature As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showacstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 50), "the test did not end")
                    CType(Control(test, "btnSave"), Button).PerformClick()
                    WaitFor(Function() False, 1)
                    test.Close()
                    ' The saved test picked in the asset's test history (its column's tag: the test time).
                    Dim history = program.Part.Form.activeSelection.testhistory
                    history.asset_org_site = MceProgram.SiteCode
                    history.asset_UUID = uuid
                    history.belmemex_as_sect_id = "1"
                    history.test_type_id = 5
                    history.gmt_date_time = Global.belmemex.util.General.convertTestDateTime(program.Scalar("select gmt_event from belmemex_test_event"), 5)
                    ' Its standard data window, read and closed.
                    Dim timer As New Timer With {.Interval = 200}
                    AddHandler timer.Tick,
                        Sub()
                            For Each f As Form In MessageBoxAnswerer.OpenWindows()
                                If f.GetType.Name <> "StandardTestData" Then Continue For
                                temperature = CType(f.GetType.GetField("_textTemp", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), TextBox).Text
                                f.Close()
                            Next
                        End Sub
                    timer.Start()
                    ' As the test history window asks for it (its own hash code with the command).
                    program.Part.Component.methodInterface("showacstandarddata", program.Part.Form.GetHashCode)
                    timer.Dispose()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))

            Assert.DoesNotContain(shown, Function(box) box.StartsWith("Error!"))
            ' The motor temperature the test was saved with (set-up value 39).
            Assert.Equal(CDbl(program.Scalar("select data_value from belmemex_test_event_num_data where belmemex_mloc_id = 39")).ToString, temperature)
        End Using
    End Sub

    <Fact>
    Public Sub DCStandardTest_FromComponent1_RunsOnTheTester_ShowsItsReadings_AndSaves()
        Using program As New MceProgram
            ' A DC motor's armature (section 4), the DC standard test (type 7).
            Dim uuid = program.SelectNewAsset("DC Motor 1", 4, 7, 4)
            Dim grid As New Dictionary(Of Integer, String)
            Dim colour As Drawing.Color
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    ' The armature's Res12 alarm set below its reading (1.305 ohms) through Assets > Warning Settings.
                    SetWarningLimit(program.Part.Form, "Res12", "TextBoxAlarmAbove5", "1")
                    program.Part.Component.methodInterface("showdcstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 50), "the test did not end")
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To sheet.RowCount - 1
                        grid(r) = sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text & "|" & sheet.Cells(r, 2).Text
                    Next
                    colour = sheet.Rows(4).BackColor
                    CType(Control(test, "btnSave"), Button).PerformClick()
                    WaitFor(Function() False, 1)
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))
            Assert.Equal("Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?", shown(1))
            ' Saved with the Save button: the test event and its readings, the resistance A1 to A2 on its location (29 of the armature).
            Assert.Contains("Save Completed|Save Completed!", shown)
            Assert.Equal(7, CInt(program.Scalar("select test_type_id from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))))
            Assert.Equal(1.305, CDbl(program.Scalar("select n.data_value from mevent_num_data n inner join meas_location l on n.meas_loc_UUID = l.UUID where l.lc_belmemex_mloc_id = 4029")), 3)
            ' The armature's two leads and ground, one winding: leads, capacitance, resistance and inductance of A1 to A2.
            Assert.Equal("Lead Res. A2|PASSED|", grid(1))
            Assert.Equal("Lead Res. Gnd|PASSED|", grid(2))
            Assert.Equal("Cap. A1 to Gnd|24.500|pF", grid(3))
            Assert.Equal("Res. A1 to A2|1.305|ohms", grid(4))
            ' In the alarm's red: the armature's limits are kept under its own location (4029), not the stator's (29).
            Assert.Equal(Drawing.Color.Red.ToArgb, colour.ToArgb)
            Assert.Equal("Ind. A1 to A2|17.323|mH", grid(5))
        End Using
    End Sub

    <Fact>
    Public Sub ACStandardTest_OnAnMSeriesTester_DischargesBetweenReadings_AndRunsToItsEnd()
        Using program As New MceProgram
            ' What the licence check gives an M-series tester (isMSeries); MCERunNet set up on it, as at the program's start.
            ProgramFixture.SetField(program.Part.Form, "_isMSeries", True)
            program.Part.Form.getComponentRef("MCERunNet").methodinterface("setup", Nothing)
            program.SelectNewAsset("Motor 5", 1, 5)
            Dim log As New List(Of String)
            Dim ended As Boolean
            MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showacstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    ended = WaitFor(Function() CType(Control(test, "btnSave"), Button).Visible, 60)
                    log.AddRange(CType(Control(test, "TestText"), ListBox).Items.Cast(Of String))
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))
            ' The shipped settings (Req\mcecfg.xml): a 2 s magnetic discharge after each resistance reading.
            Assert.True(ended, "the test did not end: " & String.Join(" / ", log))
            Assert.Equal(2, log.Where(Function(line) line = "Magnetic Field Discharge - 2 Seconds").Count)
        End Using
    End Sub

    <Fact>
    Public Sub SimplifiedDCStandardTest_RunsOnTheTester_AndShowsItsReadings()
        Using program As New MceProgram
            ' A DC motor's armature (section 4), the DC standard test (type 7): component "1"'s data capture for the asset's
            ' set-up, as the simplified test selection hands it on.
            Dim uuid = program.SelectNewAsset("DC Motor 3", 4, 7, 4)
            Dim setupData As DataSet = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim setup As New ZenroLin.Mce.Test.DCStandardTestSetup(setupData, ZenroLin.BelmemexSectionType.Armature, 4, 1)
            Dim readings As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    SetWarningLimit(program.Part.Form, "Res12", "TextBoxAlarmAbove5", "1")
                    Dim window As Form = CType(program.Part.Component.ShowDataCapture(setup), Form)
                    window.Show()
                    CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(ProgramFixture.Member(window, "btnSave"), Button).Visible, 50), "the test did not end")
                    Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    readings.AddRange(Enumerable.Range(0, sheet.RowCount).Select(Function(r) sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text & "|" & sheet.Cells(r, 2).Text & If(sheet.Rows(r).BackColor.ToArgb = Drawing.Color.Red.ToArgb, " Red", "")))
                    CObj(window).CloseFormStackable()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))
            Assert.Equal("Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?", shown(1))
            ' The armature's rows as the classic DC test shows them (were unlabelled, 22 rows, lead A1 "Not Tested" and the
            ' resistance to ground's row empty): leads, capacitance A1 to ground, resistance and inductance A1 to A2, the
            ' resistance in the red of its alarm (set to 1 through Warning Settings), leads again, resistance to ground.
            Assert.Equal({"Lead Res. A1|PASSED|", "Lead Res. A2|PASSED|", "Lead Res. Gnd|PASSED|", "Cap. A1 to Gnd|24.500|pF", "Res. A1 to A2|1.305|ohms Red",
                          "Ind. A1 to A2|17.323|mH", "Lead Res. A1|PASSED|", "Lead Res. A2|PASSED|", "Lead Res. Gnd|PASSED|", "Res. A1 to Gnd|Not Tested|Mohm"}, readings.ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub SimplifiedACStandardTest_IsSavedAtItsTestLocation_AndListedInTheHistory()
        Using program As New MceProgram
            ' A motor's stator (section 1), the AC standard test (type 5) at the test location picked (item 1): component "1"'s
            ' data capture for the asset's set-up, as the simplified test selection hands it on; closed, it is saved.
            Dim uuid = program.SelectNewAsset("Motor 3", 1, 5)
            Dim setup As New ZenroLin.Mce.Test.ACStandardTestSetup(program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid), ZenroLin.BelmemexSectionType.Stator, 1, 1)
            Dim rows As New List(Of String)
            MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    ' Perform RTG ticked in the test selection's set-up (the user's preference; the resistance to ground is skipped without it).
                    program.Part.Component.testSelection.FormInitialize(program.Part.Form, CType(setup.TestSetupDS, DataSet))
                    CType(ProgramFixture.Member(program.Part.Component.testSelection, "cboxPerformRTG"), CheckBox).Checked = True
                    ' The motor's resistance imbalance alert set below its reading (2.642 %) through Assets > Warning Settings.
                    SetWarningLimit(program.Part.Form, "ResistanceImbalance", "TextBoxAlertAbove1", "2")
                    Dim window As Form = CType(program.Part.Component.ShowDataCapture(setup), Form)
                    window.Show()
                    CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(ProgramFixture.Member(window, "btnSave"), Button).Visible, 150), "the test did not end")
                    Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    rows.AddRange(Enumerable.Range(4, 14).Select(Function(r) sheet.Cells(r, 1).Text & " " & {"White", "Yellow", "Black"}.FirstOrDefault(Function(c) Drawing.Color.FromName(c).ToArgb = sheet.Rows(r).BackColor.ToArgb)))
                    CObj(window).CloseFormStackable()
                    ' Reopened from the history as the Analyst GUI's opens it (component "1"'s data display): its standard data
                    ' window, the temperature it was saved with.
                    MainWindow.GrantRights(program.Part.Form, Global.belmemex.util.agentRightsEnum.CreateStandardData)
                    Dim timer As New Timer With {.Interval = 200}
                    AddHandler timer.Tick, Sub()
                                               For Each f In MessageBoxAnswerer.OpenWindows().Where(Function(d) d.GetType.Name = "StandardTestData").ToArray
                                                   rows.Add(f.Controls(1).Text)
                                                   f.Close()
                                               Next
                                           End Sub
                    timer.Start()
                    program.Part.Component.DisplayDataInterface(New ZenroLin.TestDataIdentifierArgs With {.Selection = New ZenroLin.SelectionIdentifier(MceProgram.SiteCode, uuid),
                        .SectionType = ZenroLin.BelmemexSectionType.Stator, .TestType = ZenroLin.BelmemexTestTypes.ACStandard,
                        .TestDate = CDate(program.Scalar("select gmt_event from belmemex_test_event")), .TechClass = ZenroLin.BelmemexTechClass.MCE})
                    timer.Dispose()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
            ' The readings on white, as the classic window shows them; the imbalances worked out (2.642 %, in the alert's
            ' yellow, and 3.850 %), where they showed "Over Range" and the other readings black on black.
            ' The resistance to ground after its 60 s charge (the window stayed at "Charging circuit" before: its timer ran no reading).
            Assert.Equal({"24.500 White", "1.305 White", "1.360 White", "1.310 White", "2.642 Yellow", "17.323 White", "18.395 White", "17.420 White", "3.850 White",
                          "PASSED White", "PASSED White", "PASSED White", "PASSED White", "2200.000 White", "40"}, rows)
            ' Saved at location 1 (was 0, "Not Selected") and listed there in the history with its values: the imbalance
            ' in its alert is saved as read (was saved as a questionable reading: 0, shown "Exception").
            Assert.Equal({"Motor Control Center"}, program.HistoryLocations(uuid, 5))
            Assert.Equal({"24.50", "1.31", "1.31", "1.36", "17.32", "17.42", "18.40", "17.71", "2.64", "3.85"}, program.HistoryValues(uuid, 5).Skip(2).Take(10))
        End Using
    End Sub

    <Fact>
    Public Sub SimplifiedACStandardTest_StopsAtTheLowLimitSetInItsSimpleTestSetup()
        Using program As New MceProgram
            ' A motor added with its type's global set-up, in the Analyst GUI: MCE Test, AC Standard, its Simple Test Setup.
            Dim uuid = program.SelectNewAsset("Motor 8", 1, 5)
            Dim item As String = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    ProgramFixture.Invoke(program.Part.Form, "StartAnalystGUI")
                    ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {.AssetOrgSite = MceProgram.SiteCode, .AssetUUID = uuid})
                    Dim container = program.Part.Form.SimpleContainer.GetContainerForm()
                    ProgramFixture.Invoke(container.Controls.Find("btnMceTest", True).Single, "OnClick", EventArgs.Empty)
                    container.Controls.Find("buttonPanel", True).Single.Controls.OfType(Of Button).Single(Function(b) b.Text = "AC Standard").PerformClick()
                    Dim setup = container.Controls.Find("testSetupPanel", True).Single.Controls.OfType(Of Form).First(Function(f) f.Visible)
                    CType(setup.Controls.Find("simpleTestSetup", True).Single, Button).PerformClick()
                    ' Start, Perform RTG ticked, Test: the run with the limit saved.
                    CType(setup.Controls.Find("cboxPerformRTG", True).Single, CheckBox).Checked = True
                    CType(setup.Controls.Find("btnStart", True).Single, Button).PerformClick()
                    Dim window = MessageBoxAnswerer.OpenWindows().Single(Function(f) f.GetType.Name = "StandardTestForm")
                    CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(ProgramFixture.Member(window, "btnSave"), Button).Visible, 150), "the test did not end")
                    CObj(window).CloseFormStackable()
                End Sub,
                Function(caption, text) If(text.StartsWith("Use these test settings") OrElse text.StartsWith("Do you want to"), DialogResult.No, DialogResult.OK),
                Sub(dialog)
                    ' In the Simple Test Setup dialog the user ticks the low-limit shut-off, types 5000 (MOhm, above the tester's
                    ' 2200 to ground) and saves.
                    If dialog.GetType.Name <> "SimpleTestSetupDisplay" Then Return
                    Dim control = dialog.Controls.Find("simpleLowLimitShutoff1", True).Single
                    Dim box = CType(control.Controls.Find("checkBox1", True).Single, CheckBox), limit = control.Controls.Find("tboxPointValue", True).Single
                    item = control.Controls.Find("lblPoint", True).Single.Text & "|" & limit.Text & "|" & box.Checked
                    box.Checked = True
                    limit.Text = "5000"
                    CType(dialog.Controls.Find("btnSave", True).Single, Button).PerformClick()
                    dialog.Close()
                End Sub)
            ' The item with its name, the motor's 1.5 and off (was the check box alone: no row; ticked, "Missing Info").
            Assert.Equal("Low Limit Shut-Off|1.5|False", item)
            ' Saved as the standard test reads it: its flag (11) on, its limit (14) 5000.
            Assert.Equal({"1", "5000"}, {11, 14}.Select(Function(id) CDbl(program.Scalar("select data_value from ts_asset_num_data where asset_UUID = @asset and ts_id in (select ts_id from ref_belmemex_ts_setup where test_type_id = 5 and ts_nc_id = @id)", "@asset", New Guid(uuid), "@id", id)).ToString).ToArray)
            ' The run stops at its resistance to ground with the low-limit error.
            Assert.Equal({"Test Settings|Use these test settings for all MCE tests?", "Saved|Test setup has been saved!",
                          "Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?",
                          "Low Limit Reached|The Resistance to Ground (RTG) test has stopped due to excessive leakage current.",
                          "Save Test Data|Do you want to save test data?"}, shown.ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub SimplifiedACStandardTest_OfAPIChargeTime_StoppedInItsPI_SavesItsDAAndPIAsCancelled()
        Using program As New MceProgram
            ' The AC standard test on a motor whose resistance to ground charges for 300 s (set-up 17, as entered): its
            ' resistance to ground is a PI run; component "1"'s data capture for the data layer's set-up.
            Dim uuid = program.SelectNewAsset("Motor 6", 1, 5)
            program.Exec("update ts_asset_num_data set data_value = 300 where asset_UUID = @asset and ts_id in (select ts_id from ref_belmemex_ts_setup where test_type_id = 5 and ts_nc_id = 17)", "@asset", New Guid(uuid))
            Dim setup As New ZenroLin.Mce.Test.ACStandardTestSetup(program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid), ZenroLin.BelmemexSectionType.Stator, 1, 1)
            Dim rows As String() = Nothing
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    Dim window As Form = CType(program.Part.Component.ShowDataCapture(setup), Form)
                    window.Show()
                    CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                    ' The PI's first reading (5 s), then Stop, then Save.
                    Dim readings = window.GetType.GetField("_TestsCompleted", BindingFlags.NonPublic Or BindingFlags.Static)
                    Assert.True(WaitFor(Function() CInt(readings.GetValue(Nothing)) >= 1, 60), "the PI did not start")
                    CType(ProgramFixture.Member(window, "ButtonStop"), Button).PerformClick()
                    Assert.True(WaitFor(Function() CType(ProgramFixture.Member(window, "btnSave"), Button).Visible, 30), "the test did not end")
                    Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    rows = {0, 17}.Select(Function(r) sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text).ToArray
                    CType(ProgramFixture.Member(window, "btnSave"), Button).PerformClick()
                    CObj(window).CloseFormStackable()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK))
            Assert.Equal("User Stopped|User stopped test at 5 seconds", shown(1))
            ' Stopped before the resistance to ground's reading (the PI's 60th, at 300 s): its row untested, the first lead's
            ' row left as checked (the stop wrote "Not Tested" over it: the run took row 0 for its row).
            Assert.Equal({"Lead Res. Ph 1|PASSED", "Res. Ph 1 to Gnd|Not Tested"}, rows)
            ' Its DA ratio (type 24) and PI (56) not reached: saved as cancelled (status 1, lc_status 1) and so listed in the
            ' history (were saved as completed, NaN).
            Assert.Equal({"1|1", "1|1"}, {24, 56}.Select(Function(mloc) String.Join("|", {"data_value", "lc_status"}.Select(Function(column) CStr(program.Scalar("select " & column & " from mevent_num_data where meas_loc_UUID in (select UUID from meas_location where lc_belmemex_mloc_id = " & mloc & ")"))))).ToArray)
            Assert.Equal({"User Cancelled", "User Cancelled"}, program.HistoryValues(uuid, 2))
        End Using
    End Sub

    <Fact>
    Public Sub StandardTest_WithTheTesterOff_TellsTheUser_AndShowsNoReading()
        Using program As New MceProgram
            program.SelectNewAsset("Motor 2", 1, 5)
            Dim grid As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showacstandardtest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "StandardTest")
                    program.StopTester()
                    CType(Control(test, "ButtonTest"), Button).PerformClick()
                    WaitFor(Function() False, 3)
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To sheet.RowCount - 1
                        grid.Add(sheet.Cells(r, 1).Text)
                    Next
                    Assert.False(CType(Control(test, "btnSave"), Button).Visible)
                    test.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.No, DialogResult.OK))
            ' The tester does not answer its power-on: the test ends with the tester component's status,
            ' every reading left as none taken and nothing to save.
            Assert.Equal(New String() {"Start Test|You are about to apply 500 volts to the circuit. Do you wish to continue?",
                                       "Test Cancelled|Cancelled by application"}, shown.ToArray)
            Assert.All(grid, Sub(reading) Assert.Equal("none taken", reading))
        End Using
    End Sub

End Class
