''' <summary>
''' The RIC (rotor influence check) test as a user runs it: the command of component "1" opens the RIC test in the
''' main window with its charts and their legend; each press of Test reads the three phase-to-phase inductances of the
''' rotor position in the selected row over MCERunNet and the P-series tester stand-in, with their imbalance (the first
''' press reads the three phase-to-phase resistances before them), and works out the results of the positions read; closing
''' saves the test through the data layer, and the RIC data window reopens it from the test history.
''' </summary>
Public Class RICTestRunTests

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    Private Shared Function Labels(chart As C1.Win.C1Chart.C1Chart, group As Integer) As String
        Return String.Join(",", chart.ChartGroups(group).ChartData.SeriesList.Cast(Of C1.Win.C1Chart.ChartDataSeries).Select(Function(s) s.Label))
    End Function

    <Fact>
    Public Sub RICTest_FromComponent1_OpensWithItsLegend_ReadsEachRotorPosition_SavedAndReopened()
        Using program As New MceProgram
            ' A motor's stator (section 1), the RIC test (type 4).
            Dim uuid = program.SelectNewAsset("Motor 6", 1, 4)
            ' The set-up the test selection hands on, from the data layer: the test location picked (item 1).
            program.Part.Component.testSelection.test_setup = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim legend As String = ""
            Dim rows As New List(Of String)
            Dim viewed As New List(Of String)
            Dim resistances As New List(Of String)
            Dim toggled As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showrictest", Nothing)
                    Dim test As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "RICTest")
                    Assert.True(test.Visible)
                    Dim chart = CType(Control(test, "ChartLegend"), C1.Win.C1Chart.C1Chart)
                    legend = Labels(chart, 0) & "/" & Labels(chart, 1)
                    Assert.True(CType(Control(test, "ButtonTest"), Button).Enabled)
                    For press As Integer = 1 To 3
                        CType(Control(test, "ButtonTest"), Button).PerformClick()
                    Next
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To 3
                        rows.Add(String.Join("|", Enumerable.Range(0, 5).Select(Function(c) sheet.Cells(r, c).Text)))
                    Next
                    For Each name In {"lblValMotSect", "lblValRes12", "lblValRes13", "lblValRes23", "lblValAverage", "lblValStd", "lblValDevFact"}
                        resistances.Add(CType(Control(test, name), Label).Text)
                    Next
                    test.Close()
                    ' The saved test picked in the asset's test history, its RIC data window opened.
                    Dim history = program.Part.Form.activeSelection.testhistory
                    history.asset_org_site = MceProgram.SiteCode
                    history.asset_UUID = uuid
                    history.belmemex_as_sect_id = "1"
                    history.test_type_id = 4
                    history.gmt_date_time = Global.belmemex.util.General.convertTestDateTime(program.Scalar("select gmt_event from belmemex_test_event"), 4)
                    program.Part.Component.methodInterface("showricdata", Nothing)
                    Dim viewer As Form = program.Part.Form.MdiChildren.Single(Function(f) f.GetType.Name = "RICData")
                    For Each name In {"lblValMotSect", "lblValIncr", "lblValFreq", "lblValAverage", "lblValStd", "lblValDevFact", "lblValRes12", "lblValRes13", "lblValRes23"}
                        viewed.Add(CType(Control(viewer, name), Label).Text)
                    Next
                    ' Each curve with its label, and the legend's label of that curve (the legend beside the charts).
                    Dim curves = CType(Control(viewer, "ChartXY"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList
                    Dim keys = CType(Control(viewer, "ChartLegend"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList
                    For p As Integer = 0 To 2
                        viewed.Add(keys(p).Label & "|" & curves(p).Label & "|" & String.Join(",", curves(p).Y.Cast(Of Object).Select(Function(y) CDbl(y).ToString("F3"))))
                    Next
                    ' The phases' check boxes as opened, then 1-3 unchecked: its curve hidden on both charts, out of the legend.
                    Dim polar = CType(Control(viewer, "ChartPolar"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList
                    Dim boxes = {"chk12", "chk13", "chk23"}.Select(Function(name) CType(Control(viewer, name), CheckBox)).ToArray
                    toggled.Add(String.Join(",", boxes.Select(Function(box) box.Checked)))
                    boxes(1).Checked = False
                    Dim display = Function(series As C1.Win.C1Chart.ChartDataSeries) {"Show", "Hide", "Exclude"}(CInt(series.Display))
                    For p As Integer = 0 To 2
                        toggled.Add(display(curves(p)) & "|" & display(polar(p)) & "|" & display(keys(p)))
                    Next
                    ' Its nameplate: the motor's items by name, with value and unit.
                    Dim plate = CType(Control(viewer, "gridNamePlate"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    viewed.AddRange(Enumerable.Range(0, Math.Min(3, plate.RowCount)).Select(Function(r) plate.Cells(r, 0).Text & "=" & plate.Cells(r, 1).Text))
                    viewer.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
            Assert.Equal("Ind. 1-2,Ind. 1-3,Ind. 2-3/% Imbal.", legend)
            Assert.Equal(New String() {"Save Test Data|Do you want to save test data?", "Save Completed|Save Completed"}, shown.Take(2).ToArray)
            ' Saved at the location picked for the RIC test.
            Assert.Equal(1, CInt(program.Scalar("select test_loc_item_id from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))))
            ' Three presses: the rotor positions 0°, 5° and 10° read (the stand-in's winding: 1-2 17.323 mH, 2-3 18.395, 3-1
            ' 17.420); imbalance of the readings kept to two decimals (17.32, 18.40, 17.42; mean 17.7133):
            ' 0.6867 / 17.7133 = 3.88 %. The next position (15°) waits for its press.
            Assert.Equal({"0.0|17.323|18.395|17.420|3.88", "5.0|17.323|18.395|17.420|3.88", "10.0|17.323|18.395|17.420|3.88", "15.0||||"}, rows.ToArray)
            ' The section tested (was empty); the phase-to-phase resistances read once at the first press (the stand-in's
            ' winding: 1.25 ohm x (1 + 0.004 x (pair - 1)) for the pairs 12, 13, 23: 1.305, 1.310, 1.360 ohm); the results of
            ' the positions read (LIREccenCheck, over the readings as the stand-in gives them: 17.3227, 17.4202, 18.3952 mH at
            ' each position): average inductance of the nine readings 53.1381 / 3 = 17.7127 mH, population deviation
            ' sqrt((0.3900² + 0.2925² + 0.6825²) / 3) = 0.48424, deviation factor 0.48424 / 0.01 (a mean under 50) = 48.424
            ' (were empty: nothing worked them out).
            Assert.Equal({"Stator", "1.305", "1.310", "1.360", "17.713", "0.484", "48.424"}, resistances.ToArray)
            ' Saved as the test's results: deviation factor (type 25) and average inductance (type 7), good (lc_status 0;
            ' were 0).
            Dim saved = Function(id As Integer, column As String) CDbl(program.Scalar("select m." & column & " from mevent_num_data m join meas_location l on l.UUID = m.meas_loc_UUID where l.lc_belmemex_mloc_id = @id", "@id", id))
            Assert.Equal({"48.42|0", "17.71|0"}, {25, 7}.Select(Function(id) saved(id, "data_value").ToString("F2") & "|" & saved(id, "lc_status")).ToArray)
            ' Reopened from the test history by the test's identity: the section tested (was empty: the viewer took the name the
            ' history's selection had, here none), the increment and frequency saved, the average inductance, the deviation of the
            ' nine readings and the deviation factor (two decimals; the average and the factor were 0.00), the resistances
            ' 1-2, 1-3, 2-3 saved (two decimals) and the curves of the phases 1-2, 1-3, 2-3 at the three positions, each under
            ' its own label in the legend, and the motor's nameplate.
            Assert.Equal({"Stator", "5.00", "1200", "17.71", "0.48", "48.42", "1.31", "1.31", "1.36", "Ind. 1-2|Ind. 1-2|17.323,17.323,17.323", "Ind. 1-3|Ind. 1-3|17.420,17.420,17.420", "Ind. 2-3|Ind. 2-3|18.395,18.395,18.395",
                      "Horsepower=50 HP", "Voltage=460 V", "Full Load Amps=60 A"}, viewed.ToArray)
            ' Each phase shown and checked as opened; 1-3 unchecked hides its curve (the axes kept) and takes it off the legend.
            Assert.Equal({"True,True,True", "Show|Show|Show", "Hide|Hide|Exclude", "Show|Show|Show"}, toggled.ToArray)
        End Using
    End Sub

End Class
