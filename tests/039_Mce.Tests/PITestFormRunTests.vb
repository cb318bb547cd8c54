''' <summary>
''' The simplified PI test as the simplified program runs it: component "1"'s data capture for a PI set-up
''' (ShowDataCapture) gives the stackable test form; Test raises the supply over MCERunNet and the P-series tester
''' stand-in and reads the insulation every 5 s into the grid and onto the chart; Test again stops the run; closed, it is
''' saved at the test location picked in its set-up, listed in the test history and reopened from there in the PI viewer.
''' </summary>
Public Class PITestFormRunTests

    <Fact>
    Public Sub SimplifiedPITest_ReadsTheInsulationEvery5s_IntoItsGridAndChart()
        Using program As New MceProgram
            ' A motor's stator (section 1), the PI test (type 2). The set-up the test selection hands on: the voltages
            ' offered (list 15), the asset's PI voltage and the test location picked (item 1).
            Dim uuid = program.SelectNewAsset("Motor 7", 1, 2)
            Dim setupData As New DataSet
            With setupData.Tables.Add("q_belmemex_ts_list_values").Columns
                .Add("ts_list_id") : .Add("ts_list_value")
            End With
            setupData.Tables(0).Rows.Add("15", "500")
            With setupData.Tables.Add("q_belmemex_ts_num_data_by_asset").Columns
                .Add("asset_org_site") : .Add("asset_UUID") : .Add("belmemex_as_sect_id") : .Add("test_type_id") : .Add("ts_nc_id") : .Add("data_value")
            End With
            setupData.Tables(1).Rows.Add(Nothing, Nothing, "1", "2", "15", "500")
            setupData.Tables.Add("q_belmemex_ts_test_locations_by_asset_id").Columns.AddRange({New DataColumn("belmemex_as_sect_id"), New DataColumn("test_type_id"), New DataColumn("test_loc_item_id")})
            setupData.Tables(2).Rows.Add("1", "2", "1")
            Dim setup As New ZenroLin.Mce.Test.PITestSetup(setupData, ZenroLin.BelmemexSectionType.Stator, 1, 1)
            Dim readings As New List(Of String)
            Dim plotted As New List(Of String)
            Dim viewed As New List(Of String)
            Dim section As String = Nothing
            MessageBoxAnswerer.Run(
                Sub()
                    program.Part.Form.Show()
                    Dim window As Form = CType(program.Part.Component.ShowDataCapture(setup), Form)
                    window.Show()
                    section = CType(ProgramFixture.Member(window, "lblValMotSect"), Label).Text
                    Dim sheet = CType(ProgramFixture.Member(window, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    CType(ProgramFixture.Member(window, "cboTestLength"), ComboBox).SelectedIndex = 0
                    CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                    Dim until As DateTime = DateTime.Now.AddSeconds(30)
                    Do While sheet.Cells(2, 1).Text = "" AndAlso DateTime.Now < until
                        Application.DoEvents()
                        Threading.Thread.Sleep(50)
                    Loop
                    CType(ProgramFixture.Member(window, "ButtonTest"), Button).PerformClick()
                    For r As Integer = 1 To 2
                        readings.Add(sheet.Cells(r, 0).Text & "|" & sheet.Cells(r, 1).Text)
                    Next
                    ' The chart's raw and averaged series: their points read (the rest of the run's length empty, -1).
                    Dim series = CType(ProgramFixture.Member(window, "Chart"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList
                    For Each line As Integer In Enumerable.Range(0, series.Count)
                        For i As Integer = 0 To series(line).X.Length - 1
                            If CDbl(series(line).Y(i)) > 0 Then plotted.Add(line & "|" & CDbl(series(line).X(i)) & "|" & CDbl(series(line).Y(i)))
                        Next
                    Next
                    window.Close()
                    ' Reopened from the history as the Analyst GUI's opens it (component "1"'s data display): the readings in its
                    ' grid, the voltage and section, the chart's points.
                    Dim args As New ZenroLin.TestDataIdentifierArgs With {.Selection = New ZenroLin.SelectionIdentifier(MceProgram.SiteCode, uuid),
                        .SectionType = ZenroLin.BelmemexSectionType.Stator, .TestType = ZenroLin.BelmemexTestTypes.PI,
                        .TestDate = CDate(program.Scalar("select gmt_event from belmemex_test_event")), .TechClass = ZenroLin.BelmemexTechClass.MCE}
                    Dim viewer As Form = CType(program.Part.Component.DisplayDataInterface(args), Form)
                    Dim grid = CType(ProgramFixture.Member(viewer, "DataGrid"), FarPoint.Win.Spread.FpSpread).ActiveSheet
                    For r As Integer = 0 To grid.RowCount - 1
                        viewed.Add(grid.Cells(r, 0).Text & "|" & grid.Cells(r, 1).Text)
                    Next
                    For Each name In {"lblValVoltage", "lblValMotSect"}
                        viewed.Add(CType(ProgramFixture.Member(viewer, name), Label).Text)
                    Next
                    viewed.Add(String.Join(",", CType(ProgramFixture.Member(viewer, "Chart"), C1.Win.C1Chart.C1Chart).ChartGroups(0).ChartData.SeriesList(0).Y.Cast(Of Object)))
                    viewer.Dispose()
                End Sub,
                Function(caption, text) If(text.StartsWith("Do you want to save"), DialogResult.Yes, If(text.StartsWith("Do you want to compose"), DialogResult.No, DialogResult.OK)))
            ' The window names the section tested in its Motor Section box (was empty).
            Assert.Equal("Stator", section)
            ' 500 V on the stand-in's winding (2200 MΩ to ground), read at 5 and 10 s, in the grid and on the chart.
            Assert.Equal({"5|2200.000", "10|2200.000"}, readings.ToArray)
            Assert.Equal({"0|5|2200", "0|10|2200", "1|5|2200", "1|10|2200"}, plotted.ToArray)
            ' Saved at location 1 and listed there in the history (was saved at 0, and not listed: its PI and DA ratios were
            ' saved empty, which the history's alarm check could not read).
            Assert.Equal({"Motor Control Center"}, program.HistoryLocations(uuid, 2))
            ' Stopped at 10 s, its DA ratio and PI saved as cancelled (status 1; were saved as completed, NaN).
            Assert.Equal({1.0, 1.0}, {CDbl(program.Scalar("select data_value from mevent_num_data where meas_loc_UUID in (select UUID from meas_location where lc_belmemex_mloc_id = 24)")), CDbl(program.Scalar("select data_value from mevent_num_data where meas_loc_UUID in (select UUID from meas_location where lc_belmemex_mloc_id = 56)"))})
            ' Reopened there with its readings, voltage, section and points (was empty: the viewer filled none of them).
            Assert.Equal({"5|2200.000", "10|2200.000", "500", "Stator", "2200,2200"}, viewed.ToArray)
        End Using
    End Sub

End Class
