' Looks up and rescales the series of several C1Chart charts. SixChannelInrushChartDataHelper
' holds the series collections of chart groups 0 and 1 and finds series by tag or label through
' ChartSeriesRetriever: currents and current peaks sit in group 0, and phase voltages,
' line-to-line voltages and voltage peaks sit in group 1. The two plotting classes are Shared.
' They optionally convert the Y values of a chart group's data series in place between linear and
' decibel form, set the axis and header titles, and then call ReplotChart. ReplotChart reads the
' converted values to reset the axis limits, so conversion has to come first. The group index
' comes from ActiveTestData, and each group's value axis is Axes(group index + 1).
Imports belmemex.util

''' <summary>
''' Resolves chart series by channel or tag. The chart must already have both chart groups set up
''' when this is constructed, because the constructor reads group 0 and group 1 straight away.
''' </summary>
Public Class SixChannelInrushChartDataHelper
    Private _chart As C1.Win.C1Chart.C1Chart
    ''' <summary>
    ''' Does the tag and label searches over a series collection; every lookup in this class goes
    ''' through it.
    ''' </summary>
    Private _chartHelper As ChartSeriesRetriever

    ''' <summary>
    ''' Taken from group 0 at construction. It holds the current traces, the current peaks and the
    ''' XLineMarker cursor.
    ''' </summary>
    Private _seriesListPrimary As C1.Win.C1Chart.ChartDataSeriesCollection
    ''' <summary>
    ''' Taken from group 1 at construction. It holds the phase and line-to-line voltage traces and
    ''' the voltage peaks.
    ''' </summary>
    Private _seriesListSecondary As C1.Win.C1Chart.ChartDataSeriesCollection


    Sub New(ByRef chart As C1.Win.C1Chart.C1Chart)
        _chart = chart
        _chartHelper = New ChartSeriesRetriever
        _seriesListPrimary = _chart.ChartGroups(0).ChartData.SeriesList
        _seriesListSecondary = _chart.ChartGroups(1).ChartData.SeriesList
    End Sub

    ''' <summary>
    ''' Maps a channel to its data series. Currents are searched in the primary collection and all
    ''' voltages in the secondary one. A channel outside the nine cases returns Nothing, and
    ''' whatever GetSeriesWithTag gives for a missing tag is passed straight through.
    ''' </summary>
    Function GetDataSeries(ByVal dataChannel As ZenroLin.belmemex.emax.SixChannelData) As C1.Win.C1Chart.ChartDataSeries
        Select Case dataChannel
            Case ZenroLin.belmemex.emax.SixChannelData.chI1
                Return _chartHelper.GetSeriesWithTag(_seriesListPrimary, "data-I1")
            Case ZenroLin.belmemex.emax.SixChannelData.chV1
                Return _chartHelper.GetSeriesWithTag(_seriesListSecondary, "data-V1")
            Case ZenroLin.belmemex.emax.SixChannelData.chI2
                Return _chartHelper.GetSeriesWithTag(_seriesListPrimary, "data-I2")
            Case ZenroLin.belmemex.emax.SixChannelData.chV2
                Return _chartHelper.GetSeriesWithTag(_seriesListSecondary, "data-V2")
            Case ZenroLin.belmemex.emax.SixChannelData.chI3
                Return _chartHelper.GetSeriesWithTag(_seriesListPrimary, "data-I3")
            Case ZenroLin.belmemex.emax.SixChannelData.chV3
                Return _chartHelper.GetSeriesWithTag(_seriesListSecondary, "data-V3")
            Case ZenroLin.belmemex.emax.SixChannelData.chV1_2
                Return _chartHelper.GetSeriesWithTag(_seriesListSecondary, "data-V1-2")
            Case ZenroLin.belmemex.emax.SixChannelData.chV2_3
                Return _chartHelper.GetSeriesWithTag(_seriesListSecondary, "data-V2-3")
            Case ZenroLin.belmemex.emax.SixChannelData.chV3_1
                Return _chartHelper.GetSeriesWithTag(_seriesListSecondary, "data-V3-1")
            Case Else
                Return Nothing
        End Select
    End Function

    'ONLY PULL ANALOG DATA FROM THIS CLASS
    Function GetDataSeriesByTag(ByVal dataTag As String) As C1.Win.C1Chart.ChartDataSeries
        ' Turns a tag back into its channel and calls GetDataSeries, so these strings must stay
        ' identical to the tags used there. Peak tags such as "current-peak-1" and the cursor are
        ' not matched here and return Nothing.
        Select Case dataTag
            Case "data-I1"
                Return GetDataSeries(ZenroLin.belmemex.emax.SixChannelData.chI1)
            Case "data-V1"
                Return GetDataSeries(ZenroLin.belmemex.emax.SixChannelData.chV1)
            Case "data-I2"
                Return GetDataSeries(ZenroLin.belmemex.emax.SixChannelData.chI2)
            Case "data-V2"
                Return GetDataSeries(ZenroLin.belmemex.emax.SixChannelData.chV2)
            Case "data-I3"
                Return GetDataSeries(ZenroLin.belmemex.emax.SixChannelData.chI3)
            Case "data-V3"
                Return GetDataSeries(ZenroLin.belmemex.emax.SixChannelData.chV3)
            Case "data-V1-2"
                Return GetDataSeries(ZenroLin.belmemex.emax.SixChannelData.chV1_2)
            Case "data-V2-3"
                Return GetDataSeries(ZenroLin.belmemex.emax.SixChannelData.chV2_3)
            Case "data-V3-1"
                Return GetDataSeries(ZenroLin.belmemex.emax.SixChannelData.chV3_1)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' The cursor is found by its label rather than its tag, and only the primary group is
    ''' searched.
    ''' </summary>
    Function GetVerticalCursor() As C1.Win.C1Chart.ChartDataSeries
        Return _chartHelper.GetSeriesWithLabel(_seriesListPrimary, "XLineMarker")
    End Function

    ''' <summary>
    ''' Only the six phase channels have peak series. chV1_2, chV2_3 and chV3_1 fall to Case Else
    ''' and return Nothing.
    ''' </summary>
    Function GetPeakSeries(ByVal dataChannel As ZenroLin.belmemex.emax.SixChannelData) As C1.Win.C1Chart.ChartDataSeries
        Select Case dataChannel
            Case ZenroLin.belmemex.emax.SixChannelData.chI1
                Return _chartHelper.GetSeriesWithTag(_seriesListPrimary, "current-peak-1")
            Case ZenroLin.belmemex.emax.SixChannelData.chI2
                Return _chartHelper.GetSeriesWithTag(_seriesListPrimary, "current-peak-2")
            Case ZenroLin.belmemex.emax.SixChannelData.chI3
                Return _chartHelper.GetSeriesWithTag(_seriesListPrimary, "current-peak-3")
            Case ZenroLin.belmemex.emax.SixChannelData.chV1
                Return _chartHelper.GetSeriesWithTag(_seriesListSecondary, "voltage-peak-1")
            Case ZenroLin.belmemex.emax.SixChannelData.chV2
                Return _chartHelper.GetSeriesWithTag(_seriesListSecondary, "voltage-peak-2")
            Case ZenroLin.belmemex.emax.SixChannelData.chV3
                Return _chartHelper.GetSeriesWithTag(_seriesListSecondary, "voltage-peak-3")
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Hides every primary series whose tag contains "data-I" or "current-peak", which covers the
    ''' current traces and their peak markers. Voltage series in the secondary group are left alone.
    ''' Untagged series are skipped by the Nothing check before the late-bound contains call.
    ''' </summary>
    Sub HideAllCurrentPeaks()
        For Each s As C1.Win.C1Chart.ChartDataSeries In _seriesListPrimary
            If s.Tag IsNot Nothing Then
                If (s.Tag.contains("data-I") Or s.Tag.contains("current-peak")) Then
                    s.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Empties the chart's label collection. Any exception is logged and shown to the user as a
    ''' translated message; it is not rethrown, so callers carry on.
    ''' </summary>
    Sub ClearUserLabels()
        Try
            Dim alabels As C1.Win.C1Chart.LabelsCollection
            alabels = _chart.ChartLabels.LabelsCollection

            Dim count As Short = alabels.Count
            Dim i As Integer

            ' Removes labels from the end toward the start so that each RemoveAt index stays valid
            ' as the collection shrinks. With 3 labels it removes indexes 2, 1 and 0; a forward
            ' loop would skip labels.
            For i = count - 1 To 0 Step -1
                alabels.RemoveAt(i)
            Next
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.Exception(MultiLang.Translate("Unable to clear the data."), Nothing, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Exposes the collection captured by the constructor, not a fresh read of the chart.
    ''' </summary>
    ReadOnly Property PrimaryGroupSeriesCollection As C1.Win.C1Chart.ChartDataSeriesCollection
        Get
            Return _seriesListPrimary
        End Get
    End Property

    ReadOnly Property SecondaryGroupSeriesCollection As C1.Win.C1Chart.ChartDataSeriesCollection
        Get
            Return _seriesListSecondary
        End Get
    End Property

End Class


''' <summary>
''' FFT power chart: series 0–2 of the power group hold data, and series 3 is a two-point vertical
''' cursor that ReplotChart repositions.
''' </summary>
Public Class PowerFFTChartPlotting

    '------------------------------------------------------------------------------------
    '  Convert to linear and plot
    '------------------------------------------------------------------------------------
    Public Overloads Shared Sub ConvertAndPlotLinear(ByRef ATD As ZenroLin.belmemex.emax.ActiveTestData, ByVal ch As C1.Win.C1Chart.C1Chart, ByVal isInitialized As Boolean)
        ' Any exception in the conversion, the title changes or the replot is only logged, leaving
        ' the chart partly updated.
        Try
            ' When isInitialized is False, the Y values are left unconverted but the titles are
            ' still set and the axes rescaled.
            If isInitialized Then
                Dim n As Long
                Dim m As Integer

                With ch.ChartGroups(ATD.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList


                    ' Only series 0–2 are converted. Series 3 is the cursor, whose endpoints
                    ' ReplotChart overwrites.
                    For m = 0 To 2
                        For n = 0 To .Item(m).Length - 1
                            '------- If DB type of grid- Y Values may need to be recalculated
                            .Item(m).Y(n) = ConvertToLinearVC(.Item(m).Y(n), 10, ATD.com.m_Mode)
                        Next
                    Next

                End With
            End If
            ' The group's value axis is Axes(chGroup_Prm + 1): group 0 pairs with Axes(1) and
            ' group 1 with Axes(2).
            ch.ChartArea.Axes(ATD.power.Pw_FFT.chGroup_Prm + 1).Text = MultiLang.Translate("Power (kW)")
            ch.ChartArea.Axes(ATD.power.Pw_FFT.chGroup_Prm + 1).Rotation = C1.Win.C1Chart.RotationEnum.Rotate270
            ch.ChartArea.AxisY.Text = MultiLang.Translate("% Of Fundamental")
            ch.ChartArea.AxisX.Compass = C1.Win.C1Chart.CompassEnum.South


            ' Mode 1 makes ReplotChart add 10% headroom before the union range replaces the
            ' limits.
            ReplotChart(ATD, ch, 1)
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub 'ConvertAndPlotLinear

    '------------------------------------------------------------------------------------
    '  Convert to Decibels and plot
    '------------------------------------------------------------------------------------
    Public Overloads Shared Sub ConvertAndPlotDB(ByRef ATD As ZenroLin.belmemex.emax.ActiveTestData, ByVal ch As C1.Win.C1Chart.C1Chart, ByVal isInitialized As Boolean)

        ' Mirrors ConvertAndPlotLinear with the decibel conversion. Only the power axis title
        ' changes here; AxisY's title and the X compass keep whatever was set last.
        Try
            If isInitialized Then
                Dim n As Long
                Dim m As Integer

                With ch.ChartGroups(ATD.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList
                    For m = 0 To 2
                        For n = 0 To .Item(m).Length - 1
                            '------- If DB type of grid- Y Values may need to be recalculated
                            .Item(m).Y(n) = ConvertToDecibelVC(.Item(m).Y(n), 10)
                        Next
                    Next
                End With
            End If

            ch.ChartArea.Axes(ATD.power.Pw_FFT.chGroup_Prm + 1).Text = MultiLang.Translate("Power (dB)")

            ' Mode 2 takes the initial axis maximum from series 0 alone.
            ReplotChart(ATD, ch, 2)
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub

    '------------------------------------------------------------------------------------
    '  Replot the chart.
    '------------------------------------------------------------------------------------

    Private Shared Sub ReplotChart(ByRef ATD As ZenroLin.belmemex.emax.ActiveTestData, ByVal ch As C1.Win.C1Chart.C1Chart, ByVal plotmode As Short)
        ' Sets the power axis limits, spans the cursor across the plotted range and formats the
        ' axes. "Charting" is fetched as Object, so MatchYScales and SetAxisAnnoFormat are
        ' late-bound calls that need Option Strict Off.
        Try
            Dim objCharting As Object
            Dim SeriesList As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim a As C1.Win.C1Chart.Axis

            objCharting = ATD.GetUIRef.getComponentRef("Charting")
            SeriesList = ch.ChartGroups(ATD.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList
            a = ch.ChartArea.Axes(ATD.power.Pw_FFT.chGroup_Prm + 1)

            Dim i As Integer
            Dim maxval As Double

            If plotmode = 1 Then
                '-----------------------------------------------------------------------------
                '  need to determine the maximum value plotted
                '-----------------------------------------------------------------------------
                maxval = SeriesList(0).MaxY
                a.Min = SeriesList(0).MinY
                ' This loop covers every series in the group, including the cursor at index 3, so
                ' the cursor's previous endpoints count toward the maximum.
                For i = 0 To SeriesList.Count - 1
                    If maxval < SeriesList.Item(i).MaxY Then
                        maxval = SeriesList.Item(i).MaxY
                    End If
                Next

                ' Adds 10% headroom: a maximum of 50 gives an axis maximum of 55.
                a.Max = maxval + (maxval * 0.1)

            Else
                a.Max = SeriesList(0).MaxY
            End If


            '-------------------------------- Get the Min and Max Y values
            '------------------------------------------ Reset the min and max
            Dim currentYMin As Double
            Dim currentYMax As Double
            Dim iC1ChartDataSeries As C1.Win.C1Chart.ChartDataSeries
            ' Builds the combined Y range of the three data series. The first pass seeds the
            ' minimum and maximum and later passes widen them.
            For i = 0 To 2
                iC1ChartDataSeries = ch.ChartGroups(ATD.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList.Item(i)
                '----- Check to see if min Y is lower than currentYMin or first time from 0
                If i = 0 Then
                    currentYMin = iC1ChartDataSeries.MinY
                    currentYMax = iC1ChartDataSeries.MaxY
                Else
                    If iC1ChartDataSeries.MinY < currentYMin Then
                        currentYMin = iC1ChartDataSeries.MinY
                    End If
                    If iC1ChartDataSeries.MaxY > currentYMax Then
                        currentYMax = iC1ChartDataSeries.MaxY
                    End If
                End If
                iC1ChartDataSeries = Nothing
            Next


            '------------------------------- Set the YMin and YMax values based
            '---------------------------------- on which direction of chart to be put on
            If currentYMin > a.Max Then
                '-------------- Min should be first because it is larger 
                a.Min = currentYMin
                a.Max = currentYMax
            Else
                '-------------- Max Should be first
                a.Max = currentYMax
                a.Min = currentYMin
            End If

            '-----------------------------------------------------------------------------
            '  Place the cursor bar across the full Y range
            '-----------------------------------------------------------------------------
            With ch.ChartGroups(ATD.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList.Item(3)
                ' Draws the cursor as a vertical line halfway along series 0's X extent, spanning
                ' the full data range. For example, a MaxX of 1000 and data from −5 to 40 give the
                ' points (500, −5) and (500, 40).
                .X(0) = SeriesList.Item(0).MaxX / 2
                .X(1) = .X(0)
                .Y(0) = currentYMin
                .Y(1) = currentYMax
            End With
            '-----------------------------------------------------------------------------

            objCharting.MatchYScales(ch)
            objCharting.SetAxisAnnoFormat(ch.ChartArea.AxisX)
            objCharting.SetAxisAnnoFormat(a)

        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub 'ReplotChart

End Class

''' <summary>
''' Harmonics chart: all four series 0–3 of the harmonics group are data, and there is no cursor
''' series.
''' </summary>
Public Class PowerHarmonicsChartPlotting


    '------------------------------------------------------------------------------------
    '  Convert to linear and plot
    '------------------------------------------------------------------------------------
    Public Overloads Shared Sub ConvertAndPlotLinear(ByRef ATD As ZenroLin.belmemex.emax.ActiveTestData, ByVal ch As C1.Win.C1Chart.C1Chart, ByVal isInitialized As Boolean)

        Try
            If isInitialized Then
                Dim n As Long
                Dim m As Integer

                With ch.ChartGroups(ATD.power.pw_Harm.chGroup_Prm).ChartData.SeriesList
                    ' Converts all four series in place; skipped when isInitialized is False.
                    For m = 0 To 3
                        For n = 0 To .Item(m).Length - 1
                            '------- If DB type of grid- Y Values may need to be recalculated
                            .Item(m).Y(n) = ConvertToLinearVC(.Item(m).Y(n), 10, ATD.com.m_Mode)
                        Next
                    Next
                End With
            End If


            ' In linear mode the X axis sits at the bottom and the header at the top. The decibel
            ' method swaps both.
            ch.ChartArea.AxisX.Compass = C1.Win.C1Chart.CompassEnum.South

            ch.ChartArea.AxisX.Text = MultiLang.Translate("Harmonic Number")          'Title text for X axis (Harmonic Number)
            ch.ChartArea.AxisY.Text = MultiLang.Translate("% Of Fundamental")
            ch.Header.Compass = C1.Win.C1Chart.CompassEnum.North
            ch.Header.Text = MultiLang.Translate("Voltage and Current % of Fundamental") 'Chart title text
            ReplotChart(ATD, ch, 1)
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")

        End Try
    End Sub 'ConvertAndPlotLinear

    '------------------------------------------------------------------------------------
    '  Convert to Decibels and plot
    '------------------------------------------------------------------------------------
    Public Overloads Shared Sub ConvertAndPlotDB(ByRef ATD As ZenroLin.belmemex.emax.ActiveTestData, ByVal ch As C1.Win.C1Chart.C1Chart, ByVal isInitialized As Boolean)

        Try
            If isInitialized Then
                Dim n As Long
                Dim m As Integer

                With ch.ChartGroups(ATD.power.pw_Harm.chGroup_Prm).ChartData.SeriesList
                    For m = 0 To 3
                        For n = 0 To .Item(m).Length - 1
                            '------- If DB type of grid- Y Values may need to be recalculated
                            .Item(m).Y(n) = ConvertToDecibelVC(.Item(m).Y(n), 10)
                        Next
                    Next
                End With
            End If

            ' Decibel mode puts the X axis on top and the header at the bottom, the opposite of
            ' linear mode.
            ch.ChartArea.AxisX.Compass = C1.Win.C1Chart.CompassEnum.North
            ch.ChartArea.AxisX.Text = MultiLang.Translate("Harmonic Number")
            ch.Header.Compass = C1.Win.C1Chart.CompassEnum.South
            ch.Header.Text = MultiLang.Translate("Voltage and Current (dB)")

            With ch.ChartArea
                '-------------------------------------------
                '   It seems like a setting the max first can sometimes cause a problem
                '   if the minimum is higher than the previous maximum
                '-------------------------------------------'
                If 0 < .AxisY.Min Then
                    .AxisY.Min = -60
                    .AxisY.Max = 0
                Else
                    .AxisY.Max = 0
                    .AxisY.Min = -60
                End If
            End With

            ' Runs after the fixed AxisY limits, so its limits on the group axis win wherever that
            ' axis is AxisY.
            ReplotChart(ATD, ch, 2)
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try

    End Sub 'ConvertAndPlotDB

    '------------------------------------------------------------------------------------
    '  Replot the chart. If plotmode = 1 then plot in LINEAR mode. If plotmode = 2
    '  then plot it in dB mode. Nothing is done when no series is shown.
    '------------------------------------------------------------------------------------
    Public Shared Sub ReplotChart(ByRef ATD As ZenroLin.belmemex.emax.ActiveTestData, ByVal ch As C1.Win.C1Chart.C1Chart, ByVal plotmode As Short)

        ' Exits without changing anything unless at least one of series 0–3 is displayed.
        Try
            Dim objCharting As Object
            Dim myData As C1.Win.C1Chart.ChartData
            Dim a As C1.Win.C1Chart.Axis
            Dim i As Integer
            Dim xyx As C1.Win.C1Chart.Axis

            objCharting = ATD.GetUIRef.getComponentRef("Charting")
            myData = ch.ChartGroups(ATD.power.pw_Harm.chGroup_Prm).ChartData
            a = ch.ChartArea.Axes(ATD.power.pw_Harm.chGroup_Prm + 1)
            xyx = ch.ChartArea.AxisX

            ' Exit For leaves i at the first shown series. If none is shown, the loop finishes
            ' with i = 4, which triggers the early exit below.
            For i = 0 To 3
                If myData.SeriesList(i).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show Then Exit For
            Next i
            If i > 3 Then Exit Sub

            Dim maxval As Double
            Dim minval As Double

            If plotmode = 1 Then
                '-----------------------------------------------------------------------------
                '  need to determine the maximum and minimum value plotted
                '-----------------------------------------------------------------------------
                maxval = myData.MaxY
                minval = myData.MinY

                ' Headroom is applied to the maximum only: a data maximum of 80 becomes 88, and
                ' the minimum is used unchanged.
                maxval = maxval + (maxval * 0.1)
                ' If the new maximum is below the current minimum, the minimum is lowered first;
                ' otherwise the maximum is raised first. Either way the final limits are the same.
                If maxval < a.Min Then
                    a.Min = minval
                    a.Max = maxval
                Else
                    a.Max = maxval
                    a.Min = minval
                End If

            Else
                ' In decibel mode the X axis is reset to run from 0 to the largest X in the group.
                ' The same ordering test as above decides which limit to assign first.
                If myData.MaxX < xyx.Min Then
                    xyx.Min = 0
                    xyx.Max = myData.MaxX
                Else
                    xyx.Max = myData.MaxX
                    xyx.Min = 0
                End If

                ' Decibel Y limits take the data's exact minimum and maximum, with no headroom.
                If myData.MaxY < a.Min Then
                    a.Min = myData.MinY
                    a.Max = myData.MaxY
                Else
                    a.Max = myData.MaxY
                    a.Min = myData.MinY
                End If

            End If

            ' Both the X axis and the group axis are reformatted after their limits change.
            objCharting.SetAxisAnnoFormat(xyx)
            objCharting.SetAxisAnnoFormat(a)
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub


End Class
