' Rescales the data of a voltage/current FFT chart and a harmonics chart between linear and
' decibel values, then resets the axis ranges to fit the new values. The ConvertAnd… routines
' overwrite Y values in place in fixed series of two chart groups, whose indices come from
' ActiveTestData, and retitle the axes. They then hand off to ReplotChart or ReplotHarmonicsChart,
' which derive axis Min and Max from the converted data and call formatting methods on the
' late-bound "Charting" component. Each conversion acts on whatever values the chart currently
' holds, so calling the same conversion twice in a row converts values that were already
' converted. DataConverter separately packs inrush raw data into four bytes per value in reversed
' byte order.
Option Explicit On

Imports Emax.ZenroLin.common
Imports Emax.ZenroLin.belmemex.emax
Imports C1.Win.C1Chart
Imports belmemex.util
Imports System.Math

Imports Emax.belmemex.util
''' <summary>
''' Shared helpers only; all state lives in the C1Chart passed in and in the group indices held by
''' ActiveTestData.
''' </summary>
Public Class VCFFTChartPlotting

    ''' <summary>
    ''' convert plotted data to linear voltage and current
    ''' </summary>
    ''' <param name="ch"></param>
    ''' <remarks></remarks>
    Public Shared Sub ConvertAndPlotLinear(ByRef ATD As ActiveTestData, ByVal ch As C1Chart)

        ' Converts every Y of series 0-2 of the primary group and series 0-5 of the secondary
        ' group, relabels both Y axes, moves the X axis to the bottom and replots in mode 1. The
        ' groups must hold at least that many series, or Item fails.
        Dim j As Long ' index for data arrays
        Dim k As Integer ' index for number of series
        Dim sdc As ChartDataSeriesCollection

        'convert voltage series
        sdc = ch.ChartGroups.Item(ATD.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
        k = 0

        For k = 0 To 2
            For j = 0 To sdc.Item(k).Length - 1
                ' Each point is passed with the factor 20 and the current mode, and the result
                ' replaces it, so the chart keeps no copy of the prior values.
                sdc.Item(k).Y(j) = ConvertToLinearVC(CDbl(sdc.Item(k).Y(j)), 20, ATD.com.m_Mode)
            Next

        Next

        'convert current series
        sdc = ch.ChartGroups.Item(ATD.power.vc_FFT.chGroup_Sec).ChartData.SeriesList
        k = 0

        For k = 0 To 5
            For j = 0 To sdc.Item(k).Length - 1
                sdc.Item(k).Y(j) = ConvertToLinearVC(CDbl(sdc.Item(k).Y(j)), 20, ATD.com.m_Mode)
            Next
        Next

        'change axes titles
        ch.ChartArea.Axes.Item(ATD.power.vc_FFT.chGroup_Prm + 1).Text = MultiLang.Translate("Current (A)")
        ' The axis index is the group index plus one because Axes item 0 is the X axis (see the
        ' horizontal-axis block in ReplotChart).
        ch.ChartArea.Axes.Item(ATD.power.vc_FFT.chGroup_Sec + 1).Text = MultiLang.Translate("Voltage (V)")

         With ch.ChartArea.AxisX
            .Compass = CompassEnum.South
        End With

        'now re-plot Chart in linear scale
        ReplotChart(ATD, ch, 1)

    End Sub
    ''' <summary>
    ''' re-plot Chart in linear scale
    ''' </summary>
    ''' <param name="atd"></param>
    ''' <param name="ch"></param>
    ''' <remarks></remarks>
    Public Shared Sub ReplotChart(ByRef atd As ActiveTestData, ByVal ch As C1Chart, ByVal PlotMode As Integer)

        Dim tpForm As Object

        Dim sdc1 As ChartDataSeriesCollection
        Dim sdc2 As ChartDataSeriesCollection
        Dim axisprm As C1.Win.C1Chart.Axis
        Dim axissec As C1.Win.C1Chart.Axis
        Dim k As Integer
        Dim min As Double, max As Double
        Dim ds As ChartDataSeries

        ' tpForm is typed Object, so MatchYScales and SetAxisAnnoFormat below are resolved at run
        ' time and fail only when reached.
        tpForm = atd.GetUIRef.getComponentRef("Charting")

        'set axes
        'now re-plot chart
        sdc1 = ch.ChartGroups.Item(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
        sdc2 = ch.ChartGroups.Item(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList

        ' Axis objects are fetched once; the range assignments below go through these references.
        axisprm = ch.ChartArea.Axes.Item(atd.power.vc_FFT.chGroup_Prm + 1)
        axissec = ch.ChartArea.Axes.Item(atd.power.vc_FFT.chGroup_Sec + 1)

        'set vertical axes
        If PlotMode = 1 Then
            Dim maxY As Double
            ' Mode 1 takes the Y minimum from series 0 only, but the maximum over every series,
            ' with 10% headroom; e.g. peaks of 40 and 50 give a Max of 55.
            maxY = sdc1.Item(0).MaxY
            axisprm.Min = sdc1.Item(0).MinY
            For k = 0 To sdc1.Count - 1
                If maxY < sdc1.Item(k).MaxY Then
                    maxY = sdc1.Item(k).MaxY
                End If
            Next
            axisprm.Max = maxY + maxY * 0.1
            axissec.Min = sdc2.Item(0).MinY

            maxY = sdc2.Item(0).MaxY
            For k = 0 To sdc2.Count - 1
                If maxY < sdc2.Item(k).MaxY Then
                    maxY = sdc2.Item(k).MaxY
                End If
            Next
            axissec.Max = maxY + maxY * 0.1
        Else
            ' In the dB mode only series 0's maximum is used here.
            axisprm.Max = sdc1.Item(0).MaxY
            axissec.Max = sdc2.Item(0).MaxY
        End If

        'set horizontal axes
        With ch.ChartArea.Axes
            ' The X range is taken from the secondary group's data and applies to the shared X
            ' axis.
            .Item(0).Min = ch.ChartGroups.Item(atd.power.vc_FFT.chGroup_Sec).ChartData.MinX
            .Item(0).Max = ch.ChartGroups.Item(atd.power.vc_FFT.chGroup_Sec).ChartData.MaxX
        End With

        ' Scans series 0-5 of the secondary group for the lowest MinY and highest MaxY; these
        ' replace the secondary axis range set above.
        For k = 0 To 5
            ds = ch.ChartGroups.Item(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList.Item(k)
            If k = 0 Then
                min = ds.MinY
                max = ds.MaxY
            Else
                If min > ds.MinY Then
                    min = ds.MinY
                End If
                If max < ds.MaxY Then
                    max = ds.MaxY
                End If
            End If
            ds = Nothing
        Next

        ' The branch only chooses which bound is assigned first, based on whether the new minimum
        ' lies above the current maximum; both paths end with the range min..max.
        If min > axissec.Max Then
            axissec.Min = min
            axissec.Max = max
        Else
            axissec.Max = max
            axissec.Min = min
        End If

        ' min and max are reused for the primary group's series 0-2, and they keep these values
        ' for the reference line below.
        For k = 0 To 2
            ds = ch.ChartGroups.Item(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList.Item(k)
            If k = 0 Then
                min = ds.MinY
                max = ds.MaxY
            Else
                If min > ds.MinY Then
                    min = ds.MinY
                End If
                If max < ds.MaxY Then
                    max = ds.MaxY
                End If
            End If
            ds = Nothing
        Next

        If min > axisprm.Max Then
            axisprm.Min = min
            axisprm.Max = max
        Else
            axisprm.Max = max
            axisprm.Min = min
        End If

        'plot the reference line
        ds = ch.ChartGroups.Item(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList.Item(3)
        ' The reference line is a two-point vertical segment at half the primary series 0 X span;
        ' e.g. MaxX 1000 puts it at X 500, running from the primary min to max.
        ds.X(0) = sdc1.Item(0).MaxX / 2
        ds.X(1) = ds.X(0)
        ds.Y(0) = min
        ds.Y(1) = max

        ' Y scales are matched and annotation formats applied only after all ranges are final.
        tpForm.MatchYScales(ch)
        tpForm.SetAxisAnnoFormat(ch.ChartArea.AxisX)
        tpForm.SetAxisAnnoFormat(ch.ChartArea.AxisY)
        tpForm.SetAxisAnnoFormat(ch.ChartArea.AxisY2)

    End Sub

    ''' <summary>
    ''' Same in-place pass as ConvertAndPlotLinear, but converts to decibels without the mode
    ''' argument and replots in mode 2.
    ''' </summary>
    Public Shared Sub ConvertAndPlotDB(ByRef ATD As ActiveTestData, ByVal ch As C1Chart)
        ' Any exception is passed to Debug.DisplayError and not rethrown, so a partly converted
        ' chart can remain.
        Try
            Dim i As Long ' index for data arrays
            Dim k As Integer ' index for number of series
            Dim sdc As ChartDataSeriesCollection

            'convert voltage series
            sdc = ch.ChartGroups.Item(ATD.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
            k = 0

            For k = 0 To 2
                For i = 0 To sdc.Item(k).Length - 1
                    ' Uses the same factor of 20 as the linear conversion.
                    sdc.Item(k).Y(i) = ConvertToDecibelVC(CDbl(sdc.Item(k).Y(i)), 20)
                Next

            Next

            'convert current series
            sdc = ch.ChartGroups.Item(ATD.power.vc_FFT.chGroup_Sec).ChartData.SeriesList

            For k = 0 To 5
                For i = 0 To sdc.Item(k).Length - 1
                    sdc.Item(k).Y(i) = ConvertToDecibelVC(CDbl(sdc.Item(k).Y(i)), 20)
                Next
            Next

            'change axes titles
            ch.ChartArea.Axes.Item(ATD.power.vc_FFT.chGroup_Prm + 1).Text = MultiLang.Translate("Current (dB)")
            ch.ChartArea.Axes.Item(ATD.power.vc_FFT.chGroup_Sec + 1).Text = MultiLang.Translate("Voltage (dB)")

            'now re-plot Chart in dB scale
            ReplotChart(ATD, ch, 2)
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")

        End Try

    End Sub

    ''' <summary>
    ''' This subroutine adjusts the chart axes
    ''' </summary>
    ''' <param name="ATD"></param>
    ''' <param name="ch"></param>
    ''' <param name="plotmode"></param>
    ''' <remarks></remarks>
    Public Shared Sub ReplotHarmonicsChart(ByRef ATD As ActiveTestData, ByVal ch As C1Chart, ByVal plotmode As Short)

        Dim tpForm As Object

        Dim gd1 As ChartData
        Dim axisy As Axis

        Dim axisx As Axis
        Dim k As Integer
        Dim hd As Boolean

        Try
            ' Works on the harmonics group from pw_Harm, not vc_Harm, so callers must keep these
            ' group indices in step.
            tpForm = ATD.GetUIRef.getComponentRef("Charting")
            gd1 = ch.ChartGroups.Item(ATD.power.pw_Harm.chGroup_Prm).ChartData
            axisy = ch.ChartArea.Axes.Item(ATD.power.pw_Harm.chGroup_Prm + 1)
            axisx = ch.ChartArea.AxisX

            'do not execute if all series are hidden (which should not happen but it does)
            For k = 0 To 8
                ' Only series 0-8 are checked; one shown series is enough to continue.
                If gd1.SeriesList.Item(k).Display = SeriesDisplayEnum.Show Then
                    hd = True
                End If
            Next
            If hd = False Then Exit Sub

            Dim mx As Double
            Dim mn As Double

            ' In mode 1 the range spans all series in the group with 10% headroom on the top; e.g.
            ' MinY 0 and MaxY 80 give 0 to 88.
            If plotmode = 1 Then
                mx = gd1.MaxY
                mn = gd1.MinY
                mx = mx + mx * 0.1
                If mx < axisy.Min Then
                    axisy.Min = mn
                    axisy.Max = mx
                Else
                    axisy.Max = mx
                    axisy.Min = mn
                End If
            Else
                ' In mode 2 the X axis runs from 0 to the data's MaxX; the order of the two
                ' assignments depends on the current Min, as in ReplotChart.
                If gd1.MaxX < axisx.Min Then
                    axisx.Min = 0
                    axisx.Max = gd1.MaxX
                Else
                    axisx.Max = gd1.MaxX
                    axisx.Min = 0
                End If

                'set y axes
                If gd1.MaxY < axisy.Min Then
                    axisy.Min = gd1.MinY
                    axisy.Max = gd1.MaxY
                Else
                    axisy.Max = gd1.MaxY
                    axisy.Min = gd1.MinY
                End If
            End If

            ' Annotation formats are refreshed after ranges change; an exception here is also
            ' swallowed by the handler below.
            tpForm.SetAxisAnnoFormat(axisx)
            tpForm.SetAxisAnnoFormat(axisy)

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try

    End Sub
