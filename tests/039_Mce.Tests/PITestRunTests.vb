''' <summary>
''' The polarization index test as a user runs it: the command of component "1" opens the PI test window as a dialog
''' on its own thread, with the voltage the test selection hands it; Test raises the supply over MCERunNet and the
''' P-series tester stand-in and reads the insulation every 5 s into the grid and onto the chart to the end of the
''' run's length; closing the window saves the test through the data layer over the SQL stand-in.
''' </summary>
Public Class PITestRunTests

    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType.GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form)
    End Function

    ''' <summary>Pumps this thread's messages (the message-box answerer's timer) until done() or the time is up.</summary>
    Private Shared Function WaitFor(done As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until done() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    <Fact>
    Public Sub PITest_FromComponent1_ReadsTheInsulationEvery5s_For60s_SavedAndReopened()
        Using program As New MceProgram
            ' A motor's stator (section 1), the PI test (type 2): set-up voltage 71 and duration 89, results DA 24 and
            ' PI 56, the readings (type 50).
            Dim uuid = program.SelectNewAsset("Motor 7", 1, 2)
            ' What the test selection window hands the PI test, from the data layer: the voltages offered (list 15), the
            ' asset's PI voltage (the Add Asset window's global value, 500 V) and the test location picked (item 1).
            program.Part.Component.testSelection.test_setup = program.Pdl.getTestSetupDatasetByAsset(MceProgram.SiteCode, uuid)
            Dim readings As New List(Of String)
            Dim plotted As New List(Of String)
            Dim ratios As New List(Of String)
            Dim viewed As New List(Of String)
            Dim window As New List(Of String)
            Dim shown = MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    program.Part.Component.methodInterface("showpolarizationindextest", Nothing)
                    Dim test As Form = Nothing
                    Assert.True(WaitFor(Function()
                                            test = MessageBoxAnswerer.OpenWindows().FirstOrDefault(Function(f) f.GetType.Name = "PITest")
                                            Return test IsNot Nothing AndAlso test.Visible
                                        End Function, 20), "the PI test window did not open")
                    Dim sheet = CType(Control(test, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    Dim button = CType(Control(test, "ButtonTest"), Button)
                    ' The window runs on its own thread: its buttons are pressed there.
                    test.BeginInvoke(Sub()
                                         CType(Control(test, "cboTestLength"), ComboBox).SelectedIndex = 0
                                         button.PerformClick()
                                     End Sub)
                    Assert.True(WaitFor(Function() CBool(Control(test, "testEnded")), 90), "the test did not end")
                    For Each name In {"lblRawDataPI", "lblAveragedDataPi"}
                        window.Add(CType(Control(test, name), Label).Text)
                    Next
                    For r As Integer = 1 To 2
                        readings.Add(sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text)
                    Next
                    ' The chart's raw and averaged series: their points read (the rest of the run's length empty, -1).
                    Dim series = CType(Control(test, "Chart"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList
                    For Each line As Integer In {0, 1}
                        For i As Integer = 0 To series(line).X.Length - 1
                            If CDbl(series(line).Y(i)) > 0 Then plotted.Add(line & "|" & CDbl(series(line).X(i)) & "|" & CDbl(series(line).Y(i)))
                        Next
                    Next
                    test.BeginInvoke(Sub() test.Close())
                    Assert.True(WaitFor(Function() Not MessageBoxAnswerer.OpenWindows().Contains(test), 15), "the window did not close")
                    ' The saved test picked in the asset's test history, its PI data window opened.
                    Dim history = program.Part.Form.activeSelection.testhistory
                    history.asset_org_site = MceProgram.SiteCode
                    history.asset_UUID = uuid
                    history.belmemex_as_sect_id = "1"
                    history.test_type_id = 2
                    history.gmt_date_time = Global.belmemex.util.General.convertTestDateTime(program.Scalar("select gmt_event from belmemex_test_event"), 2)
                    program.Part.Component.methodInterface("showpolarizationindexdata", Nothing)
                    Dim viewer As Form = program.Part.Form.MdiChildren.SingleOrDefault(Function(f) f.GetType.Name = "PIData")
                    Assert.True(viewer IsNot Nothing AndAlso viewer.Visible, "the PI data viewer did not open")
                    For Each name In {"lblRawDataDA", "lblAveragedDataDA", "lblRawDataPI", "lblAveragedDataPi"}
                        ratios.Add(CType(Control(viewer, name), Label).Text)
                    Next
                    Dim rows = CType(Control(viewer, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    viewed.Add(String.Join(",", Enumerable.Range(0, rows.RowCount).Select(Function(r) rows.Cells(r, 0).Text & "|" & rows.Cells(r, 1).Text)))
                    Dim points = CType(Control(viewer, "Chart"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList(0).Y
                    viewed.Add(String.Join(",", CType(points.CopyDataOut(GetType(Double)), Double())))
                    viewed.Add(CType(Control(viewer, "lblValVoltage"), Label).Text)
                    viewed.Add(CType(Control(viewer, "lblValMotSect"), Label).Text)
                    viewer.Close()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, DialogResult.OK))
            ' 500 V on the stand-in's winding (2200 MΩ to ground), read every 5 s; a 60 s run to its end.
            Assert.Equal({"5|2200.000", "10|2200.000"}, readings.ToArray)
            Assert.Equal((From line In {0, 1} From i In Enumerable.Range(1, 12) Select line & "|" & 5 * i & "|2200").ToArray, plotted.ToArray)
            Assert.Equal({"Test Completed|Test Completed", "Save Test Data|Do you want to save test data?", "Save Completed|Save Completed"}, shown.Take(3).ToArray)
            ' The test event at the location picked, its voltage and its readings.
            Assert.Equal(2, CInt(program.Scalar("select test_type_id from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))))
            Assert.Equal(1, CInt(program.Scalar("select test_loc_item_id from belmemex_test_event where asset_UUID = @asset", "@asset", New Guid(uuid))))
            Assert.Equal(500.0, CDbl(program.Scalar("select data_value from belmemex_test_event_num_data where belmemex_mloc_id = 71")))
            Assert.Equal(1, CInt(program.Scalar("select count(*) from belmemex_sp_raw_data where raw_data is not null")))
            ' Reopened from the test history: its 12 readings in the grid and on the chart, its voltage and section, and its DA
            ' ratio (the 60 s reading over the 30 s one: 1, as saved), raw and averaged.
            Assert.Equal(1.0, CDbl(program.Scalar("select data_value from mevent_num_data where meas_loc_UUID in (select UUID from meas_location where lc_belmemex_mloc_id = 24)")))
            ' Its PI (the 600 s reading over the 60 s one) not tested: none in the window, saved as status 3 (lc_status 1), and
            ' so shown in the history and the viewer (was worked out as completed from the 120th reading it has not: 0).
            Assert.Equal({"", ""}, window.ToArray)
            Assert.Equal({3.0, 1.0}, {CDbl(program.Scalar("select data_value from mevent_num_data where meas_loc_UUID in (select UUID from meas_location where lc_belmemex_mloc_id = 56)")), CDbl(program.Scalar("select lc_status from mevent_num_data where meas_loc_UUID in (select UUID from meas_location where lc_belmemex_mloc_id = 56)"))})
            Assert.Equal({"1.00", "Not Tested"}, program.HistoryValues(uuid, 2))
            Assert.Equal({"1.000", "1.000", "Not Tested", "Not Tested"}, ratios.ToArray)
            Assert.Equal({String.Join(",", Enumerable.Range(1, 12).Select(Function(i) 5 * i & "|2200.000")), String.Join(",", Enumerable.Repeat(2200, 12)), "500", "Stator"}, viewed.ToArray)
        End Using
    End Sub

End Class
