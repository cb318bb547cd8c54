' Builds one report chart for a numeric chart ID and returns it with a DataSet of basic report
' information. Four C1Chart controls are created up front, and the case for the ID fills them
' through the matching graph and calculation classes, most of which take the ActiveTestData
' object. Each case except the spread case then asks XmlReportCreator for the DataSet, using that
' view's form ID for the current test type and its scale index. The caller gets a two-element
' array: the chosen chart, then the DataSet. The Finally block disposes every created chart except
' the one being returned.
Imports System
Imports System.Data
Imports Emax.belmemex.emax.calculations
Imports Microsoft.VisualBasic
Imports belmemexDataTypes
Imports belmemexConstants
Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports Newtonsoft
Imports System.Math
Imports Emax.belmemex.emax.DAL


''' <summary>
''' Holds a single shared method, so no instance state is kept between report requests.
''' </summary>
Public Class ChartForReport

    ''' <summary>
    ''' Returns Nothing when any plotting or calculation step reports False or an exception is
    ''' caught. For the spread IDs it returns the spread array instead of a chart pair.
    ''' </summary>
    Public Shared Function getChartForReport(ByRef refs As ReferenceObjects, ByVal ChartID As String, ByVal atd As ActiveTestData) As Object()

        ' charts and keep are declared outside the Try so the Finally block can see which controls
        ' were created and which one must outlive the call.
        Dim charts As C1.Win.C1Chart.C1Chart() = Nothing
        Dim keep As Object = Nothing
        Try
            Dim calc As Calculations.Demod
            ' This Demod instance is used only by the two demod cases, for loading band alarms
            ' onto the chart.
            calc = New Demod(refs, atd, Nothing)
            Dim chOne As New C1.Win.C1Chart.C1Chart
            Dim chTwo As New C1.Win.C1Chart.C1Chart
            Dim chThree As New C1.Win.C1Chart.C1Chart
            Dim chFour As New C1.Win.C1Chart.C1Chart
            ' Several graph methods draw into both the first and second chart, and the six-channel
            ' inrush view uses all four. Listing them here lets the Finally block dispose them in
            ' one loop.
            charts = New C1.Win.C1Chart.C1Chart() {chOne, chTwo, chThree, chFour}

            Dim charting = refs.GetComponentRef("Charting")
            Dim ds As DataSet = Nothing

            ' The legend is shown by default. The demod cases turn it off again.
            chOne.Legend.Visible = True

            Select Case ChartID
                Case "1101"
                    ' The bar count is copied from the common settings into the spectrum settings
                    ' before the spectrum is drawn, so the plot uses the current value.
                    atd.eccen.Spec.NPBars = atd.com.m_NPBars
                    Dim calc_Eccen = New EccentricityGraphs(refs)
                    If calc_Eccen.Spectrum(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If
                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.eccen.Spec.FormID(atd.com.m_TestTypeId), atd.eccen.Spec.ScaleIndex)
                Case "1102"
                    ' The time-domain data is calculated into atd.eccen first. The graph call that
                    ' follows draws from atd.eccen, so the two steps must stay in this order.
                    Dim calc_Eccen_TimeDomain = New Calculations.Eccen(refs, atd)
                    If calc_Eccen_TimeDomain.CalcEccenTimeDomain() = False Then
                        Return Nothing
                    End If

                    Dim calc_Eccen = New EccentricityGraphs(refs)
                    If calc_Eccen.TimeDomain(chOne, chTwo, atd.eccen) = False Then
                        Return Nothing
                    End If

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.eccen.TD.FormID(atd.com.m_TestTypeId), atd.eccen.TD.ScaleIndex)

                Case "1201"
                    Dim calc_InRush = New Calculations.InRush(refs, atd)
                    ' The selected channel is reset to the capture's channel so the report always
                    ' plots that channel.
                    atd.inrush.SelectedChannel = atd.inrush.Channel
                    Dim calc_InRush_Grph = New InRushGraphs(refs)

                    ' A six-channel capture spreads over all four charts. Other captures use only
                    ' the first two.
                    If atd.inrush.CaptureType = eInRushCaptureType.SixChannel Then
                        If calc_InRush_Grph.SixChannelInRush(chOne, chTwo, chThree, chFour, atd) = False Then
                            Return Nothing
                        End If
                    Else
                        If calc_InRush_Grph.InRush(chOne, chTwo, atd) = False Then
                            Return Nothing
                        End If
                    End If
                    ' If no start time is set, one is estimated from series 0 of the primary
                    ' group.
                    If atd.inrush.StartTime < 0 Then
                        calc_InRush.calcEstimateStartUp(chOne.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList(0))
                    End If

                    With atd.inrush
                        ' StartTime is read again after the estimate, so any value it set is used.
                        ' Series 1 is moved to it unless it is exactly -1.
                        If Not (atd.inrush.StartTime = -1) Then
                            charting.MoveVerticle(chOne.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList(1), .StartTime)
                        End If
                    End With

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.inrush.Spec.FormID(atd.com.m_TestTypeId), atd.inrush.Spec.ScaleIndex)

                ' Exits without drawing or building a DataSet, so the caller gets an empty first
                ' chart and a Nothing DataSet.
                Case "1202"
                    Exit Select
                Case "1301"
                    Dim calc_Power As New PowerGraphs(refs)
                    If calc_Power.TimeDomain(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If
                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.TD.FormID(atd.com.m_TestTypeId), atd.power.TD.ScaleIndex)

                Case "1302"
                    Dim calcPower As New Calculations.Power(refs, atd)
                    If calcPower.Calc_vc_FFT = False Then
                        Return Nothing
                    End If

                    Dim calc_Power As New PowerGraphs(refs)
                    If calc_Power.VCFFT(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If

                    ' After the converting plot call, series 3 of the primary group is hidden so
                    ' it does not appear in the report image.
                    VCFFTChartPlotting.ConvertAndPlotDB(atd, chOne)
                    chOne.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList(3).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.vc_FFT.FormID(atd.com.m_TestTypeId), atd.power.vc_FFT.ScaleIndex)

                Case "1303"
                    Dim calc_Power As New PowerGraphs(refs)
                    If calc_Power.VCHarmonics(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If

                    VCHarmonicsChartPlotting.vcHarmonics_ConvertAndPlotLinear(atd, chOne, False)

                    Dim Grp_Harm As Short = atd.power.vc_Harm.chGroup_Prm

                    ' The X axis is zoomed to the stored scale index first. The axis is then
                    ' centred on the group's smallest X value, so the view starts at the low end
                    ' of the harmonics.
                    charting.ChartZoom(chOne.ChartArea.AxisX, chOne.ChartGroups(Grp_Harm), atd.power.vc_Harm.ScaleIndex)
                    charting.CenterAxisOnPoint(chOne, chOne.ChartGroups(Grp_Harm).ChartData.MinX, Grp_Harm, 0)

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.vc_Harm.FormID(atd.com.m_TestTypeId), atd.power.vc_Harm.ScaleIndex)
                Case "1304"
                    Dim power = New Calculations.Power(refs, atd)
                    If power.Calc_pw_FFT = False Then
                        Return Nothing
                    End If

                    Dim calc_Power As New PowerGraphs(refs)
                    If calc_Power.FFT(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If

                    PowerFFTChartPlotting.ConvertAndPlotLinear(atd, chOne, False)
                    chOne.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(3).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.Pw_FFT.FormID(atd.com.m_TestTypeId), atd.power.Pw_FFT.ScaleIndex)
                Case "1305"
                    Dim calc_Power As New PowerGraphs(refs)
                    If calc_Power.Harmonics(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If
                    PowerHarmonicsChartPlotting.ConvertAndPlotLinear(atd, chOne, False)

                    Dim Grp_Harm As Short = atd.power.pw_Harm.chGroup_Prm

                    charting.ChartZoom(chOne.ChartArea.AxisX, chOne.ChartGroups(Grp_Harm), atd.power.pw_Harm.ScaleIndex)
                    charting.CenterAxisOnPoint(chOne, chOne.ChartGroups(Grp_Harm).ChartData.MinX, Grp_Harm, 0)

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.pw_Harm.FormID(atd.com.m_TestTypeId), atd.power.pw_Harm.ScaleIndex)
                ' Both IDs return a spread rather than a chart. Only the first sheet of the first
                ' returned item is moved into a new FpSpread with grid lines removed, and that
                ' spread replaces element 0. Because keep stays Nothing, the Finally block
                ' disposes all four charts.
                Case "1314", "2114"
                    Dim spreadItem As Object = Nothing
                    Dim Ret As Object = Nothing
                    spreadItem = ReportSpreads.getSpreadForReport(ChartID, atd)
                    Ret = spreadItem
                    Dim spreadInfo As FarPoint.Win.Spread.FpSpread = New FarPoint.Win.Spread.FpSpread
                    spreadInfo.Sheets.Clear()
                    spreadInfo.Sheets.Add(spreadItem(0).sheets(0))
                    spreadInfo.Sheets(0).HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
                    spreadInfo.Sheets(0).VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
                    Ret(0) = spreadInfo
                    Return Ret
                Case "1315"
                    Dim calc_Power As New PowerGraphs(refs)
                    If calc_Power.InstantPower(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.Instant.FormID(atd.com.m_TestTypeId), atd.power.Instant.ScaleIndex)
                Case "1316" 'Phasor Diagram
                    Dim calc_Power As New PowerGraphs(refs)
                    If calc_Power.Phasor(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If
                    ' The phasor view passes -1 as its scale index rather than a stored one.
                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.Phasor.FormID(atd.com.m_TestTypeId), -1)
                Case "1401"
                    Dim calc_RotEval_Spec As New RotorEvaluationGraphs(refs)
                    If calc_RotEval_Spec.Spectrum(chOne, chTwo, atd, True) = False Then
                        Return Nothing
                    End If

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.RotEval.Spec.FormID(atd.com.m_TestTypeId), atd.RotEval.Spec.ScaleIndex)

                Case "1402"
                    Dim calc_RotEval = New Calculations.RotEval(refs, atd)

                    ' The time-domain data is calculated into atd.RotEval before the graph reads
                    ' it. A False result ends the call with Nothing.
                    If calc_RotEval.CalcTimeDomain(1) = False Then
                        Return Nothing
                    End If

                    Dim calc_RotEval_Time = New RotorEvaluationGraphs(refs)
                    If calc_RotEval_Time.TimeDomain(chOne, chTwo, atd.RotEval) = False Then
                        Return Nothing
                    End If

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.RotEval.TD.FormID(atd.com.m_TestTypeId), atd.RotEval.TD.ScaleIndex)

                Case "1403"
                    ' This case has its own handler. An error here is shown and then execution
                    ' continues, so the chart is returned with whatever was drawn and ds may be
                    ' Nothing.
                    Try
                        Dim calc_ROtor = New RotorEvaluationGraphs(refs)
                        If calc_ROtor.Spectrum(chOne, chTwo, atd, False) = False Then
                            Return Nothing
                        End If
                        Dim HarmSet = 1
                        Call RotEvalGraph.DisplayHarmonics(refs.UI, atd, chOne, HarmSet)
                        Call RotEvalGraph.DisplayAndFocusOn5thHarmonic(chOne, charting, atd, atd.RotEval.TD.ScaleIndex)

                        ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.RotEval.TD.FormID(atd.com.m_TestTypeId), atd.RotEval.TD.ScaleIndex)
                    Catch ex As Exception
                        Debug.DisplayError(ex, "")
                    End Try
                Case "1501"
                    ' The legend is hidden for the demod spectrum views.
                    chOne.Legend.Visible = False
                    Dim calc_Demod As New DemodGraphs(refs)
                    If calc_Demod.Spectrum(chOne, atd) = False Then
                        Return Nothing
                    End If
                    Dim charting_Demod = refs.GetComponentRef("Charting")
                    Dim demodChart As New DemodCharts(charting_Demod)

                    ' Band alarms and peaks are loaded after the spectrum exists, because both are
                    ' placed on the chart the spectrum filled.
                    calc.LoadBandAlarms(chOne, Nothing)

                    Call demodChart.LoadPeaks(atd, chOne, Nothing)


                    ' Linear plot mode is set before rescaling, so the best-fit view is computed
                    ' for linear values.
                    atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot
                    demodChart.ChangeScalingToFitDataIntoBestFitView(atd, chOne)

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.demod.Spec.FormID(atd.com.m_TestTypeId), atd.demod.Spec.ScaleIndex)
                Case "1502"
                    chOne.Legend.Visible = False
                    Dim calc_Demod As New DemodGraphs(refs)
                    If calc_Demod.Spectrum(chOne, atd) = False Then
                        Return Nothing
                    End If

                    Dim charting_Demod = refs.GetComponentRef("Charting")
                    Dim demodChart As New DemodCharts(charting_Demod)

                    calc.LoadBandAlarms(chOne, Nothing)

                    Call demodChart.LoadPeaks(atd, chOne, Nothing)

                    atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot
                    demodChart.ChangeScalingToFitDataIntoBestFitView(atd, chOne)

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.demod.Spec.FormID(atd.com.m_TestTypeId), atd.demod.Spec.ScaleIndex)

                    ' Converts series 0 in place, keeping the first point at 0. Each later Y value
                    ' goes through ConvertToDecibelVC with 20 as the second argument.
                    With chOne.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(0)
                        .Y(0) = 0
                        For i = 1 To .Length - 1
                            .Y(i) = VoltageCurrentConversion.ConvertToDecibelVC(.Y(i), 20)
                        Next
                    End With

                    ' The plot mode is switched to dB only after the data is converted. The chart
                    ' is rescaled again so the best-fit view matches the new values.
                    atd.demod.Spec.PlotMode = atd.demod.Spec.dBPlot

                    chOne.ChartArea.AxisX.Compass = C1.Win.C1Chart.CompassEnum.North
                    demodChart.ChangeScalingToFitDataIntoBestFitView(atd, chOne)

                ' The three DC views, like 2101, build their DataSet from the power time-domain
                ' form ID and scale index.
                Case "1901"
                    Dim calc_DC = New DCGraphs(refs)
                    If calc_DC.PowerTimeDomain(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If
                    ds = (XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.TD.FormID(atd.com.m_TestTypeId), atd.power.TD.ScaleIndex))
                Case "2001"
                    Dim calc_DC As New DCGraphs(refs)
                    If calc_DC.CurrentSpectrumForDetaildAndWordReport(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.TD.FormID(atd.com.m_TestTypeId), atd.power.TD.ScaleIndex)

                Case "2002"
                    Dim calc_DC As New DCGraphs(refs)
                    If calc_DC.CurrentTimeDomain(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.TD.FormID(atd.com.m_TestTypeId), atd.power.TD.ScaleIndex)

                Case "2101"
                    Dim calc_Power As New PowerGraphs(refs)
                    If calc_Power.TimeDomain(chOne, chTwo, atd) = False Then
                        Return Nothing
                    End If

                    ds = XmlReportCreator.CreateBasicInfoXMLForReport(atd, atd.power.TD.FormID(atd.com.m_TestTypeId), atd.power.TD.ScaleIndex)

            End Select

            ' An ID that matches no case reaches this point with an empty first chart and a
            ' Nothing DataSet.
            Dim arr As Object() = New Object(1) {}
            ' The capture type is checked for every ID. Only ID 1201 with a six-channel capture
            ' returns the third chart; every other combination returns the first.
            If atd.inrush.CaptureType = eInRushCaptureType.SixChannel Then
                If ChartID = 1201 Then
                    arr(0) = chThree
                    arr(1) = ds
                Else
                    arr(0) = chOne
                    arr(1) = ds
                End If
            Else
                arr(0) = chOne
                arr(1) = ds
            End If

            ' Recording the returned chart keeps the Finally block from disposing it.
            keep = arr(0)
            Return arr


        Catch ex As Exception
            ' The error is displayed and Nothing is returned. The Finally block still runs, and
            ' since keep is still Nothing, every created chart is disposed.
            Debug.DisplayError(ex, "")
            Return Nothing
        Finally
            ' charts is Nothing only if the failure came before the array was built. Otherwise
            ' each chart other than the returned one is disposed, including after an early Return
            ' Nothing.
            If charts IsNot Nothing Then
                For Each ch As C1.Win.C1Chart.C1Chart In charts
                    If ch IsNot keep Then ch.Dispose()
                Next
            End If
        End Try
    End Function
End Class