End Class

''' <summary>
''' Switches the harmonics chart between a percent-of-fundamental view and a dB view by transforming
''' the same series values in place.
''' </summary>
Public Class VCHarmonicsChartPlotting
    Public Shared Sub vcHarmonics_ConvertAndPlotLinear(ByRef ATD As ActiveTestData, ByVal ch As C1Chart, ByVal isInitialized As Boolean)
        Try
            Dim k As Integer
            Dim j As Long
            Dim sdc As ChartDataSeriesCollection

            'Note: the "isInitialized" boolean is to prevent some code from execute
            ' when the form is loading

            If isInitialized = True Then
                ' Point 51's X is moved before the values are transformed; see
                ' vcHarmonics_ChangeMinXForDisplay.
                vcHarmonics_ChangeMinXForDisplay(ATD, ch, 1)
                sdc = ch.ChartGroups.Item(ATD.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
                ' For each of series 0-8, point 0 is left untouched and point 1 is treated as the
                ' fundamental.
                For k = 0 To 8
                    'calculate % of fundamental
                    For j = 1 To sdc.Item(k).Length - 1
                        sdc.Item(k).Y(j) = ConvertToLinearVC(CDbl(sdc.Item(k).Y(j)), 20, ATD.com.m_Mode)
                    Next

                    ' Percentages must be computed while point 1 still holds the fundamental,
                    ' before it is scaled down on the next step; e.g. fundamental 200 and harmonic
                    ' 10 give 5.
                    For j = 2 To sdc.Item(k).Length - 1
                        sdc.Item(k).Y(j) = sdc.Item(k).Y(j) / sdc.Item(k).Y(1) * 100
                    Next

                    ' The fundamental is kept as value/10000 (200 becomes 0.02) so the dB
                    ' conversion can restore it exactly.
                    sdc.Item(k).Y(1) = sdc.Item(k).Y(1) / 10000
                Next
            End If

            ' The axes are replotted even when isInitialized is False; only the data transform is
            ' skipped.
            VCFFTChartPlotting.ReplotHarmonicsChart(ATD, ch, 1)

            With ch.ChartArea.AxisX
                .Compass = CompassEnum.South
            End With

            ch.ChartArea.AxisX.Text = MultiLang.Translate("Harmonic Number")
            ch.ChartArea.AxisY.Text = MultiLang.Translate("% Of Fundemental")

            'change header
            ch.Header.Compass = CompassEnum.North
            ch.Header.Text = MultiLang.Translate("Voltage and Current % of Fundamental")


        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try

    End Sub
    ''' <summary>
    ''' Reverses vcHarmonics_ConvertAndPlotLinear step by step, then converts to dB, so it expects
    ''' the chart to be in the percent view.
    ''' </summary>
    Public Shared Sub vcHarmonics_ConvertAndPlotDB(ByRef atd As ActiveTestData, ByVal ch As C1Chart, ByVal isInitialized As Boolean)

        Try
            If isInitialized = True Then
                vcHarmonics_ChangeMinXForDisplay(atd, ch, 2)

                Dim k As Integer
                Dim j As Long

                'calculate % amp and phase for all but harmonic order 1.0
                'dim the sc so don't have to type so much text ...
                Dim sdc As ChartDataSeriesCollection
                sdc = ch.ChartGroups.Item(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
                'begin math, loop for voltage waveforms in dB amp and log phase
                For k = 0 To 8

                    'to dB and log(phase)
                    sdc.Item(k).Y(1) = (sdc.Item(k).Y(1) * 10000)
                    ' Runs after point 1 is multiplied back by 10000; e.g. 5% with a restored
                    ' fundamental of 200 gives back 10.
                    For j = 2 To sdc.Item(k).Length - 1
                        sdc.Item(k).Y(j) = (sdc.Item(k).Y(j) * sdc.Item(k).Y(1)) / 100
                    Next

                    For j = 1 To sdc.Item(k).Length - 1
                        ' Runs only once every point holds an amplitude again, fundamental
                        ' included.
                        sdc.Item(k).Y(j) = ConvertToDecibelVC(CDbl(sdc.Item(k).Y(j)), 20)
                    Next
                Next
            End If

            VCFFTChartPlotting.ReplotHarmonicsChart(atd, ch, 2)

            With ch.ChartArea.AxisX
                .Compass = CompassEnum.North
            End With

            ch.ChartArea.AxisX.Text = MultiLang.Translate("Harmonic Number")

            'change header
            ch.Header.Compass = CompassEnum.South
            ch.Header.Text = MultiLang.Translate("Voltage and Current (dB)")

            'modify the Y axis min
            With ch.ChartArea
                ' Fixes the dB Y range at -120 to 60, overriding what ReplotHarmonicsChart set;
                ' the test only chooses which bound is assigned first.
                If 60 < .AxisY.Min Then
                    .AxisY.Min = -120
                    .AxisY.Max = 60
                Else
                    .AxisY.Max = 60
                    .AxisY.Min = -120
                End If
            End With

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try

    End Sub

    ''' <summary>
    ''' Sets the X of point index 51 in every series of the vc_Harm group to 1.5 for mode 2 and 0.5
    ''' otherwise; each series needs at least 52 points.
    ''' </summary>
    Private Shared Sub vcHarmonics_ChangeMinXForDisplay(ByRef ATD As ActiveTestData, ByVal ch As C1Chart, ByVal plotmode As Short)
        Dim x As Single
        Dim k As Short

        If plotmode = 2 Then
            x = 1.5

        Else
            x = 0.5
        End If

        'dim the gd so don't have to type so much text ...
        Dim gd As ChartData
        gd = ch.ChartGroups.Item(ATD.power.vc_Harm.chGroup_Prm).ChartData

        For k = 0 To gd.SeriesList.Count - 1
            gd.SeriesList.Item(k).X(51) = x
        Next
    End Sub

End Class
''' <summary>
''' Byte packing for inrush raw data, independent of the chart code above.
''' </summary>
Public Class DataConverter
    Public Shared Function ConvertAtdArrayToBinary(ByVal atd As ActiveTestData) As Byte()
        'this function converts an array of floats into an array of bytes
        Dim db() As Byte
        Dim eb() As Byte = {0, 0, 0, 0}
        Dim tb() As Byte = {0, 0, 0, 0}
        Dim indx As Long
        Dim ds As Long
        Dim i As Long
        Dim j As Long

        ' Four bytes per value; an empty RawData gives ds = 0 and an empty array.
        ds = atd.inrush.RawData.Length
        ReDim db(ds * 4 - 1)

        For indx = 0 To ds - 1
            ' Each value is narrowed to Single, and eb is expected to hold its four bytes after
            ' the call.
            General.NumberToieee(CSng(atd.inrush.RawData(indx)), eb)
            For i = 0 To 3
                tb(i) = eb(i)
            Next

            'these lines reverse the order of the bytes
            For i = 3 To 0 Step -1
                ' Writes eb in reverse order; e.g. value 2 fills db(8) to db(11), with db(8) =
                ' eb(3) and db(11) = eb(0).
                j = (3 - i)
                db(indx * 4 + j) = eb(i)

            Next
        Next 'index

        Return db

    End Function

End Class
