' Drives the eccentricity spectrum chart and the grid beside it, and builds the report header
' rows. User actions such as moving the cursor, finding a peak or changing the zoom act on the
' vertical cursor series cLineChart_VLine, and DisplayGridSpectrum then reads the phase values at
' the cursor back into the grid. Chart group indexes, the cursor frequency and the selected point
' are shared through atd.eccen.Spec. _firstAvailableSeries records the first visible phase, which
' labels attach to. Estimating bars runs CalcRotorBars, saves the bar change, then reruns
' CalcEccentricity, which saves again and marks the test unsaved.
Imports ZenroLin.belmemex.emax
Imports belmemex.util

Partial Public Class FormEccenSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    'Chart refs

    'Spec Vertical rod


#Region "Grid Data"
    ''' <summary>
    ''' Column 1 holds the maximum-amplitude values and column 2 the values at the cursor. Row 1 is
    ''' frequency and rows 2 to 4 are phases I1 to I3. Pass initialize only once the atd.eccen
    ''' maxima are loaded. Cursor moves pass False, so only column 2 changes.
    ''' </summary>
    Private Sub DisplayGridSpectrum(ByVal initialize As Boolean)
        Dim sheet As FarPoint.Win.Spread.SheetView = Me.gridSpectrum.ActiveSheet
        'Show the Fault Freq Amp when activated
        'If the program is initializing, these values are not set yet
        If initialize Then
            ' "#.000" always shows three decimals, but with no leading zero below one: 59.8
            ' becomes "59.800" and 0.5 becomes ".500".
            sheet.Cells(1, 1).Text = Format(atd.eccen.MaxAmpFreq1, "#.000")
            sheet.Cells(2, 1).Text = Format(atd.eccen.MaxAmp1, "#.00")
            sheet.Cells(3, 1).Text = Format(atd.eccen.MaxAmp2, "#.00")
            sheet.Cells(4, 1).Text = Format(atd.eccen.MaxAmp3, "#.00")
        End If
        ' FindPoint turns the cursor's X value into a point index. The next lines use that same
        ' index into each phase's Y array, which assumes all three phase series share one X grid.
        atd.eccen.Spec.selectedPoint = ChartDataPoints.FindPoint(atd.eccen.m_xPointData, cLineChart_VLine.X(0), atd.com.m_Mode)
        atd.eccen.Spec.CursorFreq = cLineChart_VLine.X(0)
        sheet.Cells(1, 2).Text = Format(atd.eccen.Spec.CursorFreq, "#.000")
        sheet.Cells(2, 2).Text = Format(cLineChart_I1.Y(atd.eccen.Spec.selectedPoint), "#.00")
        sheet.Cells(3, 2).Text = Format(cLineChart_I2.Y(atd.eccen.Spec.selectedPoint), "#.00")
        sheet.Cells(4, 2).Text = Format(cLineChart_I3.Y(atd.eccen.Spec.selectedPoint), "#.00")

    End Sub
#End Region

#Region "Calculations and Eccentricity"
    ''' <summary>
    ''' The Manual flag is passed through to CalcSpectrumEccenPoints. When that call returns False,
    ''' the GoTo skips to the end, so the function returns Boolean's default, False. Exceptions are
    ''' shown and then rethrown to the caller.
    ''' </summary>
    Private Function CalcEccentricity(Optional ByVal Manual As Boolean = False) As Boolean
        Try
            ' Old peak markers are removed first so that replotting does not stack a second set in
            ' the secondary group.
            RemoveSeriesWithTag(ECCEN_PEAKS_TAG)
            If Me._eccenObj.CalcSpectrumEccenPoints(Manual, False, True) Then
                Me._eccenGraphs.PlotPoints(atd, Me.chart, Me.cboScale.SelectedIndex, Me.ScrollHChart)
                Me.DisplayGridTestDataSpeedAndEccenFreq()
                Dim xlSheet_Grid As FarPoint.Win.Spread.SheetView = Me.gridSpectrum.ActiveSheet
                ' This writes the cursor frequency with two decimals, while DisplayGridSpectrum
                ' writes three. EstimateBars later reads this cell back as the frequency.
                xlSheet_Grid.Cells(1, 2).Value = Format(atd.eccen.Spec.CursorFreq, "#.00")


                ' The eccentricity results are stored, and the test is flagged as unsaved so the
                ' change is not lost.
                Dim DataSave As New SaveEccentricityData(atd)
                DataSave.Update_Eccen_Eccentricity()
                FormControlSharedMethods.setDataSaved(atd, False)
                Return True
            End If

            GoTo ExitCalcEccentricity
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try

