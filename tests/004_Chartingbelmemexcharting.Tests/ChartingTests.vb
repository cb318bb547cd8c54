Imports ZenroLin.belmemex.emax

''' <summary>
''' The "Charting" component, loaded from the registry file in install/UI/ as the main program loads it and called
''' late-bound as its callers (019, 039, 005) call it, drawing on a C1Chart the test owns as the callers' forms do.
''' </summary>
Public Class ChartingTests
    Implements IDisposable

    Private ReadOnly _program As ProgramComponents
    Private ReadOnly _charting As Object
    Private ReadOnly _chart As C1Chart
    Private ReadOnly _folder As String

    Public Sub New()
        _program = New ProgramComponents("Charting")
        _charting = _program.getComponentRef("Charting")
        Assert.NotNull(_charting)
        _chart = NewChart()
        _folder = Path.Combine(Path.GetTempPath, "charting-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(_folder)
        _program.SaveLocation = _folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _chart.Dispose()
        Directory.Delete(_folder, True)
    End Sub

    Private Shared Function NewChart() As C1Chart
        Return New C1Chart With {.Size = New Size(600, 400)}
    End Function

    Private Shared Function Values(array As ChartDataArray) As Double()
        Return CType(array.CopyDataOut(GetType(Double)), Double())
    End Function

    ''' <summary>The colour drawn at a data point of a group, in the chart's picture.</summary>
    Private Shared Function ColorAt(chart As C1Chart, image As Bitmap, group As Integer, x As Double, y As Double) As Color
        Dim px, py As Integer
        chart.ChartGroups(group).DataCoordToCoord(x, y, px, py)
        Return image.GetPixel(px, py)
    End Function

#Region "Spectrum"

    ''' <summary>
    ''' The rotor-evaluation current spectrum (019 RotorEvaluationGraphs): I1..I3 interleaved per bin, bins
    ''' SampFreq / SampNum apart, the alarm, alert and blue lines at -36, -45 and -54 dB from the first bin
    ''' to half the sample rate, the Y axis topped at 0.
    ''' </summary>
    <Fact>
    Public Sub CurrentSpectrumDrawsThePhasesAndTheAlarmLines()
        Dim data As Double() = {-60, -61, -62, -20, -21, -22, -50, -51, -52, -70, -71, -72}
        Assert.True(_charting.GraphCurrentSpectrum(_chart, CByte(0), 8L, 80.0F, data, 0.0, 0.0))

        Dim series = _chart.ChartGroups(0).ChartData.SeriesList
        Assert.Equal({0.0, 10, 20, 30}, Values(series(0).X))
        Assert.Equal({-60.0, -20, -50, -70}, Values(series(0).Y))
        Assert.Equal({-61.0, -21, -51, -71}, Values(series(1).Y))
        Assert.Equal({-62.0, -22, -52, -72}, Values(series(2).Y))
        Assert.Equal({"I1", "I2", "I3"}, {series(0).Label, series(1).Label, series(2).Label})
        Assert.Equal(SeriesDisplayEnum.Show, series(0).Display)
        Assert.Equal(SeriesDisplayEnum.Hide, series(1).Display)
        Assert.Equal(SeriesDisplayEnum.Hide, series(2).Display)

        Dim lines = {(3, -36.0, Color.Red, "AlarmLine"), (4, -45.0, Color.Yellow, "AlertLine"), (5, -54.0, Color.Blue, "BlueLine")}
        For Each line In lines
            Assert.Equal({10.0, 40}, Values(series(line.Item1).X))
            Assert.Equal({line.Item2, line.Item2}, Values(series(line.Item1).Y))
            Assert.Equal(line.Item3.ToArgb, series(line.Item1).LineStyle.Color.ToArgb)
            Assert.Equal(line.Item4, series(line.Item1).Label)
            Assert.False(series(line.Item1).LegendEntry)
        Next

        With _chart.ChartArea
            Assert.Equal(0.0, .AxisX.Min)
            Assert.Equal(40.0, .AxisX.Max)
            Assert.Equal(-72.0, .AxisY.Min)
            Assert.Equal(0.0, .AxisY.Max)
            Assert.Equal("Frequency (Hz)", .AxisX.Text)
            Assert.Equal("Amplitude (dB)", .AxisY.Text)
        End With

        Using image = CType(_chart.GetImage, Bitmap)
            Assert.Equal(Color.Red.ToArgb, ColorAt(_chart, image, 0, 25, -36).ToArgb)
        End Using
    End Sub

#End Region

#Region "Step voltage"

    ''' <summary>
    ''' The step-voltage test's raw data as 039 MCEGraphing builds it: row 0 the currents, row 1 the current
    ''' over time, column 0 a zero origin.
    ''' </summary>
    Private Shared Function StepVoltageRawData() As Single(,)
        Dim currents As Single() = {0.5, 1.5, 3, 6}
        Dim raw(1, currents.Length) As Single
        For i = 1 To currents.Length
            raw(0, i) = currents(i - 1)
            raw(1, i) = currents(i - 1) / 2
        Next
        Return raw
    End Function

    ''' <summary>
    ''' 039's voltage view: the current at each step voltage (starting volt + n × step) in the primary group,
    ''' the chart inverted so the current runs up the page, the time axis hidden and the X axis ticked per step.
    ''' </summary>
    <Fact>
    Public Sub StepVoltagePlotsCurrentAgainstTheStepVoltages()
        _charting.InitializeChart(_chart)
        _charting.AddGroups(_chart, CByte(0), 1, 0)
        Dim labels() As String = {"StepVoltage", "0", "Voltage"}
        Assert.True(_charting.GraphStepVoltage(_chart, CByte(0), StepVoltageRawData, 4L, 4L, 500L, 1000L, 500L, 1, "Section", labels))

        Dim current = _chart.ChartGroups(0).ChartData.SeriesList(0)
        Assert.Equal({0.5, 1.5, 3, 6}, Values(current.X))
        Assert.Equal({1000.0, 1500, 2000, 2500}, Values(current.Y))
        Assert.Equal(Color.Red.ToArgb, current.LineStyle.Color.ToArgb)
        Assert.Equal(SeriesDisplayEnum.Show, current.Display)
        Dim time = _chart.ChartGroups(1).ChartData.SeriesList(0)
        Assert.Equal({0.25, 0.75, 1.5, 3}, Values(time.X))
        Assert.Equal({0.0, 5, 10, 15}, Values(time.Y))
        Assert.Equal(SeriesDisplayEnum.Hide, time.Display)

        With _chart.ChartArea
            Assert.True(.Inverted)
            Assert.Equal(0.5, .AxisX.Min)
            Assert.Equal(6.0, .AxisX.Max)
            Assert.Equal(1000.0, .AxisY.Min)
            Assert.Equal(2500.0, .AxisY.Max)
            Assert.False(.AxisY2.Visible)
            Assert.Equal(500.0, .AxisX.UnitMajor)
            Assert.Equal("Current (µA)", .AxisX.Text)
            Assert.Equal("Voltage (v)", .AxisY.Text)
        End With
    End Sub

    ''' <summary>The time view of the same plot shows the current over time on the second axis and hides the voltage axis.</summary>
    <Fact>
    Public Sub StepVoltageTimeViewShowsTheTimeSeriesOnTheSecondAxis()
        _charting.InitializeChart(_chart)
        _charting.AddGroups(_chart, CByte(0), 1, 0)
        Dim labels() As String = {"StepVoltage", "0", "Time"}
        Assert.True(_charting.GraphStepVoltage(_chart, CByte(0), StepVoltageRawData, 4L, 4L, 500L, 1000L, 500L, 1, "Section", labels))

        Assert.Equal(SeriesDisplayEnum.Hide, _chart.ChartGroups(0).ChartData.SeriesList(0).Display)
        Assert.Equal(SeriesDisplayEnum.Show, _chart.ChartGroups(1).ChartData.SeriesList(0).Display)
        With _chart.ChartArea
            Assert.False(.AxisY.Visible)
            Assert.True(.AxisY2.Visible)
            Assert.Equal(CompassEnum.East, .AxisY2.Compass)
            Assert.Equal(0.25, .AxisX.Min)
            Assert.Equal(3.0, .AxisX.Max)
            Assert.Equal(0.0, .AxisY2.Min)
            Assert.Equal(15.0, .AxisY2.Max)
            Assert.Equal("Time (Seconds)", .AxisY2.Text)
        End With
    End Sub

#End Region

#Region "Live plots"

    ''' <summary>
    ''' The bar-to-bar test's live plot (039 BarToBarTestMSeries): bars numbered from 1 start blank (the hole
    ''' value) with the X axis reaching the last bar, each reading fills its bar and rescales the Y axis to the
    ''' readings, and a bar beyond the planned count is added after the last one.
    ''' </summary>
    <Fact>
    Public Sub BarToBarPlotFillsBarsAsReadingsArriveAndGrowsPastThePlannedCount()
        Assert.True(_charting.GraphBarToBar_InitTest(_chart, CByte(0)))
        Assert.True(_charting.GraphBarToBar_BeginTest(_chart, CByte(0), 4, 0.0F))
        Dim bars = _chart.ChartGroups(0).ChartData.SeriesList(0)
        Assert.Equal({1.0, 2, 3, 4}, Values(bars.X))
        Assert.Equal(4.0, _chart.ChartArea.AxisX.Max)
        Assert.Equal({0.0, -1, -1, -1}, Values(bars.Y))

        _charting.GraphBarToBar_AddTestPoint(_chart, CByte(0), 0, 2.0)
        Assert.Equal(2.0, _chart.ChartArea.AxisY.Max, 6)
        Assert.Equal(0.0, _chart.ChartArea.AxisY.Min)
        For Each reading In {(1, 2.2), (2, 2.1), (3, 2.4)}
            _charting.GraphBarToBar_AddTestPoint(_chart, CByte(0), reading.Item1, reading.Item2)
        Next
        _charting.GraphBarToBar_IncreaseSeriesSizeBy(_chart, CByte(0), 1)
        Assert.Equal(-1.0, Values(bars.Y)(4))
        _charting.GraphBarToBar_AddTestPoint(_chart, CByte(0), 4, 2.3)

        Assert.Equal({1.0, 2, 3, 4, 5}, Values(bars.X))
        Assert.Equal({2.0, 2.2, 2.1, 2.4, 2.3}, Values(bars.Y))
        Assert.Equal(2.42, _chart.ChartArea.AxisY.Max, 5)
        Assert.Equal("Bar Number", _chart.ChartArea.AxisX.Text)
    End Sub

