' Draws the eccentricity charts for a test: a frequency spectrum with labelled peak points, and a
' time-domain current trace. Each public method reads its chart group numbers, scale index and
' point indices from the test data, hands the drawing to the "Charting" component held in
' _chartingRef, and then adjusts axes, legend, cursors and labels on the supplied C1Chart.
' Spectrum calls PlotPoints after the eccentricity calculation succeeds. AddLabelsToPeakPoints
' redraws the same text labels without moving the axis. Exceptions raised inside the methods are
' rethrown to the caller.
Imports System.Windows.Forms
Imports C1.Win.C1Chart
Imports belmemex.util
Imports ZenroLin.belmemex.emax
Imports Emax.belmemex.emax.calculations

Public Class EccentricityGraphs

    ''' <summary>
    ''' _chartingRef has no As clause, so it is an Object and every call made on it is resolved
    ''' late, at run time. _chartLegend shares that same charting component.
    ''' </summary>
    Private _refs As ReferenceObjects, _chartLegend As ChartLegend, _chartingRef

    ''' <summary>
    ''' The charting component is fetched once here by the key "Charting" and reused by every
    ''' method, so refs must already hold that component when the class is built.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        _refs = refs
        _chartingRef = _refs.GetComponentRef("Charting")
        _chartLegend = New ChartLegend(_chartingRef)
    End Sub

#Region "Spectrum"
    ''' <summary>
    ''' Order matters: graph the spectrum, pick the axis for the primary group, build the legend,
    ''' set up cursors, show series 6, run the eccentricity calculation, place the labels, then
    ''' zoom. chartLegend is the separate chart that receives the legend.
    ''' </summary>
    Public Function Spectrum(ByRef chart As C1Chart, ByRef chartLegend As C1Chart,
                             ByRef atd As ActiveTestData) As Boolean

        Try

            Dim chGrpPri As Byte = atd.eccen.Spec.chGroup_Prm
            Dim chGrpSec As Byte = atd.eccen.Spec.chGroup_Sec

            _chartingRef.GraphEccenSpectrum(chart, chGrpPri, atd.eccen.SampNum, atd.eccen.SampFreq,
                                              atd.eccen.m_xPointData, atd.eccen.Spec.MeanFigure,
                                              atd.eccen.Spec.StandardDeviation, atd.eccen.Spec.ChartDataMax,
                                              atd.eccen.Spec.ChartDataMin)

            Dim dataSeriesColl As ChartDataSeriesCollection

            dataSeriesColl = chart.ChartGroups(chGrpPri).ChartData.SeriesList
            ' Group 0 is drawn against the left Y axis, so Y is shown and Y2 hidden. Any other
            ' primary group uses Y2 instead and hides Y.
            If chGrpPri = 0 Then
                chart.ChartArea.AxisY.Visible = True
                chart.ChartArea.AxisY2.Compass = CompassEnum.West
                chart.ChartArea.AxisY2.Visible = False
                chart.ChartArea.AxisY2.Compass = CompassEnum.East
            Else
                chart.ChartArea.AxisY.Visible = False
                chart.ChartArea.AxisY2.Compass = CompassEnum.East
                chart.ChartArea.AxisY2.Visible = True
                chart.ChartArea.AxisY2.Compass = CompassEnum.West
            End If

            _chartLegend.Create(chart, chartLegend, chGrpPri, chGrpSec, 3, 0)
            ' Errors from indexing the axes collection are swallowed here, so a missing axis does
            ' not stop cursors and labels from being set up.
            Try
                With chart.ChartArea.Axes
                    .Item(0).Visible = True : .Item(1).Visible = (chGrpPri = 0) : .Item(2).Visible = (chGrpPri <> 0)
                End With
            Catch ex As Exception

            End Try

            ' Cursors are attached to the primary group and to series 6, which is the series shown
            ' on the next line.
            _chartingRef.InitializeCursors(chart, chGrpPri, True, False, chGrpPri, 6, -1)

            'Add the peak points to the graph
            dataSeriesColl.Item(6).Display = SeriesDisplayEnum.Show

            Dim calcs As New Eccen(_refs, atd)
            ' Peak labels are drawn only when the calculation reports success. Otherwise the
            ' spectrum stays unlabelled, but it is still zoomed below.
            If (calcs.CalcSpectrumEccenPoints(False, False, False)) Then
                PlotPoints(atd, chart, atd.eccen.Spec.ScaleIndex)
            End If

            ' The zoom level comes from the stored Spec.ScaleIndex, so a zoom the user chose
            ' earlier is restored each time the spectrum is redrawn.
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGrpPri), atd.eccen.Spec.ScaleIndex)
            _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Centres the X axis on the eccentricity frequency and adds labels 0 to 8 to the primary
    ''' group. Label 0 is the frequency itself. The odd numbers 1, 3, 5 and 7 are the four side-peak
    ''' frequencies, and the even numbers 2, 4, 6 and 8 are red "X" markers on the same points. Each
    ''' point index is read from atd.eccen.Spec and used as an index into series 0.
    ''' </summary>
    Public Function PlotPoints(ByRef atd As ActiveTestData, chart As C1Chart, ScaleIndex As Short, Optional ByVal ScrollHChart As HScrollBar = Nothing) As Boolean

        Try

            Dim chGrpPri As Byte = atd.eccen.Spec.chGroup_Prm
            Dim chGrpSec As Byte = atd.eccen.Spec.chGroup_Sec
            ' Records the eccentricity point as the selected one before the labels are placed.
            atd.eccen.Spec.selectedPoint = atd.eccen.Spec.EccenFreq_point

            _chartingRef.MoveToPeak(chart, chGrpPri, 6, atd.eccen.EccenFreq)

            'Adjust to the exact frequency within 1 /2 the range
            'The graph is on a log scale but it needs to be
            'positioned on a liner range
            Dim result As Double = chart.ChartArea.AxisX.Max - chart.ChartArea.AxisX.Min
            ' Keeps the current window width but centres it on the eccentricity frequency. For
            ' example, Min 10 and Max 30 give a width of 20, so an EccenFreq of 48 becomes Min 38
            ' and Max 58.
            chart.ChartArea.AxisX.Min = atd.eccen.EccenFreq - result / 2
            chart.ChartArea.AxisX.Max = atd.eccen.EccenFreq + result / 2

            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGrpPri), ScaleIndex, ScrollHChart)

            'Add the peak points to the graph
            Dim X As Single
            Dim Y As Single
            Dim Height As Integer
            Dim Compass As LabelCompassEnum

            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.EccenFreq_point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.EccenFreq_point)
            ' Label height is half of the negated Y value, rounded by Format "#0". For example, Y
            ' = -45.3 gives 22.65, then "23", then 23.
            Height = CType(Format((-Y / 2), "#0"), Integer)
            Compass = LabelCompassEnum.NorthEast
            ' The side is chosen by comparing Y with a third of the series minimum. With MinY =
            ' -90 the threshold is -30, so Y = -20 places the label NorthWest and Y = -50 places
            ' it NorthEast. The same Compass is reused for every side-peak label.
            If (chart.ChartGroups(chGrpPri).ChartData(0).MinY / 3 < Y) Then Compass = LabelCompassEnum.NorthWest
            _chartingRef.AddLabel(chart, chGrpPri, 0, 0, Format(atd.eccen.EccenFreq, "0.000"), atd.eccen.Spec.EccenFreq_point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)
            ' Stores the eccentricity X value with two decimals. For example, 49.876 is stored as
            ' "49.88".
            atd.eccen.Spec.CursorFreq = Format(X, "#.00")
            ' Y still holds the eccentricity point's value here, so all four side-peak labels
            ' share one height, a third of that peak. For Y = -45.3 this gives 15.
            Height = CType(Format((-Y / 3), "#0"), Integer)

            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.NegThirdAmp_Point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.NegThirdAmp_Point)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 1, Format(atd.eccen.Peak1_NegThirdFreq, "0.000"), atd.eccen.Spec.NegThirdAmp_Point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)
            ' The red "X" marks the point itself and takes no height argument, unlike the text
            ' label on the same point.
            _chartingRef.AddLabel(chart, chGrpPri, 0, 2, "X", atd.eccen.Spec.NegThirdAmp_Point, LabelCompassEnum.North, AlignImageEnum.CenterTopTangent,
                            RotationEnum.Rotate0, System.Drawing.Color.Red, True, AttachMethodEnum.DataCoordinate,
                            X, Y)
            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.NegFirstAmp_Point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.NegFirstAmp_Point)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 3, Format(atd.eccen.Peak2_NegFirstFreq, "0.000"), atd.eccen.Spec.NegFirstAmp_Point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 4, "X", atd.eccen.Spec.NegFirstAmp_Point, LabelCompassEnum.North, AlignImageEnum.CenterTopTangent,
                            RotationEnum.Rotate0, System.Drawing.Color.Red, True, AttachMethodEnum.DataCoordinate,
                            X, Y)
            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.PosFirstAmp_Point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.PosFirstAmp_Point)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 5, Format(atd.eccen.Peak3_PosFirstFreq, "0.000"), atd.eccen.Spec.PosFirstAmp_Point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 6, "X", atd.eccen.Spec.PosFirstAmp_Point, LabelCompassEnum.North, AlignImageEnum.CenterTopTangent,
                            RotationEnum.Rotate0, System.Drawing.Color.Red, True, AttachMethodEnum.DataCoordinate,
                            X, Y)
            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.PosThirdAmp_Point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.PosThirdAmp_Point)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 7, Format(atd.eccen.Peak4_PosThirdFreq, "0.000"), atd.eccen.Spec.PosThirdAmp_Point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 8, "X", atd.eccen.Spec.PosThirdAmp_Point, LabelCompassEnum.North, AlignImageEnum.CenterTopTangent,
                            RotationEnum.Rotate0, System.Drawing.Color.Red, True, AttachMethodEnum.DataCoordinate,
                            X, Y)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Repeats the text-label part of PlotPoints, labels 0, 1, 3, 5 and 7 with the same height and
    ''' Compass rules. It does not move the axis, change the selected point, zoom, or add the red
    ''' "X" markers in slots 2, 4, 6 and 8.
    ''' </summary>
    Public Function AddLabelsToPeakPoints(ByRef atd As ActiveTestData, chart As C1Chart) As Boolean

        Try

            Dim chGrpPri As Byte = atd.eccen.Spec.chGroup_Prm
            Dim chGrpSec As Byte = atd.eccen.Spec.chGroup_Sec

            Dim X As Single
            Dim Y As Single
            Dim Height As Integer
            Dim Compass As LabelCompassEnum

            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.EccenFreq_point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.EccenFreq_point)
            Height = CType(Format((-Y / 2), "#0"), Integer)
            Compass = LabelCompassEnum.NorthEast
            If (chart.ChartGroups(chGrpPri).ChartData(0).MinY / 3 < Y) Then Compass = LabelCompassEnum.NorthWest
            _chartingRef.AddLabel(chart, chGrpPri, 0, 0, Format(atd.eccen.EccenFreq, "0.000"), atd.eccen.Spec.EccenFreq_point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)
            ' The cursor frequency is refreshed here too, so a caller that only relabels still
            ' keeps it in step with the eccentricity point.
            atd.eccen.Spec.CursorFreq = Format(X, "#.00")
            Height = CType(Format((-Y / 3), "#0"), Integer)

            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.NegThirdAmp_Point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.NegThirdAmp_Point)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 1, Format(atd.eccen.Peak1_NegThirdFreq, "0.000"), atd.eccen.Spec.NegThirdAmp_Point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)
            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.NegFirstAmp_Point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.NegFirstAmp_Point)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 3, Format(atd.eccen.Peak2_NegFirstFreq, "0.000"), atd.eccen.Spec.NegFirstAmp_Point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)
            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.PosFirstAmp_Point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.PosFirstAmp_Point)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 5, Format(atd.eccen.Peak3_PosFirstFreq, "0.000"), atd.eccen.Spec.PosFirstAmp_Point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)
            X = chart.ChartGroups(chGrpPri).ChartData(0).X(atd.eccen.Spec.PosThirdAmp_Point)
            Y = chart.ChartGroups(chGrpPri).ChartData(0).Y(atd.eccen.Spec.PosThirdAmp_Point)
            _chartingRef.AddLabel(chart, chGrpPri, 0, 7, Format(atd.eccen.Peak4_PosThirdFreq, "0.000"), atd.eccen.Spec.PosThirdAmp_Point, Compass, AlignImageEnum.CenterTopTangent,
                             RotationEnum.Rotate0, System.Drawing.Color.Black, False, AttachMethodEnum.DataCoordinate,
                             X, Y, Height, False)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "Time Domain"
    ''' <summary>
    ''' Unlike Spectrum, this method takes the eccentricity data directly and reads its group
    ''' numbers and zoom level from the TD settings.
    ''' </summary>
    Public Function TimeDomain(ByRef chart As C1Chart, ByRef chartLegend As C1Chart,
                              ByRef atd As ActiveTestData.clsEccentricity) As Boolean

        Try

            Dim chGrpPri As Byte = atd.TD.chGroup_Prm
            Dim chGrpSec As Byte = atd.TD.chGroup_Sec

            ' VB array bounds are inclusive, so this buffer has 151 elements, indices 0 to 150.
            Dim rawDCFilteredCurr(150) As Double

            ' Returns the load variation as a percentage. The flag 1 and Mode.Eccen are passed
            ' through unchanged.
            Dim percentVar As Double = MfcLibrary.CalcCurrentTimeDomain(atd.m_AdjustedRawData, rawDCFilteredCurr, atd.SampNum, 1, Mode.Eccen)

            ' Only a value strictly above 20.0 triggers the warning, and the graph is still drawn
            ' afterwards. A value of exactly 20 gives no warning.
            If (percentVar > 20.0) Then

                InformUser.Warning(MultiLang.Translate("Load variation exceedes 20 percent, spectrum is possibly distorted"),
                                   MultiLang.Translate("Warning"))

            End If

            ' The time-domain chart plots m_AdjustedRawData, the same array passed to the
            ' variation calculation above.
            _chartingRef.GraphCurrentTimeDomain(chart, chGrpPri, atd.m_AdjustedRawData, atd.SampNum, atd.SampFreq)
            Dim dataSeriesColl As ChartDataSeriesCollection

            dataSeriesColl = chart.ChartGroups(chGrpPri).ChartData.SeriesList

            _chartLegend.Create(chart, chartLegend, chGrpPri, chGrpSec, 3, 0)
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(chGrpPri), atd.TD.ScaleIndex)
            ' After zooming, the X axis is centred on the largest X value in the primary group's
            ' data.
            _chartingRef.CenterAxisOnPoint(chart, chart.ChartGroups(chGrpPri).ChartData.MaxX, chGrpPri, 0)
            _chartingRef.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            Return True

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