ExitCalcEccentricity:

    End Function
#End Region

#Region "Chart"

    ''' <summary>
    ''' Moves every chart label onto the series in _firstAvailableSeries, so that must already be
    ''' set to 0, 1 or 2. Each label's Name holds the index of its data point, converted here to
    ''' Long. The label keeps that same point index but takes its Y value from the newly visible
    ''' phase.
    ''' </summary>
    Private Sub UpdateLabels()
        Dim cts As C1.Win.C1Chart.ChartLabels = Me.chart.ChartLabels
        Dim labelCount As Integer = cts.LabelsCollection.Count
        Dim i As Integer

        ' Labels are shown again first, because ChgSeriesStatus hides them all when no phase is
        ' visible.
        For i = 0 To labelCount - 1
            cts(i).Visible = True
        Next i

        For i = 0 To labelCount - 1
            Dim index As Long = cts(i).Name
            Dim ySpecPoint As Single = Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData(Me._firstAvailableSeries).Y(index)


            cts(i).AttachMethodData.SeriesIndex = _firstAvailableSeries
            cts(i).AttachMethodData.Y = ySpecPoint

        Next

    End Sub

    ''' <summary>
    ''' Zooms the primary group around the current cursor position, then stores the new scale index
    ''' in Spec. It does this only while isFormInitialize is set, so setting the combo during load
    ''' does not trigger it.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        If Me.isFormInitialize Then
            Me._chartZoom.ZoomInOnCursor(Me.chart, Me.cboScale.SelectedIndex, atd.eccen.Spec.chGroup_Prm, atd.eccen.m_xPointData, Me.cLineChart_VLine, atd.com.m_Mode, ScrollHChart)
            atd.eccen.Spec.ScaleIndex = sender.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Scrolls the primary group's X axis to follow the slider, with the same isFormInitialize
    ''' guard as the zoom combo.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If Me.isFormInitialize Then
            Me._chartingRef.SliderScroll(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Prm), Me.ScrollHChart)
        End If
    End Sub

    ''' <summary>
    ''' The five check boxes all route to ChgSeriesStatus, which tells them apart by control Name.
    ''' </summary>
    Private Sub chkI1_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI1.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI2.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI3_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI3.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkAlarms_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlarms.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkVerticle_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVerticle.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    ''' <summary>
    ''' Shows or hides the series for the given check box, along with its legend entry and the
    ''' matching grid row (rows 2 to 4, as written by DisplayGridSpectrum). The cursor check box
    ''' also enables or disables every button that depends on the cursor. Afterwards, labels are
    ''' re-anchored to the first checked phase, taken in I1, I2, I3 order.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Try
            Dim GrdSpec As FarPoint.Win.Spread.SheetView = Me.gridSpectrum.ActiveSheet
            Dim status As Boolean = c.Checked
            Dim display As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hidden
            If status Then display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            Select Case c.Name
                Case "chkI1"
                    Me.cLineChart_I1.Display = display
                    Me.cLinelegend_I1.LegendEntry = status
                    GrdSpec.Rows(2).Visible = status
                Case "chkI2"
                    Me.cLineChart_I2.Display = display
                    Me.cLinelegend_I2.LegendEntry = status
                    GrdSpec.Rows(3).Visible = status
                Case "chkI3"
                    Me.cLineChart_I3.Display = display
                    Me.cLinelegend_I3.LegendEntry = status
                    GrdSpec.Rows(4).Visible = status
                Case "chkAlarms"
                    Me.cLineChart_Alarm.Display = display
                    Me.cLineChart_Alert.Display = display
                Case "chkVerticle"
                    Me.cLineChart_VLine.Display = display
                    Me.cmdAddBoth.Enabled = status
                    Me.cmdAddLabels.Enabled = status
                    Me.cmdAddTables.Enabled = status
                    Me.cmdLeft.Enabled = status
                    Me.cmdRight.Enabled = status
                    Me.cmdFindPeak.Enabled = status
            End Select

            ' UpdateLabels runs only when the first label is attached to a different series, which
            ' avoids rework when an unrelated box changes.
            If Me.chart.ChartLabels.LabelsCollection.Count > 0 Then
                Dim firstLabelSeriesIndex As Integer = Me.chart.ChartLabels(0).AttachMethodData.SeriesIndex
                Select Case True
                    Case Me.chkI1.Checked : Me._firstAvailableSeries = 0
                        If firstLabelSeriesIndex <> 0 Then Me.UpdateLabels()
                    Case Me.chkI2.Checked : Me._firstAvailableSeries = 1
                        If firstLabelSeriesIndex <> 1 Then Me.UpdateLabels()
                    Case Me.chkI3.Checked : Me._firstAvailableSeries = 2
                        If firstLabelSeriesIndex <> 2 Then Me.UpdateLabels()
                    ' With no phase visible, labels are hidden and detached, and -1 makes
                    ' ClearTableLabel do nothing.
                    Case Else : Me._firstAvailableSeries = -1
                        For i As Integer = 0 To Me.chart.ChartLabels.LabelsCollection.Count - 1
                            Me.chart.ChartLabels(i).Visible = False
                            Me.chart.ChartLabels(i).AttachMethodData.SeriesIndex = -1
                        Next
                End Select

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub

    Private Sub cmdRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub

    ''' <summary>
    ''' Only "left" and "right" do anything; "up" and "down" are accepted but ignored. Each move
    ''' shifts the cursor by one step in X. The grid is then refreshed without rewriting the maximum
    ''' columns.
    ''' </summary>
    Private Sub MoveCursor(ByVal Direction As String)
        Try
            Select Case Direction.ToLower
                Case "up"
                Case "down"
                Case "left"
                    Me._chartingRef.MoveMarkerBy(Me.chart, Me.cLineChart_VLine, atd.eccen.Spec.chGroup_Prm, "X", -1)
                Case "right"
                    Me._chartingRef.MoveMarkerBy(Me.chart, Me.cLineChart_VLine, atd.eccen.Spec.chGroup_Prm, "X", 1)
            End Select

            Me.DisplayGridSpectrum(False)
        Catch ex As Exception
            'Exceptions can be cursor likely at end or beginning of screen.
            'Don't display an error
        End Try
    End Sub

    ''' <summary>
    ''' Finds the peak near the cursor using the tolerance chosen in the combo, moves the cursor
    ''' onto that peak, and refreshes the cursor column of the grid.
    ''' </summary>
    Private Sub cmdFindPeak_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click
        Dim newPoint As Double
        Dim _filteredPeaks As C1.Win.C1Chart.ChartDataSeriesCollection
        _filteredPeaks = Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.SeriesList

        ' Tolerance index 0 passes 3, and index 3 passes 6. The peak is searched on the first
        ' series of the group, whichever phases are visible.
        newPoint = Me._chartingRef.GetPeakAtX(_filteredPeaks(0), Me.cLineChart_VLine.X(0), Me.cboTolerance.SelectedIndex + 3)
        Me._chartingRef.MoveVerticle(Me.cLineChart_VLine, newPoint)
        Me.DisplayGridSpectrum(False)
    End Sub

    ''' <summary>
    ''' Draws cross markers at whole multiples of MaxAmpFreq1 within the primary group's X range, on
    ''' the first visible phase. Any earlier harmonic series is removed first, so calling this with
    ''' False only clears them. The new series goes into the secondary group, tagged so
    ''' RemoveSeriesWithTag can find it.
    ''' </summary>
    Private Sub showHarmonics(ByVal show As Boolean)
        Me.RemoveSeriesWithTag(HARMONICS_TAG)
        If show = False Then Exit Sub
        Dim freq As Single
        Dim startF As Double
        Dim endF As Double
        Dim xh As Int64
        Dim chartIndex As Int64
        Dim refSeriesIndex As Integer = -1

        Select Case True
            Case Me.chkI1.Checked : refSeriesIndex = 0
            Case Me.chkI2.Checked : refSeriesIndex = 1
            Case Me.chkI3.Checked : refSeriesIndex = 2
        End Select


        If Not refSeriesIndex = -1 Then
            startF = Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.MinX
            endF = Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.MaxX
            chartIndex = Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.Item(refSeriesIndex).X.Length
            ' vScale maps a frequency to a point index, assuming points are spread evenly from
            ' zero to MaxX. For example, 8192 points with MaxX 500 gives 16.384, so 60 maps to
            ' 983.04, which rounds to index 983 when stored in the Int64.
            Dim vScale As Single = chartIndex / endF

            freq = atd.eccen.MaxAmpFreq1
            ' A zero fundamental would never advance freq, so the loop would never end; leaving
            ' here prevents that.
            If freq = 0 Then Exit Sub
            xh = 0

            Dim ySeries(0) As Single
            Dim xSeries(0) As Single
            Dim isPSeries As Boolean = DataTechType.IsPSeries(atd.com, Me.UI)

            Dim labelSeries As New C1.Win.C1Chart.ChartDataSeries
            Me._xListHarmonics = New List(Of Single)
            Dim roundingXPeak_P_Series As New List(Of Single)
            Try


                Do While (freq <= endF)
                    If freq >= startF Then
                        labelSeries.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                        labelSeries.LegendEntry = False
                        labelSeries.SymbolStyle.Color = Color.LimeGreen
                        labelSeries.SymbolStyle.Size = 16
                        labelSeries.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Cross
                        labelSeries.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.None
                        labelSeries.Tag = HARMONICS_TAG
                        xh = freq * vScale


                        If isPSeries Then
                            ' For P series, indexes at 150 or above are scaled by the fixed
                            ' factor, and the result is rounded back to an integer index.
                            If freq >= 150 Then xh *= 0.99785
                        End If
                        ' Clamping to the last point keeps a harmonic at exactly MaxX from
                        ' indexing past the end of the array.
                        If xh >= chartIndex Then xh = chartIndex - 1


                        ' The marker takes the series' own X and Y at that index, not the computed
                        ' harmonic frequency, so it sits on a real data point.
                        Me._xListHarmonics.Add(Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.Item(refSeriesIndex).X(xh))
                        roundingXPeak_P_Series.Add(Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Prm).ChartData.Item(refSeriesIndex).Y(xh))

                    End If
                    freq += atd.eccen.MaxAmpFreq1
                Loop
                labelSeries.X.CopyDataIn(Me._xListHarmonics.ToArray)
                labelSeries.Y.CopyDataIn(roundingXPeak_P_Series.ToArray)
                Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList.Add(labelSeries)

            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Searches only the secondary group. Matches are collected first and removed afterwards,
    ''' because removing by index during the loop would shift the later items and skip some of them.
    ''' </summary>
    Private Sub RemoveSeriesWithTag(ByVal tagName As String)
        Dim seriesCollection As C1.Win.C1Chart.ChartDataSeriesCollection = Me.chart.ChartGroups(atd.eccen.Spec.chGroup_Sec).ChartData.SeriesList
        Dim trash As List(Of C1.Win.C1Chart.ChartDataSeries)

        Try
            trash = New List(Of C1.Win.C1Chart.ChartDataSeries)
            For i As Integer = 0 To seriesCollection.Count - 1
                If seriesCollection.Item(i).Tag = tagName Then
                    trash.Add(seriesCollection.Item(i))
                End If
            Next
            For Each t As C1.Win.C1Chart.ChartDataSeries In trash
                seriesCollection.Remove(t)
            Next
        Catch e As Exception
            Debug.WriteLine(e.StackTrace)
        End Try
    End Sub

    Private Sub cmdAddTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddTables.Click
        AddTableLabel(True, False)
    End Sub

    Private Sub cmdAddLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddLabels.Click
        AddTableLabel(False, True)
    End Sub

    Private Sub cmdAddBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddBoth.Click
        AddTableLabel(True, True)
    End Sub

    Private Sub cmdClearLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearLabels.Click
        ClearTableLabel(False, True)
    End Sub

    Private Sub cmdClearTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearTables.Click
        ClearTableLabel(True, False)
    End Sub

    Private Sub cmdClearBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearBoth.Click
        ClearTableLabel(True, True)
    End Sub

    ''' <summary>
    ''' Does nothing when no phase is visible. Tables are the grid columns after the first three;
    ''' labels are the chart labels.
    ''' </summary>
    Private Sub ClearTableLabel(ByVal ClearTable As Boolean, ByVal ClearLabel As Boolean)
        If Me._firstAvailableSeries = -1 Then Exit Sub
        If ClearTable Then
            'Clear the user-added columns.  Keep the first three.
            Dim sheet As FarPoint.Win.Spread.SheetView = Me.gridSpectrum.ActiveSheet
            Dim cs As FarPoint.Win.Spread.Columns = sheet.Columns
            Dim total As Int16 = cs.Count
            Dim removeCount As Integer = total - 3
            ' If there are exactly three columns, removeCount is zero and nothing is removed.
            If removeCount <> 0 Then cs.Remove(3, removeCount)

        End If

        If ClearLabel Then
            'Clear the existing labels.
            Dim labels As C1.Win.C1Chart.LabelsCollection = Me.chart.ChartLabels.LabelsCollection
            Dim total As Int16 = labels.Count
            ' Labels are removed from the end backward so that each RemoveAt index stays valid.
            For i As Integer = total - 1 To 0 Step -1
                labels.RemoveAt(i)
            Next

        End If


    End Sub