#End Region

#Region "Power"

    ''' <summary>
    ''' The power harmonics view (019 PowerGraphs): three values per harmonic order, one bar series per phase and
    ''' their total, the X range widened half an order beyond orders 0 and 24, titled with the power unit.
    ''' </summary>
    <Fact>
    Public Sub PowerHarmonicsBarsEachPhaseAndTheirTotal()
        Dim data = Enumerable.Range(0, 75).Select(Function(i) CDbl(i Mod 3 + 1) * (i \ 3)).ToArray
        Assert.True(_charting.GraphPowerHarmonics(_chart, CByte(0), data))

        Dim series = _chart.ChartGroups(0).ChartData.SeriesList
        Assert.Equal({"Phase 1", "Phase 2", "Phase 3", "Total"}, Enumerable.Range(0, 4).Select(Function(i) series(i).Label))
        Dim order = 7
        Assert.Equal(CDbl(order), Values(series(0).X)(order))
        Assert.Equal({7.0, 14, 21, 42}, Enumerable.Range(0, 4).Select(Function(i) Values(series(i).Y)(order)))
        Assert.Equal(-0.5, _chart.ChartGroups(0).ChartData.MinX)
        Assert.Equal(24.5, _chart.ChartGroups(0).ChartData.MaxX)
        Assert.Equal(Chart2DTypeEnum.Bar, _chart.ChartGroups(0).ChartType)
        Assert.Equal("Power (kW)", _chart.Header.Text)
    End Sub

    ''' <summary>
    ''' 019 PowerGraphs' phasor plot of ordinary three-phase readings: each set of vectors is scaled by its own largest
    ''' magnitude, so the line voltages (above the phase voltages) stay within the 0..1 radius as the others do.
    ''' </summary>
    <Fact>
    Public Sub PhasorScalesTheLineVoltagesByTheirOwnLargest()
        ' V1, I1, V2, I2, V3, I3 as magnitude and angle, then V1-2, V2-3, V1-3.
        Dim data As Double() = {277, 0, 10, -30, 276, -120, 10, -150, 278, 120, 10, 90, 480, 30, 478, -90, 482, 150}
        Assert.True(_charting.GraphPhasor(_chart, CByte(0), New Double() {}, data, 0L, 0.0F, 1, 0))

        Dim series = _chart.ChartGroups(0).ChartData.SeriesList
        For Each vector In {6, 7, 8}
            Assert.Equal(478 / 482 * 0.75, Values(series(vector).Y)(1), 4)
        Next
        Assert.Equal(480 / 482, Values(series(6).Y)(2), 4)
    End Sub

