''' <summary>
''' The simplified step voltage test as the simplified program runs it: component "1"'s data capture for a step voltage
''' set-up (ShowDataCapture, the asset's set-up from the data layer with its test location) gives the stackable test form;
''' Test raises the supply over MCERunNet and the P-series tester stand-in and reads the current every 5 s into the grid
''' and onto both charts; Test again stops; closing saves the test; the simplified viewer (component "1"'s data display,
''' as the simplified test history asks) shows its steps.
''' </summary>
Public Class StepVoltageTestFormRunTests

    Private Shared Function Points(chart As Object, group As Integer) As String
        Dim series = CType(chart, C1.Win.C1Chart.C1Chart).ChartGroups(group).ChartData.SeriesList(0)
        Dim xs = CType(series.X.CopyDataOut(GetType(Double)), Double()), ys = CType(series.Y.CopyDataOut(GetType(Double)), Double())
        Return String.Join(" ", xs.Zip(ys, Function(x, y) x.ToString("G4") & "/" & y.ToString("G4")).Where(Function(p) Not p.EndsWith("/-1")))
    End Function

    <Fact>
    Public Sub SimplifiedStepVoltageTest_ShowsItsReadings_SavedAtItsLocation_AndReopened()
        Using program As New MceProgram
            ' A motor's stator (section 1), the step voltage test (type 9) at location 1.
            Dim uuid = program.SelectNewAsset("Motor 5", 1, 9)
            Dim setup As New ZenroLin.Mce.Test.StepVoltageTestSetup(program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid), ZenroLin.BelmemexSectionType.Stator, 1, 1, 0, 0)
            Dim seen As New List(Of String)
            Dim read As New List(Of Double), ran As Double
            Dim boxes = {"lblValMotSect", "cboValStart", "cboValFinal", "cboValIncr", "lblValTime"}
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    Dim window As Form = CType(program.Part.Component.ShowDataCapture(setup), Form)
                    window.Show()
                    Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                    Dim clock = Stopwatch.StartNew()
                    Dim until As DateTime = DateTime.Now.AddSeconds(30)
                    Do While read.Count < 2 AndAlso DateTime.Now < until
                        Application.DoEvents()
                        If sheet.Cells(read.Count + 1, 2).Text <> "" Then read.Add(clock.Elapsed.TotalSeconds)
                        Threading.Thread.Sleep(50)
                    Loop
                    ran = clock.Elapsed.TotalSeconds
                    CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                    seen.AddRange(boxes.Select(Function(name) CType(ProgramFixture.Member(window, name), Control).Text))
                    seen.Add(String.Join(",", Enumerable.Range(1, 2).Select(Function(r) sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text & "|" & sheet.Cells(r, 2).Text)))
                    seen.Add(Points(ProgramFixture.Member(window, "ChartVoltage"), 0))
                    seen.Add(Points(ProgramFixture.Member(window, "ChartTime"), 0))
                    window.Close()
                    ' Reopened in the simplified viewer as the simplified test history asks (by section id): the section the viewer names.
                    Dim args As New ZenroLin.TestDataIdentifierArgs With {.Selection = New ZenroLin.SelectionIdentifier(MceProgram.SiteCode, uuid),
                        .SectionType = ZenroLin.BelmemexSectionType.Stator, .TestType = ZenroLin.BelmemexTestTypes.StepVoltage,
                        .TestDate = CDate(program.Scalar("select gmt_event from belmemex_test_event")), .TechClass = ZenroLin.BelmemexTechClass.MCE}
                    Dim viewer As Form = CType(program.Part.Component.DisplayDataInterface(args), Form)
                    seen.AddRange({"lblValMotSect", "lblValStart", "lblValFinal", "lblValIncr", "lblValTime"}.Select(Function(name) CType(ProgramFixture.Member(viewer, name), Label).Text))
                    seen.Add(Points(ProgramFixture.Member(viewer, "ChartVoltage"), 0))
                    seen.Add(Points(ProgramFixture.Member(viewer, "ChartTime"), 1))
                    viewer.Dispose()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
            ' The window's boxes (500 to 1000 V by 125 V, 60 s a step); two readings at 500 V of the stand-in's winding
            ' (2200 MΩ to ground: 0.2273 µA) in the grid, on the voltage chart at 500 V and on the time chart at 5 and 10 s.
            ' The viewer: the steps saved (one, 500 V, two readings of 5 s), the current at the step and at each reading.
            Assert.Equal({"Stator", "500", "1000", "125", "300", "5|500|0.2273,10|500|0.2273", "500/0.2273", "0/0 5/0.2273 10/0.2273",
                          "Stator", "500", "500", "125", "10", "0.2273/500", "0.2273/0 0.2273/5"}, seen.ToArray)
            ' The readings 5 s apart in real time too (the first 5 s after the supply is up), as the grid and the time chart put
            ' them (not before; later only by a busy machine's delay); the run stopped after the second reports the 10 s it ran.
            Assert.InRange(read(0), 4.5, 9.9)
            Assert.InRange(read(1) - read(0), 4.5, 9.9)
            Assert.Contains("User Stopped|User stopped test at 10 seconds.", shown)
            Assert.InRange(ran, 9.5, 19.9)
            ' Saved at the location picked for the test (test_loc_item_id 1).
            Assert.Equal(1, CInt(program.Scalar("select test_loc_item_id from belmemex_test_event")))
        End Using
    End Sub

End Class