#End Region

#Region "User Menu"
    ''' <summary>
    ''' Works only when the speed status is Edit. It reads the cursor frequency from grid cell (1,2)
    ''' and asks for confirmation only when a non-zero bar count is already set. Saving the bar
    ''' change happens before CalcEccentricity, which reruns the analysis with the new count.
    ''' </summary>
    Private Sub EstimateBars()

        If Me.atd.eccen.Speed_lc_status = LCStatus.Edit Then
            Dim xlSheet_NamePlate As FarPoint.Win.Spread.SheetView = Me.gridNamePlate.ActiveSheet
            Dim xlSheet_Grid As FarPoint.Win.Spread.SheetView = Me.gridSpectrum.ActiveSheet
            Dim numBars As Integer = Me.CalcRotorBars(xlSheet_Grid.Cells(1, 2).Value, atd.eccen.Speed)
            If atd.eccen.Spec.NPBars <> 0 Then
                Dim msg As String = MultiLang.TranslateFormat("Are you sure you want to change the number of rotor bars for this motor from {0} to {1}?", atd.eccen.Spec.NPBars, numBars)
                If MessageBox.Show(msg, MultiLang.Translate("Change Bar Number"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            Me.atd.eccen.Spec.NPBars = numBars
            Me.updateBarsOnGridData()
            Dim DataSave As New SaveEccentricityData(atd)
            DataSave.Update_Eccen_BarsChanged()
            Me.CalcEccentricity()
            FormControlSharedMethods.setDataSaved(atd, False)
        Else
            InformUser.ProgramError((MultiLang.Translate("You do not have a valid speed. Cannot estimate bars.")), (MultiLang.Translate("Invalid Speed")))

        End If

    End Sub

    ''' <summary>
    ''' Computes (frequency + MaxAmpFreq1) × 60 / Speed, and returns 0 when Speed is zero. For
    ''' example, frequency 1250, MaxAmpFreq1 60 and Speed 1780 give 78600 / 1780 = 44.16, which the
    ''' Integer assignment rounds to 44.
    ''' </summary>
    Private Function CalcRotorBars(ByVal frequency As Double, ByVal Speed As Double) As Integer
        Dim nBar As Integer = 0
        Const min_In_sec As Integer = 60
        If Speed <> 0.0 Then
            nBar = ((frequency + Me.atd.eccen.MaxAmpFreq1) * min_In_sec) / Speed
        End If

        Return nBar
    End Function


