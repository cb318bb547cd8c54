''' <summary>The Historian chart of an asset: the asset's readings in the time-series table, read through component ProcessLayer from the series database the settings file names.</summary>
Public Class HistorianTests

    <Fact>
    Public Sub Historian_OfTheSelectedAsset_ChartsItsReadingsOfTheLastMonth_FromTheSettingsFilesSeriesDatabase()
        Using program As New ProgramBehindTheCheck()
            Dim folder = program.NewFolder("Line 1")
            Dim motor = program.NewAsset("Fan motor", folder)
            ' Three power-test readings of the motor's total power (KPI "Total power" of the program's settings), one a day.
            Dim now = DateTime.UtcNow
            For Each reading In {(now.AddDays(-3), 10.0), (now.AddDays(-2), 12.5), (now.AddDays(-1), 14.0)}
                program.Exec("insert into time_series_data (gmt_event, asset_UUID, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, data_value) values (@at, @asset, 69, 1, 13, @value)",
                             "@at", reading.Item1.ToString("yyyy-MM-dd HH:00:00"), "@asset", motor, "@value", reading.Item2)
            Next
            ' The installed settings file (Req\mcegold.dbc) with its series database (tsd_connect_string) at this test's database.
            Dim settings = Global.belmemex.util.General.getEncodedXMLFileWithUnknownEncoding(Path.Combine(ProgramBehindTheCheck.ProgramFolder, "Req", "mcegold.dbc"))
            Dim series_db = settings.Tables("tsd_connect_string").Rows(0)
            series_db("server") = "127.0.0.1," & CType(ProgramBehindTheCheck.GetField(program, "_server"), SqlServerStandIn.StandInFixture).Port
            series_db("database") = ProgramBehindTheCheck.DatabaseName
            Dim ui_folder = Path.Combine(Path.GetTempPath, "historian-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(Path.Combine(ui_folder, "Req"))
            Global.belmemex.util.General.WriteUnicodeEncodedXmlFile(settings.GetXml, Path.Combine(ui_folder, "Req", "mcegold.dbc"))
            Try
                ' The data layer's time zone, as the program sets it after the login (ReloadPreferences).
                program.Form.SetPdoTimeInfo()
                Dim shown = MessageBoxAnswerer.Run(
                    Sub()
                        ' The user clicks the motor in the site navigator's list (it becomes the historian's selection),
                        ' then Historian in the main window's Assets menu.
                        Dim navigator = program.OpenNavigatorAtSite()
                        ProgramBehindTheCheck.ClickFolder(navigator, "Line 1")
                        ClickListRow(navigator, "Fan motor")
                        program.Form.ConstructUIMenus()
                        Dim assets_menu = program.Form.Menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Assets")
                        ProgramBehindTheCheck.SetField(program.Form, "_uiAssemblyLocation", ui_folder)
                        assets_menu.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "Historian").PerformClick()
                        Application.DoEvents()
                    End Sub, Function(caption, text) DialogResult.OK)

                Assert.Empty(shown)
                Dim historian = ProgramBehindTheCheck.OpenForm("FormHistorian")
                Assert.Equal("Fan motor", CType(ProgramBehindTheCheck.Member(historian, "lblAssetSegmentInfo"), Label).Text)
                Dim values = CType(ProgramBehindTheCheck.Member(historian, "_yData"), Double()).Where(Function(v) Not Double.IsNaN(v))
                ' One-hour ticks of the last month from the first reading on, the hours without a reading empty.
                Assert.Equal({10.0, 12.5, 14.0}, values)
            Finally
                ProgramBehindTheCheck.SetField(program.Form, "_uiAssemblyLocation", ProgramBehindTheCheck.ProgramFolder)
                Directory.Delete(ui_folder, True)
            End Try
        End Using
    End Sub

    ''' <summary>Left-clicks an asset's row in the site navigator's list (the row becomes the list's selection).</summary>
    Friend Shared Sub ClickListRow(navigator As Form, asset_name As String)
        Dim spread As Control = CType(ProgramBehindTheCheck.Member(navigator, "fpsSegmentsAndAssets"), Control)
        Dim sheet = spread.GetType.GetProperty("ActiveSheet").GetValue(spread)
        For row = 0 To sheet.RowCount - 1
            For column = 0 To sheet.ColumnCount - 1
                If sheet.Cells(row, column).Text <> asset_name Then Continue For
                Dim cell = CType(ProgramBehindTheCheck.Invoke(spread, "CellRect", row, column), Drawing.Rectangle)
                ProgramBehindTheCheck.RaiseOn(spread, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 2, cell.Y + 2, 0))
                ProgramBehindTheCheck.RaiseOn(spread, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, cell.X + 2, cell.Y + 2, 0))
                Application.DoEvents()
                Return
            Next
        Next
        Throw New InvalidOperationException("No row of the list shows " & asset_name)
    End Sub

    ''' <summary>
    ''' The trend plot of an EAC's readings (its package as the site navigator opens FormTrendPlotChart with it): readings
    ''' at 10:59 and 11:00, the minutes around them filled; each minute is one point of the chart (11:00 was also added
    ''' as a filler, a second point after the reading).
    ''' </summary>
    <Fact>
    Public Sub TrendPlot_ReadingsAtTheTurnOfAnHour_EachMinuteIsOnePoint()
        Using program As New ProgramBehindTheCheck()
            Dim chart = TrendPlotOf(program, {"10:59", "11:00"})
            Try
                ' The time of each point, as the cursor shows it: 10:00 to 12:01, each minute once.
                Dim minutes = CType(ProgramBehindTheCheck.Member(chart, "dateList"), Dictionary(Of Integer, String)).Values.ToList()
                Assert.Equal(122, minutes.Count)
                Assert.Equal(minutes.Distinct(), minutes)
                ' The two readings, side by side.
                Dim series = ProgramBehindTheCheck.Member(chart, "C1Chart2").ChartGroups.Group0.ChartData.SeriesList(0)
                Dim values = CType(series.Y, IEnumerable).Cast(Of Object)().Select(Function(y) CDbl(y)).ToList()
                Assert.Equal({5.5, 6.5}, values.Skip(values.IndexOf(5.5)).Take(2))
            Finally
                chart.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' A double-click on the trend plot's first or last reading (10:00 or 10:09 of ten; the minutes after the last filled to
    ''' the next hour) asks the navigator for the tests around the cursor: the window of points stays within the chart's
    ''' minutes, at its start and at its end.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(9)>
    Public Sub TrendPlot_DoubleClickOnTheFirstOrLastReading_AsksForTheTestsAroundIt(point As Integer)
        Using program As New ProgramBehindTheCheck()
            Dim chart = TrendPlotOf(program, Enumerable.Range(0, 10).Select(Function(m) "10:0" & m).ToArray())
            Try
                Dim shown = MessageBoxAnswerer.Run(
                    Sub()
                        chart.Show()
                        Application.DoEvents()
                        DoubleClickPoint(chart, point)
                    End Sub, Function(caption, text) DialogResult.OK)
                Assert.Empty(shown)
            Finally
                chart.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>The trend plot of an EAC's readings of KW_PhaseTotal_69 at the given minutes of 12/14 (values 5.5, 6.5, ...), as the site navigator opens FormTrendPlotChart with their package.</summary>
    Private Shared Function TrendPlotOf(program As ProgramBehindTheCheck, minutes As String()) As Form
        Dim rows = String.Join("", minutes.Select(Function(t, i) "<Table><gmt_event>2026-12-14T" & t & ":00</gmt_event><lc_status>0</lc_status><data_value>" & (5 + i) & ".5</data_value></Table>"))
        Dim data = Convert.ToBase64String(Text.Encoding.Unicode.GetBytes("<NewDataSet>" & rows & "</NewDataSet>"))
        Dim package = "{""showMeventNumData"":{""dataArea"":{""meventNumData"":{""package"":[{""belmemex_mloc_type_id"":""69"",""belmemex_ml_name"":""KW_PhaseTotal_69"",""data"":""" & data & """}]}}}}"
        Dim window_type = CObj(program.AssetManager).GetType.Assembly.GetType("AssetManager.FormTrendPlotChart", True)
        Return Activator.CreateInstance(window_type, package, ProgramBehindTheCheck.GetField(program.AssetManager, "_refs"))
    End Function

    ''' <summary>The user clicks the chart at a point (its index: the minute's place) to put the cursor on it, then double-clicks there.</summary>
    Private Shared Sub DoubleClickPoint(chart As Form, point As Integer)
        Dim plot = CType(ProgramBehindTheCheck.Member(chart, "C1Chart2"), Control)
        Dim group = CObj(plot).ChartGroups.Group0
        Dim x As Integer, y As Integer
        group.DataCoordToCoord(CDbl(point), CDbl(group.ChartData.SeriesList(0).Y(point)), x, y)
        ProgramBehindTheCheck.RaiseOn(plot, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        ProgramBehindTheCheck.RaiseOn(plot, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, x, y, 0))
        Application.DoEvents()
    End Sub

End Class
