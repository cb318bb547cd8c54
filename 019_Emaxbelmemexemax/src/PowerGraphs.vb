' Builds the power-analysis chart views. Each public function fills a Double buffer through
' MfcLibrary.CalcPower, using atd.power's adjusted raw samples and phase settings. It then passes
' the buffer to a plotting method on the charting component, builds the legend, and sets zoom and
' Y-axis annotation format on the same chart. The charting component is looked up once in the
' constructor and shared with the ChartLegend helper. Every function returns True only when it
' reaches its end. Most rethrow errors, while Phasor reports them and returns False.
Option Strict Off
Option Explicit On

Imports ZenroLin.belmemex.emax

Public Class PowerGraphs

    ''' <summary>
    ''' Read only in the constructor, to look up the charting component.
    ''' </summary>
    Dim _refs As ReferenceObjects
    Dim _chartLegend As ChartLegend
    ''' <summary>
    ''' Declared without a type, so every member call on it is resolved at run time under Option
    ''' Strict Off. A wrong method name or argument list fails only when that view is drawn.
    ''' </summary>
    Dim _chartingRef

    ''' <summary>
    ''' The charting component is fetched before ChartLegend is built because the legend is
    ''' constructed around that same reference.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        _refs = refs
        _chartingRef = _refs.GetComponentRef("Charting")
        _chartLegend = New ChartLegend(_chartingRef)
    End Sub

    Public Function FFT(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef chartLegend As C1.Win.C1Chart.C1Chart, ByRef atd As ActiveTestData) As Boolean

        Dim chGroupPrm As Byte = atd.power.Pw_FFT.chGroup_Prm
        Dim chGroupSec As Byte = atd.power.Pw_FFT.chGroup_Sec

        Try

            ' Puts the primary Y axis on the right and the secondary on the left. VCFFT sets the
            ' opposite, so each view sets both axes instead of inheriting what a previous call
            ' left on the chart.
            chart.ChartArea.AxisY.Compass = C1.Win.C1Chart.CompassEnum.East
            chart.ChartArea.AxisY2.Compass = C1.Win.C1Chart.CompassEnum.West

            '
            'Calc the fft
            '
            Dim FFTData() As Double = New Double(CInt(atd.power.SampNum * 3)) {}
            ' The buffer has SampNum*3+1 elements, because a VB array bound is the upper index;
            ' SampNum 1024 gives 3073. The third argument, 4, selects which calculation CalcPower
            ' performs, and each view here passes a different selector.
            Call MfcLibrary.CalcPower(atd.power.m_AdjustedRawData, FFTData, 4, atd.power.PhaseRotationSeq, atd.power.PhaseConfiguration, atd.power.MissingCurrents, atd.power.PhaseAngle, atd.power.SampNum, atd.power.SampFreq, 0, atd.power.BelmemexTechTypeId, 1, Mode.None)

            ' A False from the plotter leaves through Exit Function, which returns the Boolean
            ' default False without setting up cursors or the legend.
            If _chartingRef.GraphPowerFFT(chart, chGroupPrm, FFTData, atd.power.SampNum, atd.power.SampFreq) = False Then
                Exit Function
            End If

            ' Cursors must be set up after the series exist, since GraphPowerFFT has just filled
            ' the primary group.
            Call _chartingRef.InitializeCursors(chart, chGroupPrm, True, False, chGroupPrm, 3, -1)

            Dim chDatasSrs As C1.Win.C1Chart.ChartDataSeriesCollection = chart.ChartGroups(chGroupPrm).ChartData.SeriesList
            ' Series index 3, the fourth series, is made visible after cursor setup. If the group
            ' holds fewer than four series, this throws and the Catch rethrows it.
            chDatasSrs(3).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show

            Call _chartLegend.Create(chart, chartLegend, chGroupPrm, chGroupSec, 3, 0)

            Call _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)


            Return True

        Catch ex As Exception
            ' Rethrows to the caller, so failures are neither reported nor swallowed inside this
            ' class.
            Throw ex
        End Try

    End Function


    Public Function Harmonics(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef chartLegend As C1.Win.C1Chart.C1Chart, ByRef atd As ActiveTestData) As Boolean

        Try

            Dim chGroupPrm As Byte = atd.power.pw_Harm.chGroup_Prm
            Dim chGroupSec As Byte = atd.power.pw_Harm.chGroup_Sec

            Dim loc As Point = chart.Header.Location
            ' Only the X coordinate is reset, and the header keeps its vertical position. Point is
            ' a structure, so the modified copy must be written back to take effect.
            loc.X = 0
            chart.Header.Location = loc

            '
            'Calc the harmonics
            '
            Dim HarmonicsData() As Double = New Double(CInt(atd.power.SampNum * 3 - 1)) {}
            ' Unlike FFT, the upper bound is SampNum*3-1, giving exactly SampNum*3 elements (3072
            ' for SampNum 1024). Selector 5 is used.
            Call MfcLibrary.CalcPower(atd.power.m_AdjustedRawData, HarmonicsData, 5, atd.power.PhaseRotationSeq, atd.power.PhaseConfiguration, atd.power.MissingCurrents, atd.power.PhaseAngle, atd.power.SampNum, atd.power.SampFreq, 0, atd.power.BelmemexTechTypeId, 1, Mode.None)

            If _chartingRef.GraphPowerHarmonics(chart, chGroupPrm, HarmonicsData) = False Then
                Exit Function
            End If


            Call _chartLegend.Create(chart, chartLegend, chGroupPrm, chGroupSec, 4, 0)
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroupPrm), atd.power.pw_Harm.ScaleIndex)
            ' Runs after ChartZoom and centres the X axis on the smallest X value in the primary
            ' group's data.
            Call _chartingRef.CenterAxisOnPoint(chart, chart.ChartGroups(chGroupPrm).ChartData.MinX, chGroupPrm, 0)
            Call _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Function InstantPower(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef chartLegend As C1.Win.C1Chart.C1Chart, ByRef atd As ActiveTestData) As Boolean

        Try

            Dim chGroupPrm As Byte = atd.power.Instant.chGroup_Prm
            Dim chGroupSec As Byte = atd.power.Instant.chGroup_Sec

            Dim IPowerData() As Double = New Double(CInt(atd.power.SampNum * 3)) {}
            ' Same SampNum*3+1 sizing as FFT, with calculation selector 15.
            Call MfcLibrary.CalcPower(atd.power.m_AdjustedRawData, IPowerData, 15, atd.power.PhaseRotationSeq, atd.power.PhaseConfiguration, atd.power.MissingCurrents, atd.power.PhaseAngle, atd.power.SampNum, atd.power.SampFreq, 0, atd.power.BelmemexTechTypeId, 1, Mode.None)

            If _chartingRef.GraphPowerInstantaneousPower(chart, chGroupPrm, IPowerData, atd.power.SampNum, atd.power.SampFreq) = False Then
                Exit Function
            End If


            Call _chartLegend.Create(chart, chartLegend, chGroupPrm, chGroupSec, 3, 0)
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroupPrm), atd.power.Instant.ScaleIndex)
            Call _chartingRef.CenterAxisOnPoint(chart, chart.ChartGroups(chGroupPrm).ChartData.MinX, chGroupPrm, 0)

            '
            'Annotation rotation test
            '
            chart.ChartArea.AxisY.Rotation = C1.Win.C1Chart.RotationEnum.Rotate270
            ' Y annotations are rotated 270 degrees before their format is applied. This is the
            ' only view here that changes the rotation.
            Call _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)


            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Function Phasor(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef chartLegend As C1.Win.C1Chart.C1Chart, ByRef atd As ActiveTestData) As Boolean

        ' Fixed at upper bound 460 (461 elements), independent of SampNum. Slots 0 to 16 are
        ' partly rewritten below.
        Dim PhasorData() As Double = New Double(512 - 1 - 51) {}

        Try

            Dim TDatatype As Integer = atd.power.BelmemexTechTypeId
            ' Type 9 is passed to CalcPower as 8 for the phasor calculation only; the stored
            ' BelmemexTechTypeId is left unchanged.
            If TDatatype = 9 Then
                TDatatype = 8
            End If

            Dim psts As Boolean = MfcLibrary.CalcPower(atd.power.m_AdjustedRawData, PhasorData, 16, atd.power.PhaseRotationSeq, atd.power.PhaseConfiguration, atd.power.MissingCurrents, atd.power.PhaseAngle, CInt(atd.power.SampNum), atd.power.SampFreq, 0, TDatatype, 1, Mode.None)

            ' After CalcPower, the even slots 0 through 16 are overwritten with totals from
            ' atd.power.TD, each chosen by atd.com.vType. VoltLtN and Current totals for sets 1 to
            ' 3 alternate in slots 0 to 10, and the VoltLtL totals fill 12, 14 and 16. The odd
            ' slots keep whatever CalcPower wrote.
            With atd.power.TD
                PhasorData(0) = .m_VoltLtNTotRMS1(atd.com.vType)
                PhasorData(2) = .m_CurrentTotRMS1(atd.com.vType)
                PhasorData(4) = .m_VoltLtNTotRMS2(atd.com.vType)
                PhasorData(6) = .m_CurrentTotRMS2(atd.com.vType)
                PhasorData(8) = .m_VoltLtNTotRMS3(atd.com.vType)
                PhasorData(10) = .m_CurrentTotRMS3(atd.com.vType)
                PhasorData(12) = .m_VoltLtLTotRMS1(atd.com.vType)
                PhasorData(14) = .m_VoltLtLTotRMS2(atd.com.vType)
                PhasorData(16) = .m_VoltLtLTotRMS3(atd.com.vType)
            End With

            ' Arrays are reference types, so DisplayData now refers to this same buffer, and
            ' GraphPhasor reads it back from there.
            atd.power.Phasor.DisplayData = PhasorData

            Dim chGroupPrm As Byte = atd.power.Phasor.chGroup_Prm
            Dim chGroupSec As Byte = atd.power.Phasor.chGroup_Sec

            ' GraphPhasor also receives the adjusted raw data and phase settings. Its result does
            ' not affect this function's return value.
            Call _chartingRef.GraphPhasor(chart, chGroupPrm, atd.power.m_AdjustedRawData, atd.power.Phasor.DisplayData, atd.power.SampNum, atd.power.SampFreq, atd.power.PhaseRotationSeq, atd.power.PhaseConfiguration)

            Call _chartLegend.Create(chart, chartLegend, chGroupPrm, chGroupSec, 9, 0)

            Call _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            ' The only view that reports the error itself and returns False instead of rethrowing.
            Call Debug.DisplayError(ex)
            Return False
        End Try

    End Function


    Public Function TimeDomain(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef chartLegend As C1.Win.C1Chart.C1Chart, ByRef atd As ActiveTestData) As Boolean

        Try

            Dim chGroupPrm As Byte = atd.power.TD.chGroup_Prm
            Dim chGroupSec As Byte = atd.power.TD.chGroup_Sec

            Dim TimeDomainData() As Double = New Double() {}

            ' Replaces the empty array with a fixed upper bound of 512*36 = 18432 (18433
            ' elements), regardless of SampNum.
            ReDim TimeDomainData(CInt(512 * 36))

            ' Selector 1 is used, and the whole buffer is handed to the plotter below.
            Call MfcLibrary.CalcPower(atd.power.m_AdjustedRawData, TimeDomainData, 1, atd.power.PhaseRotationSeq, atd.power.PhaseConfiguration, atd.power.MissingCurrents, atd.power.PhaseAngle, atd.power.SampNum, atd.power.SampFreq, 0, atd.power.BelmemexTechTypeId, 1, Mode.None)


            ' This plotter takes SampFreq but not SampNum, unlike the FFT and instantaneous-power
            ' plotters.
            If _chartingRef.GraphPowerVCTimeDomain(chart, chGroupPrm, TimeDomainData, atd.power.SampFreq) = False Then
                Exit Function
            End If


            ' Legend arguments 3 and 6 match VCFFT's, while FFT and InstantPower pass 3 and 0.
            Call _chartLegend.Create(chart, chartLegend, chGroupPrm, chGroupSec, 3, 6)
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroupPrm), atd.power.TD.ScaleIndex)

            Call _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Function VCFFT(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef chartLegend As C1.Win.C1Chart.C1Chart, ByRef atd As ActiveTestData) As Boolean

        Dim chGroupPrm As Byte = atd.power.vc_FFT.chGroup_Prm
        Dim chGroupSec As Byte = atd.power.vc_FFT.chGroup_Sec

        Try

            chart.ChartArea.AxisY.Compass = C1.Win.C1Chart.CompassEnum.West
            chart.ChartArea.AxisY2.Compass = C1.Win.C1Chart.CompassEnum.East

            '
            'Calc the fft
            '
            Dim FFTData() As Double = New Double(CInt(atd.power.SampNum * 9 / 2)) {}
            ' The bound SampNum*9/2 uses floating division, and CInt rounds halves to even.
            ' SampNum 1024 gives 4608, while 1025 gives 4612.5, which rounds to 4612.
            Call MfcLibrary.CalcPower(atd.power.m_AdjustedRawData, FFTData, 2, atd.power.PhaseRotationSeq, atd.power.PhaseConfiguration, atd.power.MissingCurrents, atd.power.PhaseAngle, atd.power.SampNum, atd.power.SampFreq, 0, atd.power.BelmemexTechTypeId, 1, Mode.None)

            If _chartingRef.GraphPowerVCFFT(chart, chGroupPrm, FFTData, atd.power.SampNum, atd.power.SampFreq) = False Then
                Exit Function
            End If

            Call _chartingRef.InitializeCursors(chart, chGroupPrm, True, False, chGroupPrm, 3, -1)

            Dim chDatasSrs As C1.Win.C1Chart.ChartDataSeriesCollection = chart.ChartGroups(chGroupPrm).ChartData.SeriesList
            ' As in FFT, the fourth series is forced visible after cursor setup, so the group must
            ' hold at least four series.
            chDatasSrs(3).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show

            Call _chartLegend.Create(chart, chartLegend, chGroupPrm, chGroupSec, 3, 6)

            ' Zoom is applied after the legend is created, using the scale index stored for this
            ' view.
            Call _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroupPrm), atd.power.vc_FFT.ScaleIndex)

            Call _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    Public Function VCHarmonics(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef chartLegend As C1.Win.C1Chart.C1Chart, ByRef atd As ActiveTestData) As Boolean

        Try

            Dim chGroupPrm As Byte = atd.power.vc_Harm.chGroup_Prm
            Dim chGroupSec As Byte = atd.power.vc_Harm.chGroup_Sec

            Dim loc As Point = chart.Header.Location
            loc.X = 0
            chart.Header.Location = loc

            '
            'Calc the harmonics
            '
            Dim HarmonicsData() As Double = New Double(459) {}
            ' Fixed 460 elements (upper bound 459), independent of SampNum, with calculation
            ' selector 3.
            Call MfcLibrary.CalcPower(atd.power.m_AdjustedRawData, HarmonicsData, 3, atd.power.PhaseRotationSeq, atd.power.PhaseConfiguration, atd.power.MissingCurrents, atd.power.PhaseAngle, atd.power.SampNum, atd.power.SampFreq, 0, atd.power.BelmemexTechTypeId, 1, Mode.None)

            ' Passes vc_Harm.chGroup_Prm directly, which is the same value held in chGroupPrm.
            If _chartingRef.GraphPowerVCHarmonics(chart, atd.power.vc_Harm.chGroup_Prm, HarmonicsData) = False Then
                Exit Function
            End If

            Call _chartLegend.Create(chart, chartLegend, chGroupPrm, chGroupSec, 9, 0)
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGroupPrm), atd.power.vc_Harm.ScaleIndex)
            ' As in Harmonics, centring follows the zoom and uses the primary group's minimum X.
            Call _chartingRef.CenterAxisOnPoint(chart, chart.ChartGroups(chGroupPrm).ChartData.MinX, chGroupPrm, 0)
            Call _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            ' Rethrown unchanged, so the caller decides how a failed view is reported.
            Throw ex
        End Try

    End Function


End Class
