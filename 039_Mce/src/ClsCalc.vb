''' <summary>
''' Shared numeric helpers for test measurements: population mean and standard deviation over
''' two-dimensional arrays, a rating-based scaling factor, a percentage imbalance of three values,
''' and a decaying weighted running average. The statistics routines build a sum and a sum of
''' squares in one pass and derive the deviation from them. They report -99999 as the deviation when
''' fewer than two values are counted. PiDaAveraging keeps its state in the caller through the ByRef
''' AvgStarted and AvgCount arguments, so the same variables must be passed on every call as new
''' results arrive.
''' </summary>
Public Class ClsCalc

    ''' <summary>
    ''' Scans rows 0 to NumSeries-1 across every column of RawData's second dimension. RawData is
    ''' late-bound, so it must be a two-dimensional numeric array with at least NumSeries rows.
    ''' </summary>
    Public Shared Sub CalcStdDev(ByVal RawData As Object, ByRef MeanFigure As Double, ByRef stdfigure As Double, ByVal NumSeries As Int64, Optional ByRef MaxValue As Double = 0, Optional ByRef MinValue As Double = 0)

        Dim CountSeries As Int64 = 0
        Dim SumSeries, SumSquares, SmlSeries, BigSeries, StdDev As Double

        Dim r, c As Integer
        SumSeries = 0
        SumSquares = 0
        SmlSeries = 0
        BigSeries = 0
        MeanFigure = 0
        ' -99999 stays as the deviation when fewer than two values are counted, so callers can
        ' tell that no deviation was computed.
        stdfigure = -99999
        For r = 0 To NumSeries - 1
            For c = 0 To UBound(RawData, 2)
                ' SmlSeries tracks the largest value seen and BigSeries the smallest. The
                ' CountSeries = 0 test seeds both from the first element, so all-negative data is
                ' handled.
                If CountSeries = 0 OrElse SmlSeries < RawData(r, c) Then
                    SmlSeries = RawData(r, c)
                End If
                If CountSeries = 0 OrElse BigSeries > RawData(r, c) Then
                    BigSeries = RawData(r, c)
                End If
                CountSeries += 1
                SumSeries += RawData(r, c)
                SumSquares += RawData(r, c) ^ 2
            Next
        Next

        If CountSeries > 0 Then

            MeanFigure = SumSeries / CountSeries

            If CountSeries > 1 Then
                ' Population standard deviation from the running sums: sqrt(|n*Σx² - (Σx)²| / n²).
                ' For 2,4,4,4,5,5,7,9: n=8, Σx=40, Σx²=232, so (1856-1600)/64 = 4 and the result
                ' is 2. Math.Abs keeps a tiny negative rounding error away from Sqrt.
                StdDev = Math.Sqrt((Math.Abs((CountSeries * SumSquares) - SumSeries ^ 2)) / (CountSeries ^ 2))
                stdfigure = StdDev
            End If

        End If
        ' The largest value goes to MaxValue and the smallest to MinValue; both are 0 when nothing
        ' was counted.
        MaxValue = SmlSeries
        MinValue = BigSeries
    End Sub
    ''' <summary>
    ''' Same as CalcStdDev, except that entries equal to -1 are skipped, so they affect neither the
    ''' sums, the count nor the extremes.
    ''' </summary>
    Public Shared Sub CalcRICStdDev(ByVal RawData As Object, ByRef MeanFigure As Double, ByRef stdfigure As Double, ByVal NumSeries As Int64, Optional ByRef MaxValue As Double = 0, Optional ByRef MinValue As Double = 0)

        Dim CountSeries As Int64 = 0
        Dim SumSeries, SumSquares, SmlSeries, BigSeries, StdDev As Double

        Dim r, c As Integer
        SumSeries = 0
        SumSquares = 0
        SmlSeries = 0
        BigSeries = 0
        MeanFigure = 0
        stdfigure = -99999
        For r = 0 To NumSeries - 1
            For c = 0 To UBound(RawData, 2)
                If RawData(r, c) <> -1 Then
                    If CountSeries = 0 OrElse SmlSeries < RawData(r, c) Then
                        SmlSeries = RawData(r, c)
                    End If
                    If CountSeries = 0 OrElse BigSeries > RawData(r, c) Then
                        BigSeries = RawData(r, c)
                    End If
                    CountSeries += 1
                    SumSeries += RawData(r, c)
                    SumSquares += RawData(r, c) ^ 2
                End If
            Next
        Next

        If CountSeries > 0 Then

            MeanFigure = SumSeries / CountSeries

            If CountSeries > 1 Then
                StdDev = Math.Sqrt((Math.Abs((CountSeries * SumSquares) - SumSeries ^ 2)) / (CountSeries ^ 2))
                stdfigure = StdDev
            End If

        End If
        MaxValue = SmlSeries
        MinValue = BigSeries
    End Sub
    Public Shared Sub CalcScalingFactor(ByRef ScaleFac As Single, ByVal NPVLT As Single, ByVal NPHP As Single, ByVal NPFLA As Single)
        ' A zero in any input gives the fixed factor 25, which also avoids dividing by a zero
        ' NPFLA.
        If NPVLT = 0 Then
            ScaleFac = 25.0
        ElseIf NPHP = 0 Then
            ScaleFac = 25.0
        ElseIf NPFLA = 0 Then
            ScaleFac = 25.0
        Else
            ' The constant depends on the NPVLT band: below 500 uses 30, from 500 to under 1000
            ' uses 10, and 1000 or more uses 7.46. For example, NPVLT 400, NPHP 10 and NPFLA 5
            ' give 10*30/25 = 12.
            If NPVLT < 500 Then
                ScaleFac = (NPHP * 30 / (NPFLA * NPFLA))
            ElseIf NPVLT < 1000 Then
                ScaleFac = (NPHP * 10 / (NPFLA * NPFLA))
            Else
                ScaleFac = (NPHP * 7.46 / (NPFLA * NPFLA))
            End If
        End If
        ' Factors of 1 or more keep one decimal and smaller ones keep three. For example, 12.34
        ' becomes 12.3 and 0.62534 becomes 0.625.
        If ScaleFac >= 1 Then
            ScaleFac = CLng(ScaleFac * 10) / 10
        Else
            ScaleFac = CLng(ScaleFac * 1000) / 1000
        End If
    End Sub
    Public Shared Function calc_imbalance(ByVal v1 As Single, ByVal v2 As Single, ByVal v3 As Single) As Single
        Dim d As Integer
        d = 2

        Dim average, maxdev, maxdevvalue, answer As Single
        Dim rv1, rv2, rv3 As Single

        ' Inputs are rounded to two decimals before any arithmetic.
        rv1 = Math.Round(v1, d)
        rv2 = Math.Round(v2, d)
        rv3 = Math.Round(v3, d)

        average = (rv1 + rv2 + rv3) / 3

        ' Finds the input farthest from the mean, and the earlier input wins a tie. For 100, 102
        ' and 95 the mean is 99 and the deviations are 1, 3 and 4, so 95 is chosen and the result
        ' is 4/99*100 ≈ 4.04.
        maxdev = Math.Abs(average - rv1)
        maxdevvalue = rv1
        If Math.Abs(average - rv2) > maxdev Then
            maxdev = Math.Abs(average - rv2)
            maxdevvalue = rv2
        End If
        If Math.Abs(average - rv3) > maxdev Then
            maxdev = Math.Abs(average - rv3)
            maxdevvalue = rv3
        End If
        If average <> 0 Then
            answer = (Math.Abs(maxdevvalue - average) / average * 100)
            Return answer
        Else
            ' 999.9 is returned when the mean is zero, in place of a division by zero.
            Return 999.9
        End If
    End Function

    ''' <summary>
    ''' This overload works on a Single matrix indexed (value, row). Only rows whose Tested flag is
    ''' True contribute, each adding its first MaxValues entries, and no extremes are returned.
    ''' Tested needs at least MaxRow entries.
    ''' </summary>
    Public Shared Sub CalcStdDev(ByVal TestValues(,) As Single, ByVal Tested() As Boolean, ByRef MeanFigure As Double, ByRef stdfigure As Double, ByVal MaxValues As Integer, ByVal MaxRow As Integer)

        Dim iCount As Integer
        Dim lCountSeries As Long
        Dim dSumSeries, dSumSquares, StdDev As Double

        Dim i As Integer
        MeanFigure = 0
        stdfigure = -99999
        lCountSeries = 0
        dSumSeries = 0
        dSumSquares = 0
        For i = 0 To MaxRow - 1
            If Tested(i) = True Then
                For iCount = 0 To MaxValues - 1
                    lCountSeries = lCountSeries + 1
                    dSumSeries = dSumSeries + TestValues(iCount, i)
                    dSumSquares = dSumSquares + (TestValues(iCount, i) ^ 2)
                Next
            End If
        Next

        If lCountSeries > 0 Then

            MeanFigure = dSumSeries / lCountSeries

            If lCountSeries > 1 Then
                StdDev = Math.Sqrt((Math.Abs((lCountSeries * dSumSquares) - dSumSeries ^ 2)) / (lCountSeries ^ 2))
                stdfigure = StdDev
            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns a smoothed form of the newest result, TestResults(TestsCompleted). Averaging
    ''' switches on once a result reaches 20000 and switches off when a result falls to 100 or
    ''' below; the flag and window size persist in the caller between calls.
    ''' </summary>
    Public Shared Function PiDaAveraging(ByVal TestsCompleted As Integer, ByVal TestResults() As Single, ByRef AvgStarted As Boolean, ByRef AvgCount As Integer) As Single
        ' Any runtime error, such as an index below zero when AvgCount exceeds the available
        ' history, exits and returns 0. AvgStarted and AvgCount keep whatever updates were already
        ' made.
        On Error GoTo L0
        Dim NewValue As Single
        Dim i As Integer
        Dim iCount As Integer
        Dim Counter As Integer
        Dim j As Integer
        Dim ScaleFact As Double
        Dim AvgMinLev As Double = 15
        Dim AvgMaxLev As Double = 20000
        Dim AvgThreshold As Double = 100
        Dim weightedavg As Double
        Dim weightedcount As Double


        weightedcount = 0
        ScaleFact = 0
        weightedavg = 0
        ScaleFact = TestResults(TestsCompleted)
        NewValue = TestResults(TestsCompleted)
        If ScaleFact >= AvgMaxLev Then AvgStarted = True
        If AvgStarted = True Then

            ' The reset does not end this call. AvgCount then becomes 1, so the newest result is
            ' returned unchanged.
            If ScaleFact <= AvgThreshold Then
                AvgCount = 0
                AvgStarted = False
            End If

            ' The window grows by one result per call, up to 15 results.
            If AvgCount < AvgMinLev Then AvgCount = AvgCount + 1

            weightedcount = 0
            ' With TestsCompleted at zero there is no earlier history, so the newest result is
            ' returned as is.
            If TestsCompleted <> 0 Then

                iCount = TestsCompleted - (AvgCount - 1)
                j = TestsCompleted
                Counter = 0

                ' Walks backward from the newest result. The five newest weigh 1, the 6th to 14th
                ' weigh 0.9 down to 0.1, and the 15th weighs 0.05. For example, AvgCount 6 with
                ' the five newest at 20000 and the sixth at 30000 gives (100000 + 27000) / 5.9 ≈
                ' 21525.4.
                For i = 1 To AvgCount
                    Select Case Counter
                        Case 5
                            ScaleFact = (0.9) * TestResults(j)
                            weightedcount = weightedcount + 0.9
                        Case 6
                            ScaleFact = (0.8) * TestResults(j)
                            weightedcount = weightedcount + 0.8
                        Case 7
                            ScaleFact = (0.7) * TestResults(j)
                            weightedcount = weightedcount + 0.7
                        Case 8
                            ScaleFact = (0.6) * TestResults(j)
                            weightedcount = weightedcount + 0.6
                        Case 9
                            ScaleFact = (0.5) * TestResults(j)
                            weightedcount = weightedcount + 0.5
                        Case 10
                            ScaleFact = (0.4) * TestResults(j)
                            weightedcount = weightedcount + 0.4
                        Case 11
                            ScaleFact = (0.3) * TestResults(j)
                            weightedcount = weightedcount + 0.3
                        Case 12
                            ScaleFact = (0.2) * TestResults(j)
                            weightedcount = weightedcount + 0.2
                        Case 13
                            ScaleFact = (0.1) * TestResults(j)
                            weightedcount = weightedcount + 0.1
                        Case 14
                            ScaleFact = (0.05) * TestResults(j)
                            weightedcount = weightedcount + 0.05
                        Case Else
                            ScaleFact = (1.0) * TestResults(j)
                            weightedcount = weightedcount + 1

                    End Select

                    weightedavg = weightedavg + ScaleFact
                    j = j - 1
                    Counter = Counter + 1
                Next i

                ' Dividing by the summed weights rather than by the count keeps the result within
                ' the range of the inputs.
                weightedavg = weightedavg / weightedcount
                ScaleFact = weightedavg
                NewValue = ScaleFact
            End If
        End If

        PiDaAveraging = NewValue
        Exit Function

L0:
        Dim errnum As Integer
        errnum = Err.Number
        Exit Function
        Resume
    End Function


End Class
