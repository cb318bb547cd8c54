' Reads and updates the current spectrum chart as the user works with it: it fills the spectrum
' grid from the vertical speed cursor, moves and peak-snaps that cursor, zooms and scrolls the
' axis, and shows or hides the three current series, the alarm lines and the cursor tools. The
' vertical cursor's X value is the shared state here. DisplayGridSpectrum turns it into a point
' index and copies that point's I1, I2 and I3 amplitudes into RotEval. ChgSeriesStatus keeps
' _firstAvailableSeries on the first checked current series; UpdateLabels and ClearTableLabel rely
' on that value. Report rows and a rotor bar estimate are also built from the same test data.
Option Strict Off
Option Explicit On

Imports ZenroLin.belmemex.emax
Imports belmemex.util
Imports C1.Win.C1Chart
Imports Emax.belmemex.emax.charts

Partial Public Class FormCurrentSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    '11/21/12 These need to be class level so they are available everywhere.  Otherwise, the report will contain data from whatever
    '   object happens to be first in memory.  Bad, bad, bad.

    Private Sub DisplayGridSpectrum(ByVal initialize As Boolean)
        ' Column 1 holds the spectrum maxima and is written only when initialize is True. Column 2
        ' is rewritten on every call from the cursor, so cursor moves can pass False and leave
        ' column 1 alone.
        Try
            With gridSpectrum.ActiveSheet

                If initialize Then
                    ' The frequency cell uses three decimals and the amplitude cells below it use
                    ' two or three; EstimateBars later reads this row's cell back as a frequency.
                    .Cells(1, 1).Text = FormatNumber(atd.RotEval.Spec.MaxAmpFreq1_Spectrum, 3)
                    .Cells(2, 1).Text = FormatNumber(atd.RotEval.Spec.MaxAmp1_Spectrum, 3)
                    .Cells(3, 1).Text = FormatNumber(atd.RotEval.Spec.MaxAmp2_Spectrum, 2)
                    .Cells(4, 1).Text = FormatNumber(atd.RotEval.Spec.MaxAmp3_Spectrum, 2)

                End If

                ' FindPoint maps the cursor's X frequency to an index into m_xPointData for the
                ' current mode. The same index then reads all three current series, so they must
                ' share one X grid.
                _selectedPoint = ChartDataPoints.FindPoint(atd.RotEval.m_xPointData, CDbl(_chartLineChart_VLine.X.Item(0)), atd.com.m_Mode)
                .Cells(1, 2).Text = FormatNumber(_chartLineChart_VLine.X.Item(0), 2)

                ' These assignments are how RotEval.SpeedAmpA, B and C follow the cursor; grid
                ' rows 2 to 4 match series I1 to I3, the rows ChgSeriesStatus hides.
                atd.RotEval.SpeedAmpA = _chartLineChart_I1.Y.Item(_selectedPoint)
                .Cells(2, 2).Text = FormatNumber(atd.RotEval.SpeedAmpA, 2)

                atd.RotEval.SpeedAmpB = _chartLineChart_I2.Y.Item(_selectedPoint)
                .Cells(3, 2).Text = FormatNumber(atd.RotEval.SpeedAmpB, 2)

                atd.RotEval.SpeedAmpC = _chartLineChart_I3.Y.Item(_selectedPoint)
                .Cells(4, 2).Text = FormatNumber(atd.RotEval.SpeedAmpC, 2)

            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reattaches every chart label to the series in _firstAvailableSeries, so ChgSeriesStatus sets
    ''' that field before calling here.
    ''' </summary>
    Private Sub UpdateLabels()

        Dim ctl As ChartLabels = CType(Me.chart.ChartLabels, ChartLabels)
        Dim numLabels As Integer = ctl.LabelsCollection.Count
        Dim i As Integer
        Dim myPtr As Long
        Dim yVal As Single

        ' Labels are made visible first, because ChgSeriesStatus hides them all when no current
        ' series is checked.
        For i = 0 To numLabels - 1
            ctl.Item(i).Visible = True
        Next

        For i = 0 To numLabels - 1
            ' Each label's Name holds the point index it marks, and CLng parses it back. A label
            ' whose name is not numeric throws here.
            myPtr = CLng(ctl.Item(i).Name)

            ' The label's Y is re-read from the new series at the same index, so it sits on that
            ' curve's point rather than at its old height.
            yVal = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.Item(_firstAvailableSeries).Y(myPtr)
            ctl.Item(i).AttachMethodData.SeriesIndex = _firstAvailableSeries
            ctl.Item(i).AttachMethodData.Y = yVal
        Next

    End Sub

    ''' <summary>
    ''' Works only while isFormInitialize is True. It zooms the primary group around the vertical
    ''' cursor and stores the chosen index in Spec.ScaleIndex.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        If Me.isFormInitialize Then
            _chartZoom.ZoomInOnCursor(Me.chart, cboScale.SelectedIndex, atd.RotEval.Spec.chGroup_Prm, atd.RotEval.m_xPointData, _chartLineChart_VLine, atd.com.m_Mode, ScrollHChart)
            ' sender.SelectedIndex is late bound, which compiles only because Option Strict is
            ' Off.
            atd.RotEval.Spec.ScaleIndex = sender.SelectedIndex
        End If
    End Sub

    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If Me.isFormInitialize Then
            ' SliderScroll pans the X axis of the primary chart group to the scroll bar's value.
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), ScrollHChart)

        End If
    End Sub

#Region "Series Visibility Events"

    Private Sub chkI1_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI1.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI2_CheckStateChanged(sender As Object, e As EventArgs) Handles chkI2.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI3_CheckStateChanged(sender As Object, e As EventArgs) Handles chkI3.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkAlarms_CheckStateChanged(sender As Object, e As EventArgs) Handles chkAlarms.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkVerticle_CheckStateChanged(sender As Object, e As EventArgs) Handles chkVerticle.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

#End Region

    ''' <summary>
    ''' The checkbox's Name string chooses the branch, so renaming a checkbox silently stops it from
    ''' doing anything here.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal incoming_checkbox As CheckBox)

        Try
            Dim ss As FarPoint.Win.Spread.SheetView = gridSpectrum.ActiveSheet
            Dim isOn As Boolean = incoming_checkbox.Checked

            Dim displayStatus As SeriesDisplayEnum = SeriesDisplayEnum.Hide
            If isOn Then
                displayStatus = SeriesDisplayEnum.Show
            End If

            Select Case incoming_checkbox.Name
                Case "chkI1"
                    _chartLineChart_I1.Display = displayStatus
                    _chartLinelegend_I1.LegendEntry = isOn
                    ' Grid rows 2, 3 and 4 hold the I1, I2 and I3 cursor amplitudes, so each row
                    ' is hidden with its series.
                    ss.Rows(2).Visible = isOn

                Case "chkI2"
                    _chartLineChart_I2.Display = displayStatus
                    _chartLinelegend_I2.LegendEntry = isOn
                    ss.Rows(3).Visible = isOn

                Case "chkI3"
                    _chartLineChart_I3.Display = displayStatus
                    _chartLinelegend_I3.LegendEntry = isOn
                    ss.Rows(4).Visible = isOn

                Case "chkAlarms"
                    _chartLineChart_Alarm.Display = displayStatus
                    _chartLineChart_Alert.Display = displayStatus
                    _chartLineChart_Blue.Display = displayStatus

                Case "chkVerticle"
                    _chartLineChart_VLine.Display = displayStatus
                    ' Every cursor-dependent command follows the cursor's visibility, so labels,
                    ' tables, nudging and peak finding cannot run without a visible cursor.
                    cmdAddBoth.Enabled = isOn
                    cmdAddLabels.Enabled = isOn
                    cmdAddTables.Enabled = isOn
                    cmdLeft.Enabled = isOn
                    cmdRight.Enabled = isOn
                    cmdFindPeak.Enabled = isOn
                    cmdSelectSpeed.Enabled = isOn
                    _selectSpeedMenu.Enabled = isOn

            End Select

            '8/18/2017  Lookup the label's SeriesIndex and match it with a checked checkbox.  If the series of the 
            '           label doesn't match the checked box, find an available series and move the label there.
            '           Needed for the new tables to retrieve the correct data for all labeled points
            If chart.ChartLabels.LabelsCollection.Count > 0 Then
                'Check the series of an existing label
                Dim lblSeriesIndex As Integer = chart.ChartLabels(0).AttachMethodData.SeriesIndex
                ' Select Case True tests each Case expression in order and takes the first one
                ' equal to True. That gives the priority I1, then I2, then I3. Example: I1 is off,
                ' I2 is on and the labels sit on series 0, so _firstAvailableSeries becomes 1 and
                ' UpdateLabels moves them to series 1.
                Dim isChecked As Boolean = True

                Select Case isChecked
                    Case chkI1.Checked
                        _firstAvailableSeries = 0
                        If lblSeriesIndex = 0 Then
                            'No longer need to call this because the series has a label
                        Else
                            UpdateLabels() 'Move all labels to series 0
                        End If

                    Case chkI2.Checked
                        _firstAvailableSeries = 1
                        If lblSeriesIndex = 1 Then
                            'No longer need to call this because the series has a label
                        Else
                            UpdateLabels() 'Move all labels to series 1
                        End If

                    Case chkI3.Checked
                        _firstAvailableSeries = 2
                        If lblSeriesIndex = 2 Then
                            'No longer need to call this because the series has a label
                        Else
                            UpdateLabels() 'Move all labels to series 2
                        End If

                    Case Else
                        ' With no current series checked, the labels are hidden and detached. The
                        ' -1 also makes ClearTableLabel return at once.
                        _firstAvailableSeries = -1
                        For i = 0 To chart.ChartLabels.LabelsCollection.Count - 1
                            chart.ChartLabels(i).Visible = False
                            chart.ChartLabels(i).AttachMethodData.SeriesIndex = -1
                        Next

                End Select
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub

    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub

    ''' <summary>
    ''' Only "left" and "right" move anything, one data point along X in the primary group; "up" and
    ''' "down" are accepted but do nothing. The match is case-insensitive.
    ''' </summary>
    Private Sub MoveCursor(move_direction As String)
        Try

            Select Case move_direction.ToLower
                Case "up"

                Case "down"

                Case "left"
                    _chartingRef.MoveMarkerBy(chart, _chartLineChart_VLine, atd.RotEval.Spec.chGroup_Prm, "X", -1)

                Case "right"
                    _chartingRef.MoveMarkerBy(chart, _chartLineChart_VLine, atd.RotEval.Spec.chGroup_Prm, "X", 1)

            End Select

            ' After the move, only the cursor column of the grid is refreshed.
            DisplayGridSpectrum(False)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdFindPeak_Click(sender As Object, e As EventArgs) Handles cmdFindPeak.Click
        ' A tolerance of 0 makes FindPeak take it from the Tolerance box, and False suppresses the
        ' no-peak message.
        FindPeak(0, False)


    End Sub

    ''' <summary>
    ''' Keeps the Harmonics menu check in step with the chart. Harmonics are drawn on the first
    ''' checked current series, using the same I1, I2, I3 priority as ChgSeriesStatus.
    ''' </summary>
    Private Sub showHarmonics(ByVal show As Boolean)
        _harmonicsMenu.Checked = show
        If Not show Then
            RotEvalGraph.HideHarmonics(chart)
            Return
        End If

        Dim series As Integer = -1
        If chkI1.Checked Then
            series = 0
        ElseIf chkI2.Checked Then
            series = 1
        ElseIf chkI3.Checked Then
            series = 2
        End If

        If series <> -1 Then
            RotEvalGraph.DisplayHarmonics(UI, atd, chart, series)
        Else
            MessageBox.Show(MultiLang.Translate("You must first select a spectrum."), MultiLang.Translate("Select Spectrum"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Draws a single orange square on the first checked current series at the point nearest
    ''' RotEval.FPFreq. The marker series lives in the secondary chart group and is found again by
    ''' its tag.
    ''' </summary>
    Sub ShowFreqFP()
        'draw the line for the chart

        Try
            Dim seriesList As ChartDataSeriesCollection = chart.ChartGroups(atd.RotEval.Spec.chGroup_Sec).ChartData.SeriesList
            With seriesList


                ' When no current series is checked, nothing is drawn and any existing marker is
                ' left as it was.
                Dim series As Integer = -1
                If chkI1.Checked Then
                    series = 0
                ElseIf chkI2.Checked Then
                    series = 1
                ElseIf chkI3.Checked Then
                    series = 2
                End If

                If series <> -1 Then

                    Dim lngPtr As Long = 0
                    Dim sX(0) As Single, sY(0) As Single
                    Const SERIES_TAG As String = "FREQ_FP"

                    Dim getter As New ChartSeriesRetriever()
                    ' Reusing the tagged series and clearing its X and Y means repeated calls move
                    ' one marker instead of adding another series each time.
                    Dim srsFP As ChartDataSeries = getter.GetSeriesWithTag(seriesList, SERIES_TAG)
                    If srsFP Is Nothing Then
                        srsFP = .AddNewSeries()
                    Else
                        srsFP.X.Clear()
                        srsFP.Y.Clear()
                    End If

                    lngPtr = .Count - 1

                    srsFP.Display = SeriesDisplayEnum.Show
                    srsFP.LegendEntry = False
                    srsFP.SymbolStyle.Color = Color.DarkOrange
                    srsFP.SymbolStyle.Size = 10
                    srsFP.SymbolStyle.OutlineWidth = 1
                    srsFP.SymbolStyle.OutlineColor = Color.DarkOrange
                    srsFP.SymbolStyle.Shape = SymbolShapeEnum.Square
                    srsFP.Tag = SERIES_TAG

                    'initial line
                    'find freqFP on the x axis
                    Dim ptr As Single = ChartDataPoints.FindPoint(atd.RotEval.m_xPointData, atd.RotEval.FPFreq, atd.com.m_Mode)
                    'get the values
                    sX(0) = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.Item(series).X(ptr)
                    ' X and Y come from the primary group's data at the FPFreq index, so the
                    ' marker sits exactly on a plotted point rather than at the raw FPFreq value.
                    sY(0) = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.Item(series).Y(ptr)
                    'do the draw
                    srsFP.X.CopyDataIn(sX) 'in freq
                    ' sX and sY each hold one element, because Dim x(0) declares an upper bound of
                    ' 0.
                    srsFP.Y.CopyDataIn(sY) 'in amp
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdAddTables_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddTables.Click
        AddTableLabel(True, False)


    End Sub

    Private Sub cmdAddLabels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddLabels.Click
        AddTableLabel(False, True)
    End Sub

    Private Sub cmdAddBoth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddBoth.Click
        AddTableLabel(True, True)

    End Sub

    Private Sub cmdClearLabels_Click(sender As Object, e As EventArgs) Handles cmdClearLabels.Click
        ClearTableLabel(False, True)
    End Sub

    Private Sub cmdClearTables_Click(sender As Object, e As EventArgs) Handles cmdClearTables.Click
        ClearTableLabel(True, False)
    End Sub
    Private Sub cmdClearBoth_Click(sender As Object, e As EventArgs) Handles cmdClearBoth.Click
        ClearTableLabel(True, True)
    End Sub

    ''' <summary>
    ''' The two flags choose what is cleared: the extra grid columns, the chart labels, or both.
    ''' </summary>
    Private Sub ClearTableLabel(ByVal clear_table As Boolean, ByVal clear_label As Boolean)

        '2.0.13 - ensure that there actually are items in the label collection
        If _firstAvailableSeries = -1 Then
            ' Returns when ChgSeriesStatus has left no current series available.
            Return
        End If

        If clear_table Then
            With gridSpectrum.ActiveSheet
                Dim cnt As Short = CShort(.Columns.Count)
                ' The first three grid columns are kept and every later column is removed.
                ' Example: five columns gives extra = 2, so columns 3 and 4 are removed.
                Dim extra As Integer = cnt - 3
                If extra <> 0 Then
                    .Columns.Remove(3, extra)
                End If
            End With
        End If

        If clear_label Then
            '2.0.13 - Use structured loop instead of the for loop
            With chart.ChartLabels.LabelsCollection
                Dim cnt As Int16 = CShort(.Count)
                ' Labels are removed from the last index down, so each RemoveAt leaves the lower
                ' indices still to visit unchanged.
                For i As Integer = cnt - 1 To 0 Step -1
                    .RemoveAt(i)
                Next
            End With
        End If


    End Sub

    ''' <summary>
    ''' Estimates a rotor bar count from the frequency in spectrum grid cell (1,1). When a nameplate
    ''' bar count exists, it asks for confirmation before replacing that count.
    ''' </summary>
    Private Sub EstimateBars()
        'This sub is not used.
        Dim ss As FarPoint.Win.Spread.SheetView = Me.gridNamePlate.ActiveSheet
        Dim sss As FarPoint.Win.Spread.SheetView = Me.gridSpectrum.ActiveSheet

        Dim estb As Integer = CalcRotorBars(CDbl(sss.Cells(1, 1).Value))
        If Not _atdNPBars = 0 Then
            Dim msg As String = MultiLang.TranslateFormat("Are you sure you want to change the number of rotor bars for this motor from {0} to {1}?", _atdNPBars, estb)
            If MessageBox.Show(msg, MultiLang.Translate("Change Bar Number"), MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                _atdNPBars = estb
                For i As Integer = 1 To ss.Rows.Count - 1
                    ' The nameplate row is found by matching its first-column text to the
                    ' translated word "Bars", so the match depends on the current language.
                    If ss.Cells(i, 0).Text = MultiLang.Translate("Bars") Then
                        ss.Cells(i, 1).Text = CStr(_atdNPBars)
                        Exit For
                    End If
                Next i

                MessageBox.Show("At this point WinVis would update the database and the nameplate information with the new bars.  What and how will Recon do this????")

            End If
        End If


    End Sub

    ''' <summary>
    ''' Returns 0 when _inputSpeed is 0. Otherwise it returns (frequency + MaxAmpFreq1_Spectrum) *
    ''' 60 / _inputSpeed, rounded by CInt. Example: 10 + 50 = 60, times 60 is 3600, and divided by
    ''' 1800 that gives 2.
    ''' </summary>
    Private Function CalcRotorBars(ByVal frequency As Double) As Integer

        Dim bars As Integer = 0
        Dim sync As Integer = 60
        If Not _inputSpeed = 0 Then
            bars = CInt((frequency + atd.RotEval.Spec.MaxAmpFreq1_Spectrum) * sync / _inputSpeed)
        End If

        Return bars
    End Function

    Private Sub AddReportInfo()
        '****************IMPORTANT In future reports this function no longer used*****************

        'This code is executed when the print button is clicked on the FormReport.vb
        'This sub generates the reportInfo table in the data set and excludes the reportInfo record from the dataAnalysis record

        Try
            ' Appends seven rows to the ReportInfo table: Title, TestName, Reporter, CreatedDate,
            ' TestDate, AssetName and AssetLocation. Each row's Display_Name comes from the first
            ' row of the DataAnalysis_Header label table.
            Dim dt As DataTable = atd.RotEval.Spec.dsChartXML.Tables("ReportInfo")

            Dim dsTitle As DataSet = _reportRef.getReportLabelDef()
            Dim dr As DataRow = dt.NewRow
            dr("Name") = "Title"
            dr("Display_Name") = dsTitle.Tables("DataAnalysis_Header").Rows(0)("Title")
            ' The title joins the short form title with the asset name and test date, as
            ' "ShortTitle (asset - date)".
            dr("Value") = ReportTitle.Generate(Me.assemblyLocation, atd.RotEval.Spec.FormID(atd.com.m_TestTypeId), "ShortTitle") & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestName"
            dr("Display_Name") = dsTitle.Tables("DataAnalysis_Header").Rows(0)("TestName")
            dr("Value") = ReportTitle.Generate(Me.assemblyLocation, atd.RotEval.Spec.FormID(atd.com.m_TestTypeId), "FullTitle")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "Reporter"
            dr("Display_Name") = dsTitle.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            dr("Value") = atd.com.m_AgentName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "CreatedDate"
            dr("Display_Name") = dsTitle.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' CreatedDate is the local date at the time of the call, not the test date.
            dr("Value") = Format(Now(), "MM/dd/yyyy")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestDate"
            dr("Display_Name") = dsTitle.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            dr("Value") = atd.com.m_GMTDisplayTestDateTime
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetName"
            dr("Display_Name") = dsTitle.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            dr("Value") = atd.com.m_AssetName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetLocation"
            dr("Display_Name") = dsTitle.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            dr("Value") = atd.com.m_AssetLocation
            dt.Rows.Add(dr)


        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Moves the speed cursor to the spectrum's peak near it (Charting GetPeakAtX), searching tolerance
    ''' lines each side (the Tolerance box's when 0), as RotorEvalSpectrumForm.FindPeak does; with
    ''' show_message the user is told when there is no peak.
    ''' </summary>
    Public Sub FindPeak(Optional ByVal tolerance As Integer = 0, Optional ByVal show_message As Boolean = False)
        Try
            Dim dataSeries As ChartDataSeriesCollection = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            ' A zero tolerance becomes the Tolerance box index plus 3, so index 2 searches five
            ' lines.
            If tolerance = 0 Then tolerance = Me.cboTolerance.SelectedIndex + 3
            ' The peak search always uses the first series of the primary group, whichever current
            ' checkboxes are set.
            Dim fp As Double = _chartingRef.GetPeakAtX(dataSeries(0), _chartLineChart_VLine.X(0), tolerance)
            _chartingRef.MoveVerticle(_chartLineChart_VLine, fp)
            DisplayGridSpectrum(False)
        Catch ex As Exception
            ' Failures reach the user only by way of this Catch, and only when show_message is
            ' True.
            If show_message Then InformUser.Info(MultiLang.Translate("No peak was found near the cursor."), MultiLang.Translate("Find Peak"))
        End Try
    End Sub
End Class
