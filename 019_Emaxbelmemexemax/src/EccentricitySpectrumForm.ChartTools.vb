' Drives the chart side of the eccentricity spectrum form: it shows or hides the three current
' traces, the alarm lines and the vertical cursor, and it handles zoom, scroll, cursor moves, peak
' search, harmonic markers, table and label annotations, rotor bar estimation and report rows.
' Every trace checkbox goes through ChgSeriesStatus, which picks _firstAvailableSeries, the lowest
' checked trace. UpdateLabels and ClearTableLabel depend on that value. Harmonic markers live in
' the secondary chart group under HARMONICS_TAG, so showHarmonics removes the old markers before
' it builds new ones. The report methods fill tables of dsChartXML, and UpdateGraphInfo needs the
' row that AddGraphInfo adds.
#Region "Imports"

Imports Emax.belmemex.emax.charts
Imports Emax.belmemex.emax.Annotation
Imports C1.Win.C1Chart

Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports C1.Win.C1Report
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports System.Drawing.Printing

Imports belmemex.util

Imports ZenroLin.belmemex.emax.CalcNonOverlap
Imports ZenroLin.belmemex.emax.EccentricitySpectrum
#End Region

Partial Public Class EccentricitySpectrumForm
    Inherits ClsFormControlUtil

#Region "Draw Chart Labels"
    ''' <summary>
    ''' Makes every chart label visible and reattaches it to _firstAvailableSeries in the primary
    ''' group. Each label's Name holds a point index as text, and that point's Y value in the chosen
    ''' series becomes the label's attach Y. For example, a label named "120" moves to Y(120) of
    ''' series 1 when I2 is the lowest checked trace. ChgSeriesStatus calls this only after setting
    ''' _firstAvailableSeries to 0, 1 or 2.
    ''' </summary>
    Private Sub UpdateLabels()
        Dim LabelsColl = chart.ChartLabels
        Dim count = LabelsColl.LabelsCollection.Count
        ' Labels may have been hidden by ChgSeriesStatus when no trace was checked, so they are
        ' shown again before they are reattached.
        For j = 0 To count - 1
            LabelsColl(j).Visible = True
        Next
        For j = 0 To count - 1
            ' CLng throws if a label's Name is not numeric text.
            Dim index = CLng(LabelsColl(j).Name)
            Dim y = CSng(chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData(_firstAvailableSeries).Y(index))

            LabelsColl(j).AttachMethodData.SeriesIndex = _firstAvailableSeries
            LabelsColl(j).AttachMethodData.Y = y
        Next
    End Sub
#End Region

#Region "Chart Variables"

#Region "Zoom and Scroll"

    Private Sub cboScale_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        ' Nothing happens until isFormInitialize is set. Before then, changing the selection
        ' neither zooms nor overwrites ScaleIndex.
        If isFormInitialize Then
            _chartZoom.ZoomInOnCursor(chart, cboScale.SelectedIndex, atd.eccen.Spec.chGroup_Prm, atd.eccen.m_xPointData, cLineChart_VLine, atd.com.m_Mode, ScrollHChart)
            ' The chosen scale index is written to the spec only after the zoom has been applied.
            atd.eccen.Spec.ScaleIndex = sender.SelectedIndex
        End If
    End Sub

    Private Sub ScrollHChart_ValueChanged(sender As Object, e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize Then
            ' Scrolls the primary group's X axis to match the scrollbar, with the same
            ' initialization guard as the scale combo.
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.eccen.Spec.chGroup_Prm), ScrollHChart)
        End If
    End Sub


#End Region

#End Region

#Region "Chart Amplitude Type"
    ''' <summary>
    ''' All five checkbox handlers pass sender to ChgSeriesStatus. The parameter there is typed
    ''' CheckBox, so the conversion happens implicitly.
    ''' </summary>
    Private Sub chkI1_CheckChanged(sender As Object, e As EventArgs) Handles chkI1.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI2_CheckStateChanged(sender As Object, e As System.EventArgs) Handles chkI2.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI3_CheckStateChanged(sender As Object, e As System.EventArgs) Handles chkI3.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub


    Private Sub chkAlarms_CheckStateChanged(sender As Object, e As System.EventArgs) Handles chkAlarms.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub


    Private Sub chkVerticle_CheckStateChanged(sender As Object, e As System.EventArgs) Handles chkVerticle.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    ''' <summary>
    ''' Dispatches on the control's name. For I1, I2 and I3 it sets the trace, its legend entry and
    ''' the matching spectrum grid row (rows 2, 3 and 4). The vertical-cursor box also enables or
    ''' disables every button that needs the cursor.
    ''' </summary>
    Private Sub ChgSeriesStatus(c As CheckBox)
        Try
            Dim sheet As SheetView = gridSpectrum.ActiveSheet
            Dim chk As Boolean = c.Checked
            Dim displayStatus As SeriesDisplayEnum = SeriesDisplayEnum.Hide
            If chk Then displayStatus = SeriesDisplayEnum.Show

            Select Case c.Name
                Case "chkI1"
                    cLineChart_I1.Display = displayStatus
                    cLinelegend_I1.LegendEntry = chk
                    sheet.Rows(2).Visible = chk
                Case "chkI2"
                    cLineChart_I2.Display = displayStatus
                    cLinelegend_I2.LegendEntry = chk
                    sheet.Rows(3).Visible = chk
                Case "chkI3"
                    cLineChart_I3.Display = displayStatus
                    cLinelegend_I3.LegendEntry = chk
                    sheet.Rows(4).Visible = chk
                Case "chkAlarms"
                    cLineChart_Alarm.Display = displayStatus
                    cLineChart_Alert.Display = displayStatus
                Case "chkVerticle"
                    cLineChart_VLine.Display = displayStatus
                    cmdAddBoth.Enabled = chk
                    cmdAddLabels.Enabled = chk
                    cmdAddTables.Enabled = chk
                    cmdLeft.Enabled = chk
                    cmdRight.Enabled = chk
                    cmdFindPeak.Enabled = chk
            End Select
            ' Labels are retargeted only when at least one exists, so _firstAvailableSeries is
            ' refreshed only in that case. Only the first label's series is checked, on the basis
            ' that all labels share one series. Example: labels on series 0, I1 unchecked, I2
            ' still checked, so _firstAvailableSeries becomes 1 and UpdateLabels moves them.
            If chart.ChartLabels.LabelsCollection.Count > 0 Then
                Dim SeriesIndex = chart.ChartLabels(0).AttachMethodData.SeriesIndex
                Select Case True
                    Case chkI1.Checked
                        _firstAvailableSeries = 0
                        If Not SeriesIndex = 0 Then
                            UpdateLabels()
                        End If
                    Case chkI2.Checked
                        _firstAvailableSeries = 1
                        If Not SeriesIndex = 1 Then
                            UpdateLabels()
                        End If
                    Case chkI3.Checked
                        _firstAvailableSeries = 2
                        If Not SeriesIndex = 2 Then
                            UpdateLabels()
                        End If
                    ' With no trace checked, labels are hidden and detached (series -1). The -1 in
                    ' _firstAvailableSeries also makes ClearTableLabel return without clearing.
                    Case Else
                        _firstAvailableSeries = -1
                        For j = 0 To chart.ChartLabels.LabelsCollection.Count - 1
                            chart.ChartLabels(j).Visible = False
                            chart.ChartLabels(j).AttachMethodData.SeriesIndex = -1
                        Next
                End Select
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "Find Peak"

    Private Sub cmdLeft_Click(sender As Object, e As System.EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub

    Private Sub cmdRight_Click(sender As System.Object, e As System.EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub

    ''' <summary>
    ''' Direction is compared case-insensitively. "left" and "right" step the vertical cursor by -1
    ''' or +1 along X in the primary group, while "up" and "down" do nothing. The spectrum grid is
    ''' refreshed after the move. Any exception is swallowed, so a failed move leaves the grid as it
    ''' was.
    ''' </summary>
    Private Sub MoveCursor(Direction As String)
        Try
            Select Case Direction.ToLower
                Case "up"
                Case "down"
                Case "left"
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.eccen.Spec.chGroup_Prm, "X", -1)
                Case "right"
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.eccen.Spec.chGroup_Prm, "X", 1)
            End Select
            DisplayGridSpectrum(False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdFindPeak_Click(sender As Object, e As System.EventArgs) Handles cmdFindPeak.Click
        Dim x As Double
        Dim seriesList As C1.Win.C1Chart.ChartDataSeriesCollection
        seriesList = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList
        ' Searches only the first series of the primary group, whatever traces are checked. The
        ' tolerance is the value shown, the list index plus 3.
        x = _chartingRef.GetPeakAtX(seriesList(0), cLineChart_VLine.X(0), cboTolerance.SelectedIndex + 3)
        ' The cursor jumps to the returned peak X, and the grid is redrawn for the new position.
        _chartingRef.MoveVerticle(cLineChart_VLine, x)
        DisplayGridSpectrum(False)
    End Sub

#End Region
#Region "Find Harmonics"
    ''' <summary>
    ''' Old harmonic markers are always removed first, so passing False simply clears them. Markers
    ''' are built only for the lowest checked trace. They sit at whole multiples of MaxAmpFreq1
    ''' between the primary group's MinX and MaxX, and each one takes the curve's own X and Y at the
    ''' mapped point index.
    ''' </summary>
    Private Sub showHarmonics(ByVal show As Boolean)
        RemoveSeriesWithTag(HARMONICS_TAG)
        If Not show Then
            Return
        End If

        Dim seriesIndex As Integer = -1
        If chkI1.Checked Then
            seriesIndex = 0
        ElseIf chkI2.Checked Then
            seriesIndex = 1
        ElseIf chkI3.Checked Then
            seriesIndex = 2
        End If

        If seriesIndex = -1 Then
            Return
        End If

        Dim mstMinX As Double = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.MinX
        Dim mstMaxX As Double = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.MaxX
        Dim count As Long = chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData(seriesIndex).X.Length
        ' Points per unit of X, used to turn a frequency into a point index; the mapping assumes X
        ' runs evenly from zero up to MaxX. Example: 4096 points with MaxX 200 gives 20.48, so 60
        ' maps to CLng(1228.8) = 1229.
        Dim ptOnCurve As Single = CSng(count / mstMaxX)
        Dim harmonicFreq1 As Single = atd.eccen.MaxAmpFreq1
        ' A zero fundamental would never advance the loop below, because adding zero keeps the
        ' frequency at or under MaxX forever.
        If harmonicFreq1 = 0 Then Return
        Dim index As Long = 0
        Dim xTmp(0) As Single
        Dim YTmp(0) As Single

        Dim isPSeries As Boolean = DataTechType.IsPSeries(atd.com, UI)


        Dim Series As New C1.Win.C1Chart.ChartDataSeries
        _xListHarmonics = New List(Of Single)()

        Dim yList As List(Of Single) = New List(Of Single)()

        Try
            ' Steps through 1x, 2x, 3x and so on of the fundamental. Multiples below MinX are
            ' skipped but still advance the loop. Example: fundamental 60 with MaxX 200 yields 60,
            ' 120 and 180.
            While harmonicFreq1 <= mstMaxX
                If harmonicFreq1 >= mstMinX Then
                    Series.Display = SeriesDisplayEnum.Show
                    Series.LegendEntry = False
                    Series.SymbolStyle.Color = Color.LimeGreen
                    Series.SymbolStyle.Size = 16
                    Series.SymbolStyle.Shape = SymbolShapeEnum.VerticalLine
                    Series.LineStyle.Pattern = LinePatternEnum.None
                    Series.Tag = HARMONICS_TAG

                    index = CLng(harmonicFreq1 * ptOnCurve)
                    If isPSeries Then
                        ' Don't know why *.995(actually .9785 produces a better matchup), that's what test showed. They don't align well for N-Series.
                        If harmonicFreq1 >= 150 Then index = CLng(index * 0.99785) ' pSeries needs to multiply this factor.
                    End If
                    ' Rounding can land one past the last point at the top of the range, so the
                    ' index is clamped to the last valid point.
                    If index > count - 1 Then index = count - 1

                    _xListHarmonics.Add(CSng(chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData(seriesIndex).X(index)))
                    yList.Add(CSng(chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData(seriesIndex).Y(index)))
                End If
                harmonicFreq1 += atd.eccen.MaxAmpFreq1
            End While
            Series.X.CopyDataIn(_xListHarmonics.ToArray())
            Series.Y.CopyDataIn(yList.ToArray())
            ' The series goes into the secondary group, which is where RemoveSeriesWithTag looks
            ' for it.
            chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Add(Series)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' Matches are collected first and removed afterward. Removing inside the indexed loop would
    ''' shift the later series down and skip some of them. Errors are only written to debug output.
    ''' </summary>
    Private Sub RemoveSeriesWithTag(ByVal tagName As String)
        Dim SeriesList As C1.Win.C1Chart.ChartDataSeriesCollection = chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList
        Try
            Dim RemoveList As New List(Of C1.Win.C1Chart.ChartDataSeries)
            For j As Integer = 0 To SeriesList.Count - 1
                If SeriesList(j).Tag = tagName Then
                    RemoveList.Add(SeriesList(j))
                End If
            Next

            For Each series As ChartDataSeries In RemoveList
                SeriesList.Remove(series)
            Next
        Catch ex As Exception
            Debug.WriteLine(ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "Chart Annotation"

    Private Sub cmdAddTables_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddTables.Click
        AddTableLabel(True, False)
    End Sub
    Private Sub cmdAddLabels_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddLabels.Click
        AddTableLabel(False, True)
    End Sub

    Private Sub cmdAddBoth_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddBoth.Click
        AddTableLabel(True, True)
    End Sub
    Private Sub cmdClearLabels_Click(sender As System.Object, e As System.EventArgs) Handles cmdClearLabels.Click
        ClearTableLabel(False, True)
    End Sub
    Private Sub cmdClearTables_Click(sender As System.Object, e As System.EventArgs) Handles cmdClearTables.Click
        ClearTableLabel(True, False)
    End Sub
    Private Sub cmdClearBoth_Click(sender As System.Object, e As System.EventArgs) Handles cmdClearBoth.Click
        ClearTableLabel(True, True)
    End Sub

    ''' <summary>
    ''' Does nothing while no trace is shown (_firstAvailableSeries = -1). For tables, columns 0 to
    ''' 2 of the spectrum grid are kept and every column from index 3 onward is removed; with 7
    ''' columns, 4 are removed starting at column 3. Labels are removed from last to first so the
    ''' remaining indices stay valid. CShort fails above 32767 items.
    ''' </summary>
    Private Sub ClearTableLabel(ClearTable As Boolean, ClearLabel As Boolean)
        If _firstAvailableSeries = -1 Then Return

        If ClearTable = True Then
            Dim Columns As Columns = gridSpectrum.ActiveSheet.Columns
            Dim len As Short = CShort(Columns.Count)
            Columns.Remove(3, len - 3)
        End If
        If ClearLabel = True Then
            Dim Labels As LabelsCollection = chart.ChartLabels.LabelsCollection
            Dim len As Short = CShort(Labels.Count)
            For j = len - 1 To 0 Step -1
                Labels.RemoveAt(j)
            Next
        End If
    End Sub

#End Region

#Region "Estimate Bars"

    ''' <summary>
    ''' Works only when the speed status is LC_Master. The peak frequency is read from spectrum grid
    ''' cell (1, 2). When a bar count already exists, the user must confirm the overwrite.
    ''' </summary>
    Private Sub EstimateBars()
        If atd.eccen.Speed_lc_status = LCStatus.LC_Master Then
            Dim sheet As SheetView = gridNamePlate.ActiveSheet
            Dim sheetSpectra As SheetView = gridSpectrum.ActiveSheet
            Dim newBars As Integer = CalcRotorBars(CDbl(sheetSpectra.Cells(1, 2).Value), atd.eccen.Speed)

            If atd.eccen.Spec.NPBars <> 0 Then
                Dim msg As String = MultiLang.TranslateFormat("Are you sure you want to change the number of rotor bars for this motor from {0} to {1}?", atd.eccen.Spec.NPBars, newBars)
                If MessageBox.Show(msg, MultiLang.Translate("Change Bar Number"), MessageBoxButtons.YesNo) = DialogResult.No Then
                    Return
                End If
            End If

            ' The new count is stored before the grid update, the save and the eccentricity
            ' recalculation, so all three use it. The data is then marked as not saved.
            atd.eccen.Spec.NPBars = newBars
            updateBarsOnGridData()
            Dim Save As SaveEccentricityData = New SaveEccentricityData(atd)
            Save.Update_Eccen_BarsChanged()
            CalcEccentricity(False)
            FormControlSharedMethods.setDataSaved(atd, False)
        Else
            InformUser.ProgramError(MultiLang.Translate("You do not have a valid speed. Cannot estimate bars."), MultiLang.Translate("Invalid Speed"))
        End If
    End Sub

    ''' <summary>
    ''' Bars = (frequency + MaxAmpFreq1) × 60 / Speed, rounded by CInt to the nearest integer, with
    ''' ties going to the even number. Example: frequency 1380, MaxAmpFreq1 60 and speed 1800 give
    ''' 1440 × 60 / 1800 = 48. A speed of zero returns 0.
    ''' </summary>
    Private Function CalcRotorBars(ByVal frequency As Double, ByVal Speed As Double) As Integer
        Dim NBars As Integer = 0
        Dim Hz As Integer = 60
        If Not Speed = 0 Then
            NBars = CInt((frequency + atd.eccen.MaxAmpFreq1) * Hz / Speed)
        End If
        Return NBars
    End Function


#End Region

#Region "Report"
    Private Sub DisplayProbeSetting(updateChartXML As Boolean)
        Try
            If updateChartXML Then
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends seven rows to the ReportInfo table. Each row has a key in Name, a caption taken from
    ''' the first row of the DataAnalysis_Header label table, and a Value. The title combines the
    ''' short title, the asset name and the test date/time. CreatedDate is today's local date in
    ''' MM/dd/yyyy form. Errors are swallowed, so a failure partway leaves only the rows added so
    ''' far. Each call appends new rows rather than replacing the earlier ones.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim dt As DataTable = atd.eccen.Spec.dsChartXML.Tables("ReportInfo")
            Dim row As DataRow

            Dim dsDict As DataSet = _reportRef.getReportLabelDef

            row = dt.NewRow
            row.Item("Name") = "Title"
            row.Item("Display_Name") = dsDict.Tables("DataAnalysis_Header").Rows(0)("Title")
            Dim title As String = ReportTitle.Generate(assemblyLocation, atd.eccen.Spec.FormID(atd.com.m_TestTypeId), "ShortTitle")
            row.Item("Value") = title & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dt.Rows.Add(row)

            row = dt.NewRow
            row.Item("Name") = "TestName"
            row.Item("Display_Name") = dsDict.Tables("DataAnalysis_Header").Rows(0)("TestName")
            row.Item("Value") = ReportTitle.Generate(assemblyLocation, atd.eccen.Spec.FormID(atd.com.m_TestTypeId), "FullTitle")
            dt.Rows.Add(row)

            row = dt.NewRow
            row.Item("Name") = "Reporter"
            row.Item("Display_Name") = dsDict.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            row.Item("Value") = atd.com.m_AgentName
            dt.Rows.Add(row)

            row = dt.NewRow
            row.Item("Name") = "CreatedDate"
            row.Item("Display_Name") = dsDict.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            row.Item("Value") = Format(Now, "MM/dd/yyyy")
            dt.Rows.Add(row)

            row = dt.NewRow
            row.Item("Name") = "TestDate"
            row.Item("Display_Name") = dsDict.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            row.Item("Value") = atd.com.m_GMTDisplayTestDateTime
            dt.Rows.Add(row)

            row = dt.NewRow
            row.Item("Name") = "AssetName"
            row.Item("Display_Name") = dsDict.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            row.Item("Value") = atd.com.m_AssetName
            dt.Rows.Add(row)

            row = dt.NewRow
            row.Item("Name") = "AssetLocation"
            row.Item("Display_Name") = dsDict.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            row.Item("Value") = atd.com.m_AssetLocation
            dt.Rows.Add(row)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub AddChartInfo()
        Try
            ' Passes the probe setting label's current text into the chart info of dsChartXML.
            _chartingRef.AddChartInfo(atd.eccen.Spec.dsChartXML, "", lblValProbeSetting.Text, "", True)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds a single XYPlot row for the spectrum with an empty Scale. UpdateGraphInfo later fills
    ''' that Scale in row 0.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim dt As DataTable = atd.eccen.Spec.dsChartXML.Tables("GraphInfo")
            Dim row As DataRow

            Dim dsDict As DataSet = _reportRef.getReportLabelDef

            row = dt.NewRow
            row.Item("ShowGraph") = "True"
            row.Item("Name") = "Eccentricity Spectrum"
            row.Item("Type") = "XYPlot"
            row.Item("Displayed_Data") = ""
            row.Item("Scale_Display_Name") = dsDict.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
            row.Item("Scale") = ""
            dt.Rows.Add(row)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateGraphInfo()
        Try
            Dim dt As DataTable = atd.eccen.Spec.dsChartXML.Tables("GraphInfo")
            ' Selection 0 leaves Scale empty, and any other selection stores the combo's item. If
            ' AddGraphInfo has not added row 0 yet, the write fails and the error is swallowed.
            If cboScale.SelectedIndex = 0 Then
                dt.Rows(0).Item("Scale") = ""
            Else
                dt.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Graph Context Menus"

    ''' <summary>
    ''' Gives the form a context menu with "Show Graph Only" unchecked and "Show All" checked, both
    ''' with translated text. A new menu object replaces any earlier one each time this runs.
    ''' </summary>
    Public Sub AddContextMenus()
        Try
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True
            showGraphMenu = New ContextMenu()
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub ctxtMenuRemoveMessage_Click(sender As System.Object, e As System.EventArgs) Handles ctxtMenuRemoveMessage.Click
        DisablePanelMessage()
    End Sub
#End Region


End Class
