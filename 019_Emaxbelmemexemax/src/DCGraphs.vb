Option Explicit On 

Imports C1.Win.C1Chart
Imports ZenroLin.belmemex.emax

''' <summary>
''' Draws the DC motor test charts. Each public method returns True once the chart is drawn, and
''' any exception is rethrown to the caller. Only PowerTimeDomain can return False.
''' </summary>
Public Class DCGraphs

    Private _refs As ReferenceObjects
    Private _chartLegend As ChartLegend
    ''' <summary>
    ''' This is typed As Object, so every call on it is late bound and resolved at run time. A
    ''' misspelled method name or a wrong argument count fails only when that line runs.
    ''' </summary>
    Private _chartingRef As Object

    Public Sub New(ByRef refs As ReferenceObjects)
        _refs = refs
        ' The legend helper receives the same Charting component reference as the graph calls.
        _chartingRef = _refs.GetComponentRef("Charting")
        _chartLegend = New ChartLegend(_chartingRef)
    End Sub

#Region "DCGraphs"

    ''' <summary>
    ''' Graphs the Current Spectrum of a DC Motor Test
    ''' </summary>
    ''' <param name="chart"></param>
    ''' <param name="chartLegend"></param>
    ''' <param name="atd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CurrentSpectrum(ByRef chart As C1Chart, ByRef chartLegend As C1Chart, ByRef atd As ActiveTestData) As Boolean

        Try
            Dim ChGroupDisp As Byte = atd.RotEval.Spec.chGroup_Prm
            Dim ChGroupInspect As Byte = atd.RotEval.Spec.chGroup_Sec
            chart.ChartArea.AxisX.Compass = CompassEnum.South

            _chartingRef.GraphDCCurrentSpectrum(chart, ChGroupDisp, atd.RotEval.SampNum, atd.RotEval.SampFreq, atd.RotEval.m_chartRawData,
               atd.RotEval.Spec.MeanFigure, atd.RotEval.Spec.StandardDeviation)

            ' The series list is read after GraphDCCurrentSpectrum has filled the group.
            ' Series index 4 must exist when it is hidden below, or the exception reaches the
            ' caller.
            Dim FrmSer As ChartDataSeriesCollection = chart.ChartGroups(ChGroupDisp).ChartData.SeriesList

            ' Make the Prim Y axis visible and secondary axis invisible to start with when switching back from Detail or Word Report
            If ChGroupDisp = 0 Then
                chart.ChartArea.AxisY.Visible = True
                chart.ChartArea.AxisY2.Compass = CompassEnum.East
                chart.ChartArea.AxisY2.Visible = False
                chart.ChartArea.AxisY2.Compass = CompassEnum.West
            Else
                chart.ChartArea.AxisY.Visible = False
                chart.ChartArea.AxisY2.Compass = CompassEnum.West
                chart.ChartArea.AxisY2.Visible = True
                chart.ChartArea.AxisY2.Compass = CompassEnum.East
            End If


            _chartLegend.Create(chart, chartLegend, ChGroupDisp, ChGroupInspect, 1, 0)

            'initialize cursors to defaults for imported data
            _chartingRef.InitializeCursors(chart, ChGroupDisp, True, False, ChGroupDisp, 4, -1)

            ' Set the Absolute Phase invisible in the current FFT
            FrmSer(4).Display = 0

            'set the default zoom scale
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(ChGroupDisp), atd.RotEval.Spec.ScaleIndex)

            'move to running speed
            _chartingRef.CenterAxisOnPoint(chart, atd.RotEval.FPFreq, ChGroupDisp, 0)
            ' This runs after CenterAxisOnPoint, so the peak search starts from the view
            ' already centred on FPFreq.
            _chartingRef.MoveToPeak(chart, ChGroupDisp, 4, atd.RotEval.FPFreq)

            'set annotation format
            _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Report variant of CurrentSpectrum. It always zooms at scale index 0 and does not centre
    ''' on the running speed or move to the peak, so the report shows the default view.
    ''' </summary>
    Public Function CurrentSpectrumForDetaildAndWordReport(ByRef chart As C1Chart, ByRef chartLegend As C1Chart, ByRef atd As ActiveTestData) As Boolean

        Try
            Dim ChGroupDisp As Byte = atd.RotEval.Spec.chGroup_Prm
            Dim ChGroupInspect As Byte = atd.RotEval.Spec.chGroup_Sec
            chart.ChartArea.AxisX.Compass = CompassEnum.South

            _chartingRef.GraphDCCurrentSpectrum(chart, ChGroupDisp, atd.RotEval.SampNum, atd.RotEval.SampFreq, atd.RotEval.m_chartRawData,
               atd.RotEval.Spec.MeanFigure, atd.RotEval.Spec.StandardDeviation)

            Dim FrmSer As ChartDataSeriesCollection = chart.ChartGroups(ChGroupDisp).ChartData.SeriesList

            ' Make the Prim Y axis visible and secondary axis invisible to start with when switching back from Detail or Word Report
            If ChGroupDisp = 0 Then
                chart.ChartArea.AxisY.Visible = True
                chart.ChartArea.AxisY2.Compass = CompassEnum.East
                chart.ChartArea.AxisY2.Visible = False
                chart.ChartArea.AxisY2.Compass = CompassEnum.West
            Else
                chart.ChartArea.AxisY.Visible = False
                chart.ChartArea.AxisY2.Compass = CompassEnum.West
                chart.ChartArea.AxisY2.Visible = True
                chart.ChartArea.AxisY2.Compass = CompassEnum.East
            End If


            _chartLegend.Create(chart, chartLegend, ChGroupDisp, ChGroupInspect, 1, 0)

            'initialize cursors to defaults for imported data
            _chartingRef.InitializeCursors(chart, ChGroupDisp, True, False, ChGroupDisp, 4, -1)


            ' Set the Absolute Phase invisible in the current FFT
            FrmSer(4).Display = 0


            'set the default zoom scale
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(ChGroupDisp), 0)

            'set annotation format
            _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Graphs the Power Time Domain of a DC Motor test
    ''' </summary>
    ''' <param name="chart"></param>
    ''' <param name="chartLegend"></param>
    ''' <param name="atd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PowerTimeDomain(ByRef chart As C1Chart, ByRef chartLegend As C1Chart, ByRef atd As ActiveTestData) As Boolean

        Try
            Dim chGroupDisp As Byte = atd.power.TD.chGroup_Prm
            Dim chGroupInspect As Byte = atd.power.TD.chGroup_Sec

            'Create power data
            Dim dPwr(18432) As Double
            ' dPwr is declared with upper bound 18432, so it holds 18433 values. It is passed
            ' to CalcPower and then graphed.
            MfcLibrary.CalcPower(atd.power.m_AdjustedRawData, dPwr, 1, atd.power.PhaseRotationSeq, atd.power.PhaseConfiguration, atd.power.MissingCurrents, atd.power.PhaseAngle, atd.power.SampNum, atd.power.SampFreq, 0, atd.power.BelmemexTechTypeId, 2, Mode.Normal)


            'graph the power time domain
            If _chartingRef.GraphDCPowerTimeDomain(chart, chGroupDisp, dPwr) = False Then
                ' Exit Function leaves the Boolean result at its default of False. The legend,
                ' zoom and axis format are then skipped, and the caller sees False for a test
                ' without power data.
                Exit Function 'If test does not have PWR, GraphDCPowerTimeDomain returns False
            End If

            _chartLegend.Create(chart, chartLegend, chGroupDisp, chGroupInspect, 2, 1)

            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroupDisp), atd.power.TD.ScaleIndex)

            'set annotation format
            _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Graphs the Current Time Domain of a DC Motor Test
    ''' </summary>
    ''' <param name="chart"></param>
    ''' <param name="chartLegend"></param>
    ''' <param name="atd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CurrentTimeDomain(ByRef chart As C1Chart, ByRef chartLegend As C1Chart, ByRef atd As ActiveTestData) As Boolean

        Try

            Dim ChGroupDisp As Byte = atd.RotEval.TD.chGroup_Prm
            Dim ChGroupInspect As Byte = atd.RotEval.TD.chGroup_Sec

            Dim dCurr(150) As Double
            MfcLibrary.CalcCurrentTimeDomain(atd.RotEval.m_AdjustedRawData, dCurr, atd.RotEval.SampNum, 2, Mode.Normal)

            _chartingRef.GraphDCCurrentTimeDomain(chart, ChGroupDisp, atd.RotEval.m_AdjustedRawData, atd.RotEval.SampNum, atd.RotEval.SampFreq)
            Dim FrmSer As ChartDataSeriesCollection = chart.ChartGroups(ChGroupDisp).ChartData.SeriesList

            _chartLegend.Create(chart, chartLegend, ChGroupDisp, ChGroupInspect, 1, 0)

            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(ChGroupDisp), atd.RotEval.TD.ScaleIndex)

            ' MaxX is the largest X in the display group, so the axis is centred on the end of
            ' the waveform rather than a feature frequency.
            _chartingRef.CenterAxisOnPoint(chart, chart.ChartGroups(ChGroupDisp).ChartData.MaxX, ChGroupDisp, 0)


            ' The minor unit is half the major unit (3.1 / 2 = 1.55), which puts one minor
            ' tick between each pair of major ticks. These are set after ChartZoom and before
            ' the annotation format is applied.
            chart.ChartArea.AxisY.UnitMajor = 3.1
            chart.ChartArea.AxisY.UnitMinor = 1.55
            'set annotation format
            _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)
            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
