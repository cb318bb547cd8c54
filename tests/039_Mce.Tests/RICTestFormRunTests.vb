''' <summary>
''' The simplified RIC test as the simplified program runs it: component "1"'s data capture for a RIC set-up
''' (ShowDataCapture) gives the stackable test form; the first press of Test powers the P-series tester stand-in on
''' (through MCERunNet) and reads the three phase-to-phase resistances, each press the inductances of one rotor
''' position; closing saves the test, the resistances among its results, through the data layer over the SQL stand-in;
''' a double-click on the test in the Analyst GUI's Test History opens it in the simplified viewer (component "1"'s data
''' display of the test), which shows its curves under a caption naming the test and the motor.
''' </summary>
Public Class RICTestFormRunTests

    <Fact>
    Public Sub SimplifiedRICTest_ReadsTheResistancesAndEachRotorPosition_AndSavesThem()
        Using program As New MceProgram
            ' A motor's stator (section 1), the RIC test (type 4). The set-up the test selection hands on: the test location.
            Dim uuid = program.SelectNewAsset("Motor 6", 1, 4)
            Dim setupData As New DataSet
            With setupData.Tables.Add("q_belmemex_ts_num_data_by_asset").Columns
                .Add("asset_org_site") : .Add("asset_UUID") : .Add("belmemex_as_sect_id") : .Add("test_type_id") : .Add("ts_nc_id") : .Add("data_value")
            End With
            With setupData.Tables.Add("q_belmemex_ts_test_locations_by_asset_id").Columns
                .Add("belmemex_as_sect_id") : .Add("test_type_id") : .Add("test_loc_item_id")
            End With
            setupData.Tables(1).Rows.Add("1", "4", "1")
            Dim setup As New ZenroLin.Mce.Test.RICTestSetup(setupData, ZenroLin.BelmemexSectionType.Stator, 1, 1)
            Dim seen As New List(Of String)
            Dim viewed As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    Dim window As Form = CType(program.Part.Component.ShowDataCapture(setup), Form)
                    window.Show()
                    For press As Integer = 1 To 3
                        CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                    Next
                    For Each name In {"lblValMotSect", "lblValRes12", "lblValRes13", "lblValRes23", "lblValAverage", "lblValStd", "lblValDevFact"}
                        seen.Add(CType(ProgramFixture.Member(window, name), Label).Text)
                    Next
                    Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To 3
                        seen.Add(String.Join("|", Enumerable.Range(0, 5).Select(Function(c) sheet.Cells(r, c).Text)))
                    Next
                    ' The points of the positions read: the inductance chart's 1-2, 1-3, 2-3 (its first three series), the imbalance chart's.
                    For Each curve In {"ChartInductance|0", "ChartInductance|1", "ChartInductance|2", "ChartImbalance|0"}.Select(Function(c) c.Split("|"c))
                        Dim series = CType(ProgramFixture.Member(window, curve(0)), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList(CInt(curve(1)))
                        seen.Add(series.Label & "|" & String.Join(",", series.Y.Cast(Of Object).Select(Function(y) CDbl(y).ToString("F3"))))
                    Next
                    window.Close()
                    ' Reopened as the user reopens it: the Analyst GUI's Test History of the motor, MCE, its Stator's RIC tab, a
                    ' double-click on the test's column. The viewer shows the resistances saved and each curve with its chart
                    ' label and the legend's label of that curve.
                    ProgramFixture.Invoke(program.Part.Form, "StartAnalystGUI")
                    ZenroLin.Events.AssetSelectionEvents.RaiseAssetSelectedEvent(Me, New ZenroLin.AssetManager.Asset With {.AssetOrgSite = MceProgram.SiteCode, .AssetUUID = uuid})
                    Dim container = program.Part.Form.SimpleContainer.GetContainerForm()
                    ProgramFixture.ReopenFromAnalystTestHistory(container, "btnMCE", "RIC")
                    Dim viewer As Form = MessageBoxAnswerer.OpenWindows().Single(Function(f) f.GetType.Name = "RICDataForm")
                    viewed.Add(viewer.Text)
                    Dim curves = CType(ProgramFixture.Member(viewer, "ChartXY"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList
                    Dim keys = CType(ProgramFixture.Member(viewer, "ChartLegend"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList
                    For Each name In {"lblValMotSect", "lblValAverage", "lblValStd", "lblValDevFact", "lblValRes12", "lblValRes13", "lblValRes23"}
                        viewed.Add(CType(ProgramFixture.Member(viewer, name), Label).Text)
                    Next
                    For p As Integer = 0 To 2
                        viewed.Add(keys(p).Label & "|" & curves(p).Label & "|" & String.Join(",", curves(p).Y.Cast(Of Object).Select(Function(y) CDbl(y).ToString("F3"))))
                    Next
                    ' The phases' check boxes as opened, then 1-3 unchecked: its curve hidden on both charts, out of the legend.
                    Dim polar = CType(ProgramFixture.Member(viewer, "ChartPolar"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList
                    Dim boxes = {"chk12", "chk13", "chk23"}.Select(Function(name) CType(ProgramFixture.Member(viewer, name), CheckBox)).ToArray
                    viewed.Add(String.Join(",", boxes.Select(Function(box) box.Checked)))
                    boxes(1).Checked = False
                    Dim display = Function(series As C1.Win.C1Chart.ChartDataSeries) {"Show", "Hide", "Exclude"}(CInt(series.Display))
                    For p As Integer = 0 To 2
                        viewed.Add(display(curves(p)) & "|" & display(polar(p)) & "|" & display(keys(p)))
                    Next
                    viewer.Dispose()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
            ' The section tested (was empty); the stand-in's winding: 1.25 ohm x (1 + 0.004 x (pair - 1)) for the pairs 12, 13, 23;
            ' the results of the three positions as in RICTestRunTests (average 17.713, deviation 0.484, factor 48.424; were
            ' empty); the inductances of the positions 0°, 5° and 10° and their imbalance, each in its row, 1-2 under
            ' "Ind. 1-2", 2-3 under "Ind. 2-3" and 1-3 under "Ind. 3-1" (1-3 and 2-3 were swapped); 15° waits for its press;
            ' each position's points on the charts (were none).
            Assert.Equal({"Stator", "1.305", "1.310", "1.360", "17.713", "0.484", "48.424",
                          "0.0|17.323|18.395|17.420|3.88", "5.0|17.323|18.395|17.420|3.88", "10.0|17.323|18.395|17.420|3.88", "15.0||||",
                          "Ind. 1-2|17.323,17.323,17.323", "Ind. 1-3|17.420,17.420,17.420", "Ind. 2-3|18.395,18.395,18.395", "% Imbal.|3.877,3.877,3.877"}, seen.ToArray)
            Assert.Equal({"Save Test Data|Do you want to save test data?", "Save Completed|Save Completed"}, shown.Take(2).ToArray)
            ' The resistances, the deviation factor (type 25) and the average inductance (type 7) saved as the test's results
            ' (the last two were 0).
            Dim saved = {29, 117, 118, 25, 7}.Select(Function(id) CDbl(program.Scalar("select m.data_value from mevent_num_data m join meas_location l on l.UUID = m.meas_loc_UUID where l.lc_belmemex_mloc_id = @id", "@id", id)).ToString("F3")).ToArray
            Assert.Equal({"1.305", "1.310", "1.360", "48.424", "17.713"}, saved)
            ' Saved at the location picked (item 1; was 0) and listed there in the history.
            Assert.Equal({"Motor Control Center"}, program.HistoryLocations(uuid, 4))
            ' The viewer: the section tested (was empty), the average, deviation and deviation factor and the resistances saved
            ' (two decimals) and the curves of the phases 1-2, 1-3, 2-3 at the three positions, each under its own label in the
            ' legend; each phase checked as opened, 1-3 unchecked hides its curve and takes it off the legend.
            Assert.Equal({"Stator", "17.71", "0.48", "48.42", "1.31", "1.31", "1.36", "Ind. 1-2|Ind. 1-2|17.323,17.323,17.323", "Ind. 1-3|Ind. 1-3|17.420,17.420,17.420", "Ind. 2-3|Ind. 2-3|18.395,18.395,18.395",
                          "True,True,True", "Show|Show|Show", "Hide|Hide|Exclude", "Show|Show|Show"}, viewed.Skip(1).ToArray)
            ' Its caption names the test and the motor double-clicked, and the test's time (was "Data History |  ( - <date>)").
            Assert.Equal("Data History | RIC (Motor 6 - " & Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(program.Scalar("select gmt_event from belmemex_test_event")) & ")", viewed(0))
        End Using
    End Sub

End Class