#End Region

#Region "ReportSupporting"


    Private Sub DisplayProbeSetting(ByVal updateChartXML As Boolean)

        Try

            If updateChartXML Then
            End If

        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Appends seven Name, Display_Name, Value rows to the ReportInfo table of dsChartXML. Display
    ''' names come from the first row of DataAnalysis_Header. Any exception is swallowed, which can
    ''' leave the table only partly filled.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim dt As DataTable = atd.eccen.Spec.dsChartXML.Tables("ReportInfo")
            Dim dr As DataRow
            Dim dsRptDef As DataSet = Me._reportRef.getReportLabelDef()

            dr = dt.NewRow
            dr("Name") = "Title"
            dr("Display_Name") = dsRptDef.Tables("DataAnalysis_Header").Rows(0)("Title")
            Dim reportTitle As String = Global.Emax.belmemex.emax.ReportTitle.Generate(assemblyLocation, atd.eccen.Spec.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' The title row joins the short report title with the asset name and the displayed
            ' test date and time.
            dr("Value") = reportTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestName"
            dr("Display_Name") = dsRptDef.Tables("DataAnalysis_Header").Rows(0)("TestName")
            dr("Value") = Global.Emax.belmemex.emax.ReportTitle.Generate(assemblyLocation, atd.eccen.Spec.FormID(atd.com.m_TestTypeId), "FullTitle")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "Reporter"
            dr("Display_Name") = dsRptDef.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            dr("Value") = atd.com.m_AgentName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "CreatedDate"
            dr("Display_Name") = dsRptDef.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' CreatedDate is the current local date when the report is built, in month/day/year
            ' form, not the test date.
            dr("Value") = Format(Now(), "MM/dd/yyyy")
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "TestDate"
            dr("Display_Name") = dsRptDef.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            dr("Value") = atd.com.m_GMTDisplayTestDateTime
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetName"
            dr("Display_Name") = dsRptDef.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            dr("Value") = atd.com.m_AssetName
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("Name") = "AssetLocation"
            dr("Display_Name") = dsRptDef.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            dr("Value") = atd.com.m_AssetLocation
            dt.Rows.Add(dr)

        Catch ex As Exception
            'Dont set data saved
        End Try

    End Sub
#End Region
End Class