#End Region

#Region "Six-channel start-up"

    ''' <summary>An all-channel start-up capture: RMS slots 0 V1, 1 I1, 2 V2, 3 I2, 4 V3, 5 I3, four points each.</summary>
    Private Shared Function SixChannelCapture() As ActiveTestData
        Dim atd As New ActiveTestData
        With atd.inrush
            .SampFreq = 1000
            .SampFreqFactor = 10
            .UserSelectedData_Offset = 0.5
            For slot = 0 To 5
                Dim scale As Single = If(slot Mod 2 = 0, 100, 1)
                .SixChannelRmsData(slot) = New Single() {(slot + 1) * scale, (slot + 2) * scale, (slot + 3) * scale, (slot + 1) * scale}
            Next
        End With
        Return atd
    End Function

    ''' <summary>
    ''' 019 InRushGraphs.SixChannelInRush's RMS chart: the RMS currents in group 0 and voltages in group 1,
    ''' tagged as the form's helper finds them, over SampFreqFactor / SampFreq from the selected offset; then
    ''' the caller's cursor series on the index after the three currents.
    ''' </summary>
    <Fact>
    Public Sub SixChannelRmsPlotsCurrentsAndVoltagesOverTime()
        Dim atd = SixChannelCapture()
        Assert.True(_charting.GraphStartUpSixChannelRMS(_chart, atd, 1))

        Dim currents = _chart.ChartGroups(0).ChartData.SeriesList
        Dim voltages = _chart.ChartGroups(1).ChartData.SeriesList
        ' The three currents, then each current's peak (the six-channel window's cursor and grid take them by label).
        Assert.Equal(6, currents.Count)
        Assert.Equal(3, voltages.Count)
        For phase = 0 To 2
            Assert.Equal("ABSOLUTE_PEAKS-current-peak-" & (phase + 1), currents(phase + 3).Label)
            Assert.Equal(CType(atd.inrush.SixChannelRmsData(phase * 2 + 1), Single()).Max, CSng(Values(currents(phase + 3).Y).Single))
            Assert.Equal({0.5, 0.51, 0.52, 0.53}, Values(currents(phase).X).Select(Function(v) Math.Round(v, 4)).ToArray)
            Assert.Equal(CType(atd.inrush.SixChannelRmsData(phase * 2 + 1), Single()).Select(Function(v) CDbl(v)).ToArray, Values(currents(phase).Y))
            Assert.Equal(CType(atd.inrush.SixChannelRmsData(phase * 2), Single()).Select(Function(v) CDbl(v)).ToArray, Values(voltages(phase).Y))
            Assert.Equal("data-I" & (phase + 1), currents(phase).Tag)
            Assert.Equal("data-V" & (phase + 1), voltages(phase).Tag)
            Assert.Equal("I" & (phase + 1), currents(phase).Label)
            Assert.Equal("V" & (phase + 1), voltages(phase).Label)
        Next

        With _chart.ChartArea
            Assert.Equal(0.5, .AxisX.Min, 4)
            Assert.Equal(0.53, .AxisX.Max, 4)
            Assert.Equal(0.0, .AxisY.Min)
            Assert.Equal(8.8, .AxisY.Max, 4)
            Assert.Equal(0.0, .AxisY2.Min)
            Assert.Equal(770.0, .AxisY2.Max, 3)
            Assert.Equal("Time (Seconds)", .AxisX.Text)
            Assert.Equal("Current (A)", .AxisY.Text)
            Assert.Equal("Voltage (V)", .AxisY2.Text)
        End With

        currents.AddNewSeries()
        _charting.InitializeCursors(_chart, CByte(0), True, False, CByte(0), currents.Count - 1, -1)
        Assert.Equal(7, currents.Count)
    End Sub

#End Region

#Region "Saving a chart"

    ''' <summary>
    ''' Runs the action on a UI thread that answers the save dialog with file_name (or cancels it when
    ''' file_name is Nothing) and every message box with OK; gives the message boxes shown.
    ''' </summary>
    Private Shared Function WithSaveDialog(file_name As String, action As Action) As List(Of String)
        Return MessageBoxAnswerer.Run(
            Sub()
                ' The dialog fills its file list from a worker thread through the UI thread: it is answered
                ' once it has been open a second, when that list is in.
                Dim ticks As New Dictionary(Of Form, Integer)
                Dim timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick,
                    Sub()
                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray
                            If f.GetType.Name <> "DialogForm" OrElse Not f.Visible Then Continue For
                            Dim dialog = TryCast(f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), FileDialog)
                            If dialog Is Nothing Then Continue For
                            Dim seen As Integer = 0
                            ticks.TryGetValue(f, seen)
                            ticks(f) = seen + 1
                            If seen <> 10 Then Continue For
                            Dim fields = GetType(FileDialog)
                            If file_name Is Nothing Then
                                CType(fields.GetField("cancelButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button).PerformClick()
                            Else
                                CType(fields.GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), ComboBox).Text = file_name
                                CType(fields.GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button).PerformClick()
                            End If
                        Next
                    End Sub
                timer.Start()
                Try
                    action()
                Finally
                    timer.Dispose()
                End Try
            End Sub,
            Function(caption, text) DialogResult.OK)
    End Function

    ''' <summary>
    ''' saveChartToFileDialog as the spectrum and in-rush forms call it with two charts: the first saved under
    ''' the name chosen in the dialog, the second beside it with the add-on, both as the chosen format; the main
    ''' window is told the folder and the user is told it is saved.
    ''' </summary>
    <Fact>
    Public Sub SavingTwoChartsWritesBothImagesWhereTheUserChose()
        Dim data As Double() = {-60, -61, -62, -20, -21, -22, -50, -51, -52, -70, -71, -72}
        _charting.GraphCurrentSpectrum(_chart, CByte(0), 8L, 80.0F, data, 0.0, 0.0)
        Using second = NewChart()
            Dim target = Path.Combine(_folder, "spectrum.jpg")
            Dim result As Boolean
            Dim shown = WithSaveDialog(target, Sub() result = _charting.saveChartToFileDialog(_chart, "Motor 1", second, "_legend"))

            Assert.True(result)
            Assert.Equal({"Save Results|File saved successfully."}, shown)
            Assert.Equal({target}, _program.SavedPaths)
            For Each file_name In {target, Path.Combine(_folder, "spectrum_legend.jpg")}
                Using picture = Image.FromFile(file_name)
                    Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, picture.RawFormat.Guid)
                    Assert.Equal(New Size(600, 400), picture.Size)
                End Using
            Next
        End Using
    End Sub

    ''' <summary>A cancelled dialog saves nothing, tells nobody and returns False.</summary>
    <Fact>
    Public Sub CancellingTheSaveDialogSavesNothing()
        Dim result As Boolean = True
        Dim shown = WithSaveDialog(Nothing, Sub() result = _charting.saveChartToFileDialog(_chart, "Motor 1"))

        Assert.False(result)
        Assert.Empty(shown)
        Assert.Empty(_program.SavedPaths)
        Assert.Empty(Directory.GetFiles(_folder))
    End Sub

    ''' <summary>A chart image that can't be written where the user chose is reported as not saved, and nothing says it was.</summary>
    <Fact>
    Public Sub AnImageThatCannotBeWrittenIsReportedAsNotSaved()
        Dim result As Boolean = True
        Dim shown = WithSaveDialog("/proc/spectrum.bmp", Sub() result = _charting.saveChartToFileDialog(_chart, "Motor 1"))

        Assert.False(result)
        Assert.Equal({"Save Results|File could not be saved."}, shown)
    End Sub

    ''' <summary>A second image whose name is taken gets the next free _1, _2 suffix instead of replacing it.</summary>
    <Fact>
    Public Sub TheSecondImageTakesTheNextFreeName()
        File.WriteAllText(Path.Combine(_folder, "run_secondImage.bmp"), "")
        File.WriteAllText(Path.Combine(_folder, "run_secondImage_1.bmp"), "")
        Using second = NewChart()
            WithSaveDialog(Path.Combine(_folder, "run.bmp"), Sub() _charting.saveChartToFileDialog(_chart, "run", second, "", False))
        End Using

        Assert.Equal(0, New FileInfo(Path.Combine(_folder, "run_secondImage.bmp")).Length)
        Using picture = Image.FromFile(Path.Combine(_folder, "run_secondImage_2.bmp"))
            Assert.Equal(Imaging.ImageFormat.Bmp.Guid, picture.RawFormat.Guid)
        End Using
    End Sub

    ''' <summary>chartToImage reports a failed save with False instead of throwing, and writes the format asked for.</summary>
    <Fact>
    Public Sub ChartToImageWritesTheAskedFormatAndReportsFailure()
        Dim gif = Path.Combine(_folder, "chart.gif")
        Assert.True(_charting.chartToImage(_chart, gif, 2))
        Using picture = Image.FromFile(gif)
            Assert.Equal(Imaging.ImageFormat.Gif.Guid, picture.RawFormat.Guid)
        End Using

        Assert.False(_charting.chartToImage(_chart, Path.Combine(_folder, "missing", "chart.bmp"), 0))
    End Sub

    ''' <summary>
    ''' The dialog's file name: a "name - M/d/yyyy h:m:s AM" title becomes "name - yyyyMMddThhmmssAM"; any other
    ''' title only loses the characters a file name can't hold.
    ''' </summary>
    <Fact>
    Public Sub ChartNamesBecomeFileNames()
        Assert.Equal("Motor 1 - 20260304T010203PM", _charting.chartNameFormatter("Motor 1 - 3/4/2026 1:2:3 PM"))
        Assert.Equal("Motor 1 10.30 on 3_4", _charting.chartNameFormatter("Motor 1 10:30 on 3/4"))
        Assert.Equal("Motor - broken.", _charting.chartNameFormatter("Motor - broken:"))
    End Sub

#End Region

#Region "Zoom"

    ''' <summary>
    ''' ChartZoom as the forms' scale boxes call it: each level halves the visible span around the current
    ''' centre and shows the slider; SliderScroll moves the window across the data without changing its width.
    ''' </summary>
    <Fact>
    Public Sub ZoomHalvesTheSpanAndTheSliderMovesTheWindow()
        _charting.InitializeChart(_chart)
        _charting.AddGroups(_chart, CByte(0), 1, 0)
        Dim xs = Enumerable.Range(0, 101).Select(Function(i) CDbl(i)).ToArray
        With _chart.ChartGroups(0).ChartData.SeriesList(0)
            .X.CopyDataIn(xs)
            .Y.CopyDataIn(xs)
        End With
        _chart.ChartArea.AxisX.Min = 0
        _chart.ChartArea.AxisX.Max = 100
        Using slider As New HScrollBar
            _charting.ChartZoom(_chart.ChartArea.AxisX, _chart.ChartGroups(0), 2, slider)
            Assert.Equal(37.5, _chart.ChartArea.AxisX.Min)
            Assert.Equal(62.5, _chart.ChartArea.AxisX.Max)
            Assert.True(slider.Visible)

            slider.Value = 0
            _charting.SliderScroll(_chart.ChartArea.AxisX, _chart.ChartGroups(0), slider)
            Assert.Equal(0.0, _chart.ChartArea.AxisX.Min, 6)
            Assert.Equal(25.0, _chart.ChartArea.AxisX.Max, 6)

            _charting.ChartZoom(_chart.ChartArea.AxisX, _chart.ChartGroups(0), 0, slider)
            Assert.Equal(0.0, _chart.ChartArea.AxisX.Min, 6)
            Assert.Equal(100.0, _chart.ChartArea.AxisX.Max, 6)
            Assert.False(slider.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' The slider position ChartZoom gives stands for the zoomed window: scrolled to it, first or after another scroll
    ''' has set the slider's steps, the window is the one the zoom showed.
    ''' </summary>
    <Fact>
    Public Sub ScrollingToTheZoomsSliderPositionShowsTheZoomedWindow()
        _charting.InitializeChart(_chart)
        _charting.AddGroups(_chart, CByte(0), 1, 0)
        Dim xs = Enumerable.Range(0, 101).Select(Function(i) CDbl(i)).ToArray
        With _chart.ChartGroups(0).ChartData.SeriesList(0)
            .X.CopyDataIn(xs)
            .Y.CopyDataIn(xs)
        End With
        _chart.ChartArea.AxisX.Min = 0
        _chart.ChartArea.AxisX.Max = 100
        Using slider As New HScrollBar
            _charting.ChartZoom(_chart.ChartArea.AxisX, _chart.ChartGroups(0), 2, slider)
            Dim zoomed = slider.Value

            _charting.SliderScroll(_chart.ChartArea.AxisX, _chart.ChartGroups(0), slider)
            Assert.Equal(37.5, _chart.ChartArea.AxisX.Min, 6)
            Assert.Equal(62.5, _chart.ChartArea.AxisX.Max, 6)

            slider.Value = 0
            _charting.SliderScroll(_chart.ChartArea.AxisX, _chart.ChartGroups(0), slider)
            slider.Value = zoomed
            _charting.SliderScroll(_chart.ChartArea.AxisX, _chart.ChartGroups(0), slider)
            Assert.Equal(37.5, _chart.ChartArea.AxisX.Min, 6)
            Assert.Equal(62.5, _chart.ChartArea.AxisX.Max, 6)
        End Using
    End Sub

#End Region

#Region "Markers and axis formats"

    ''' <summary>
    ''' The spectrum forms' cursors: a click snaps the vertical marker to the nearest sample and puts the
    ''' horizontal one at the clicked value, the arrow keys step it by samples, and the peak search finds the
    ''' highest sample within the tolerance around it.
    ''' </summary>
    <Fact>
    Public Sub MarkersSnapToSamplesStepBySamplesAndFindThePeak()
        _charting.InitializeChart(_chart)
        _charting.AddGroups(_chart, CByte(0), 3, 0)
        Dim xs = Enumerable.Range(0, 21).Select(Function(i) CDbl(i)).ToArray
        Dim ys = xs.Select(Function(x) If(x = 11, 50.0, x)).ToArray
        Dim data = _chart.ChartGroups(0).ChartData.SeriesList(0)
        data.X.CopyDataIn(xs)
        data.Y.CopyDataIn(ys)
        _chart.ChartArea.AxisX.Min = 0
        _chart.ChartArea.AxisX.Max = 20
        _chart.ChartArea.AxisY.Min = 0
        _chart.ChartArea.AxisY.Max = 50
        Assert.True(_charting.InitializeCursors(_chart, CByte(0), True, True, 0S, 1S, 2S))
        Dim vertical = _chart.ChartGroups(0).ChartData.SeriesList(1)
        Dim horizontal = _chart.ChartGroups(0).ChartData.SeriesList(2)
        Assert.Equal({10.0, 10}, Values(vertical.X))
        Assert.Equal(SeriesDisplayEnum.Hide, vertical.Display)
        Assert.Equal("XLineMarker", vertical.Label)

        Dim px, py As Integer
        _chart.ChartGroups(0).DataCoordToCoord(7.3, 25.0, px, py)
        _charting.MoveMarker(_chart, px, py, CByte(0), vertical, horizontal)
        Assert.Equal({7.0, 7}, Values(vertical.X))
        Assert.Equal({0.0, 50}, Values(vertical.Y))
        Assert.Equal(SeriesDisplayEnum.Show, vertical.Display)
        Assert.Equal(25.0, Values(horizontal.Y)(0), 0)

        _charting.MoveMarkerBy(_chart, vertical, CByte(0), "X"c, 3.0)
        Assert.Equal({10.0, 10}, Values(vertical.X))
        _charting.MoveMarkerBy(_chart, horizontal, CByte(0), "Y"c, 40.0)
        Assert.Equal({50.0, 50}, Values(horizontal.Y))

        Dim peak As Single, location As Integer
        Assert.Equal(11.0F, CSng(_charting.GetPeakAtX(data, 10.2, 2, peak, location)))
        Assert.Equal(50.0F, peak)
        Assert.Equal(11, location)
    End Sub

    ''' <summary>
    ''' The peak search gives the sample it found as the peak's place: also where that is the first sample of the
    ''' window, and for a cursor past the last sample, where the last samples are searched.
    ''' </summary>
    <Fact>
    Public Sub ThePeakSearchGivesThePlaceOfThePeakItFound()
        _charting.InitializeChart(_chart)
        _charting.AddGroups(_chart, CByte(0), 1, 0)
        Dim xs = Enumerable.Range(0, 21).Select(Function(i) CDbl(i)).ToArray
        Dim data = _chart.ChartGroups(0).ChartData.SeriesList(0)
        data.X.CopyDataIn(xs)
        data.Y.CopyDataIn(xs.Select(Function(x) 20 - x).ToArray)

        Dim peak As Single, location As Integer = -1
        Assert.Equal(8.0F, CSng(_charting.GetPeakAtX(data, 10.0, 2, peak, location)))
        Assert.Equal(12.0F, peak)
        Assert.Equal(8, location)

        Assert.Equal(18.0F, CSng(_charting.GetPeakAtX(data, 25.0, 2, peak, location)))
        Assert.Equal(2.0F, peak)
        Assert.Equal(18, location)
    End Sub

    ''' <summary>The axis label format follows the axis reach: decimals down to the first significant digit below 5, whole numbers above.</summary>
    <Fact>
    Public Sub AxisFormatsFollowTheAxisReach()
        Dim axis = _chart.ChartArea.AxisY
        axis.Origin = 0
        axis.Min = 0
        axis.Max = 0.0034
        _charting.SetAxisAnnoFormat(axis)
        Assert.Equal("#0.000", axis.AnnoFormatString)

        axis.Max = 2.5
        _charting.SetAxisAnnoFormat(axis)
        Assert.Equal("#0.0", axis.AnnoFormatString)

        axis.Max = 250
        _charting.SetAxisAnnoFormat(axis)
        Assert.Equal("#0", axis.AnnoFormatString)
    End Sub

#End Region

#Region "Number boxes"

    ''' <summary>
    ''' The key filter of the forms' number boxes: digits and one decimal separator pass within the lengths
    ''' given, letters and a second separator don't, backspace always does, and a minus (when allowed) is put
    ''' in front of the text rather than typed.
    ''' </summary>
    <Fact>
    Public Sub NumberBoxesTakeOnlyNumbersWithinTheirLengths()
        Using box As New TextBox
            box.Text = "12.34"
            box.SelectionStart = box.Text.Length
            Dim accepts = Function(c As Char, right As Integer, neg As Boolean) CBool(_charting.TextBox_ComboBox_NumbersOnly(box, c, 10, right, neg))

            Assert.True(accepts("5"c, 4, False))
            Assert.False(accepts("5"c, 2, False))
            Assert.False(accepts("a"c, 4, False))
            Assert.False(accepts("."c, 4, False))
            Assert.True(accepts(ChrW(8), 4, False))
            Assert.False(accepts("-"c, 4, False))
            Assert.Equal("12.34", box.Text)
            Assert.False(accepts("-"c, 4, True))
            Assert.Equal("-12.34", box.Text)
            Assert.False(accepts("+"c, 4, True))
            Assert.Equal("12.34", box.Text)

            box.Text = "1234567890.5"
            box.SelectionStart = 5
            Assert.False(accepts("1"c, 4, False))
            box.SelectionStart = box.Text.Length
            Assert.True(accepts("1"c, 4, False))
        End Using
    End Sub

#End Region

#Region "Chart datasets and alarm boxes"

    ''' <summary>
    ''' The chart-info dataset the forms hand to their reports: rows added with their colour as hex unless
    ''' transparent, and edited in place by name (a name with a quote too); an unknown name adds nothing.
    ''' </summary>
    <Fact>
    Public Sub ChartInfoRowsAreAddedAndEditedByName()
        Dim ds As New DataSet
        _charting.CreateChartDataSet(ds)
        Assert.Equal({"ReportInfo", "ChartInfo", "GraphInfo"}, ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName))

        _charting.AddChartInfo(ds, "Motor's peak", "12.5", "A", False, "255,0,0")
        _charting.AddChartInfo(ds, "Speed", "1780", "rpm", True)
        _charting.EditChartInfo(ds, "Motor's peak", "13", "A", False, "0,0,255")
        _charting.EditChartInfo(ds, "Unknown", "1", "", True)

        Dim rows = ds.Tables("ChartInfo").Rows
        Assert.Equal(2, rows.Count)
        Assert.Equal("13", rows(0)("Value"))
        Assert.Equal(_charting.convertIntegerToHex("0,0,255"), rows(0)("Color"))
        Assert.NotEqual(_charting.convertIntegerToHex("255,0,0"), rows(0)("Color"))
        Assert.Equal("", rows(1)("Color"))
        Assert.Equal("1780", rows(1)("Value"))
    End Sub

    ''' <summary>An alarm box drawn again under the same name moves that zone instead of adding a second one.</summary>
    <Fact>
    Public Sub AlarmBoxesAreReusedByName()
        _charting.DrawAlarmAreaBox(_chart, "Alarm", Color.Red, 10.0, 5.0, 100.0, 0.0)
        _charting.DrawAlarmAreaBox(_chart, "Alarm", Color.Orange, 20.0, 15.0, 50.0, 10.0)
        _charting.DrawAlarmAreaBox(_chart, "Alert", Color.Yellow, 4.0, 2.0, 100.0, 0.0)

        Dim zones = _chart.ChartArea.PlotArea.AlarmZones
        Assert.Equal(2, zones.Cast(Of AlarmZone).Count)
        With zones("Alarm")
            Assert.Equal(20.0, .UpperExtent)
            Assert.Equal(15.0, .LowerExtent)
            Assert.Equal(50.0, .FarExtent)
            Assert.Equal(10.0, .NearExtent)
            Assert.Equal(Color.FromArgb(100, Color.Orange).ToArgb, .BackColor.ToArgb)
        End With
    End Sub

#End Region

End Class
