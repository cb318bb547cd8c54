' Draws rotor-evaluation spectrum and time-domain charts onto C1Chart controls from the data held
' in ActiveTestData. The constructor fetches the "Charting" component once and wraps it in a
' ChartLegend. Both drawing methods then follow the same order: plot through that component, build
' the legend, zoom the X axis and center it, and format the Y-axis labels. Spectrum also places
' the cursor and peak marker at the FP frequency. Exceptions go back to the caller, so True is
' returned only when every step succeeds.
Imports C1.Win.C1Chart
Imports ZenroLin.belmemex.emax

Public Class RotorEvaluationGraphs

    Private _refs As ReferenceObjects
    Private _chartLegend As ChartLegend

    ''' <summary>
    ''' Held as Object, so every call on it is resolved by name at run time rather than checked at
    ''' compile time.
    ''' </summary>
    Private _chartingRef As Object

    Public Sub New(ByRef refs As ReferenceObjects)
        _refs = refs
        _chartingRef = _refs.GetComponentRef("Charting")
        ' Must follow the lookup above, because the legend builds on the charting component just
        ' fetched.
        _chartLegend = New ChartLegend(_chartingRef)
    End Sub

    Public Function Spectrum(ByRef c1_chart As C1Chart,
                             ByRef c1_chart_legend As C1Chart,
                             ByRef atd As ActiveTestData,
                             Optional ByVal show_alarm_line As Boolean = True) As Boolean

        Try

            Dim chGroup_Prm As Byte = atd.RotEval.Spec.chGroup_Prm
            Dim chGroup_Sec As Byte = atd.RotEval.Spec.chGroup_Sec
            ' Indices 6 (prm_speed and peak_freq_index) refer to series positions in the primary
            ' chart group; n_series gives the legend three entries.
            Dim prm_speed As Short = 6
            Dim fp_index As Short = -1
            Dim dbl_fp_index As Single
            Dim peak_freq_index As Short = 6
            Dim n_series As Short = 3

            c1_chart.ChartArea.AxisX.Compass = CompassEnum.North


            CType(_chartingRef, Object).GraphCurrentSpectrum(c1_chart,
                                                             chGroup_Prm,
                                                             atd.RotEval.SampNum,
                                                             atd.RotEval.SampFreq,
                                                             atd.RotEval.m_chartRawData,
                                                             atd.RotEval.Spec.MeanFigure,
                                                             atd.RotEval.Spec.StandardDeviation,
                                                             ,
                                                             show_alarm_line)
            'set axis and axis labels

            If chGroup_Prm = 0 Then
                ' Group 0 uses the standard Y axis on the left and hides AxisY2.
                c1_chart.ChartArea.AxisX.Visible = True
                c1_chart.ChartArea.AxisY.Visible = True
                c1_chart.ChartArea.AxisY.Compass = CompassEnum.West
                c1_chart.ChartArea.AxisY2.Visible = False
                c1_chart.ChartArea.AxisY2.Compass = CompassEnum.East
            Else
                ' For any other group, AxisY2 takes AxisY's title and rotation and moves to the
                ' west side, so the chart looks the same while plotting against the second axis.
                c1_chart.ChartArea.AxisX.Visible = True
                c1_chart.ChartArea.AxisY.Visible = False
                c1_chart.ChartArea.AxisY.Compass = CompassEnum.East
                c1_chart.ChartArea.AxisY2.Text = c1_chart.ChartArea.AxisY.Text
                c1_chart.ChartArea.AxisY2.Rotation = c1_chart.ChartArea.AxisY.Rotation
                c1_chart.ChartArea.AxisY2.Visible = True
                c1_chart.ChartArea.AxisY2.Compass = CompassEnum.West
            End If

            _chartLegend.Create(c1_chart, c1_chart_legend, chGroup_Prm, chGroup_Sec, n_series, 0)

            _chartingRef.InitializeCursors(c1_chart, chGroup_Prm, True, False, chGroup_Prm, prm_speed, fp_index)
            Dim s As ChartDataSeriesCollection = c1_chart.ChartGroups(chGroup_Prm).ChartData.SeriesList
            ' Shows the peak-frequency series, which assumes the primary group holds at least
            ' seven series.
            s(peak_freq_index).Display = SeriesDisplayEnum.Show

            _chartingRef.ChartZoom(c1_chart.ChartArea.AxisX, c1_chart.ChartGroups(chGroup_Prm), atd.RotEval.Spec.ScaleIndex)

            ' Finds the index of the point nearest the FP frequency in the X-point data; that
            ' index then reads the matching X value from series 0.
            dbl_fp_index = ChartDataPoints.FindPoint(CType(atd.RotEval.m_xPointData, Double(,)), atd.RotEval.FPFreq, atd.com.m_Mode)
            Dim x As Single = c1_chart.ChartGroups(chGroup_Prm).ChartData.SeriesList(0).X(dbl_fp_index)
            ' Centering on x comes before MoveToPeak, so the peak search starts from the visible
            ' FP point.
            _chartingRef.CenterAxisOnPoint(c1_chart, x, chGroup_Prm, 0)

            _chartingRef.MoveToPeak(c1_chart, chGroup_Prm, peak_freq_index, x)

            _chartingRef.SetAxisAnnoFormat(c1_chart.ChartArea.AxisY)

            Return True
        Catch ex As Exception

            Throw ex

        End Try

    End Function

    Public Function TimeDomain(ByRef chart As C1Chart, ByRef chartLegend As C1Chart, ByRef atd As ActiveTestData.clsRotorEvaluation) As Boolean

        Try
            Dim chGroup_Prm As Byte = atd.TD.chGroup_Prm
            Dim chGroup_Sec As Byte = atd.TD.chGroup_Sec
            ' Elements 0 to 150 give a 151-value filter buffer, passed with iGetRid = 1 to trim
            ' leading and trailing samples.
            Dim td_filter(150) As Double             'time domain filter removes leading and trailing data points
            Dim s As ChartDataSeriesCollection
            Dim iGetRid As Short = 1


            MfcLibrary.CalcCurrentTimeDomain(atd.m_AdjustedRawData, td_filter, atd.SampNum, iGetRid, Mode.debug)


            ' Plots the same m_AdjustedRawData buffer that CalcCurrentTimeDomain has just
            ' processed.
            _chartingRef.GraphCurrentTimeDomain(chart, chGroup_Prm, atd.m_AdjustedRawData, atd.SampNum, atd.SampFreq)

            s = chart.ChartGroups(chGroup_Prm).ChartData.SeriesList
            _chartLegend.Create(chart, chartLegend, chGroup_Prm, chGroup_Sec, 3, 0)

            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroup_Prm), atd.TD.ScaleIndex)
            ' Centers the X axis on the group's largest X value, which is the end of the time
            ' record.
            _chartingRef.CenterAxisOnPoint(chart, chart.ChartGroups(chGroup_Prm).ChartData.MaxX, chGroup_Prm, 0)

            _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)
            Return True
        Catch ex As Exception

            Throw ex

        End Try

    End Function


End Class
