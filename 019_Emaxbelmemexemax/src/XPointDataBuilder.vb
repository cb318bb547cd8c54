''' <summary>
''' Builds x-axis arrays for plotting, each a two-dimensional array whose row 0 holds one x value
''' per point. Demod and InRush give evenly spaced frequency or time axes, and the two FFT builders
''' give frequency bins. BuildEccenXPointData also copies interleaved three-channel readings into
''' rows 1 to 3. Upper bounds are inclusive, so a last index n gives n + 1 points.
''' </summary>
Public Class XPointDataBuilder

    Public Shared Function Demod(ByRef DemodCurrentData As Single(), ByRef xPointData As Single(,), DemodRange As Integer, SampFreqFactor As Single, SampFreq As Single) As Boolean
        Dim PointsInDemodData As Integer = DemodCurrentData.GetUpperBound(0)
        Dim DemodCycles As Single = DemodRange / 60
        Dim SizeOfDemodData As Integer = DemodCurrentData.Length
        Dim XAxis(0, PointsInDemodData) As Single
        ' Worked example: DemodRange 600 gives 10 cycles. 1010 samples over 10 cycles is 101, so
        ' the divisor is (101 − 1) × 2 = 200. SampFreq 1000 with factor 2 gives 1000 / 1, and 1000
        ' / 200 = 5 per point.
        Dim Incr As Single = SampFreq / (SampFreqFactor / 2) / ((SizeOfDemodData / DemodCycles - 1) * 2) 'create x axis 
        For i = 0 To PointsInDemodData
            XAxis(0, i) = i * Incr
        Next
        xPointData = XAxis
        Return True
    End Function

    ''' <summary>
    ''' Integer overload with the same axis calculation; only the length of the data array is read.
    ''' </summary>
    Public Shared Function Demod(ByRef DemodCurrentData As Integer(), ByRef xPointData As Single(,), DemodRange As Integer, SampFreqFactor As Single, SampFreq As Single) As Boolean
        Dim PointsInDemodData As Integer = DemodCurrentData.GetUpperBound(0)
        Dim DemodCycles As Single = DemodRange / 60
        Dim SizeOfDemodData As Integer = DemodCurrentData.Length
        Dim XAxis(0, PointsInDemodData) As Single
        Dim Incr As Single = SampFreq / (SampFreqFactor / 2) / ((SizeOfDemodData / DemodCycles - 1) * 2) 'create x axis 
        For i = 0 To PointsInDemodData
            XAxis(0, i) = i * Incr
        Next
        xPointData = XAxis
        Return True
    End Function

    Public Shared Function InRush(ByRef XPointData As Double(,), RawDataSize As Long, CyclePoints As Long, SampFreq As Single,
                                  Optional userSelectedDataOffset As Single = 0) As Boolean
        ReDim XPointData(0, RawDataSize)
        Dim secs As Double                          'z axis = time in seconds, The time series data is assumed to have been collected at 1800 rpm in this constructor. 
        Dim i As Long

        ' CyclePoints 10 at SampFreq 1000 steps 0.01 s, so i = 3 gives 0.03 plus the offset.
        For i = 0 To RawDataSize
            secs = i * (CyclePoints / SampFreq)
            XPointData(0, i) = secs + userSelectedDataOffset  'offset for result pulling from DB
        Next
        Return True
    End Function

    Public Shared Function PowerFFT(ByRef XPointData As Double(,), RawDataSize As Long, SampNum As Long, SampFreq As Single) As Boolean
        ReDim XPointData(0, RawDataSize)

        Dim harmonicRelHz As Double
        For j As Long = 0 To RawDataSize
            ' Bins start at 0 Hz: SampFreq 1000 with SampNum 500 gives 0, 2, 4 Hz.
            harmonicRelHz = j * SampFreq / SampNum
            XPointData(0, j) = harmonicRelHz
        Next


        Return True
    End Function

    Public Shared Function VoltageCurrentFFT(ByRef XPointData As Double(,), RawDataSize As Long, SampNum As Long, SampFreq As Single) As Boolean
        ReDim XPointData(0, RawDataSize)

        Dim harmonicRelHz As Double
        For j As Long = 0 To RawDataSize
            ' Shifted one bin from PowerFFT, so the same inputs give 2, 4, 6 Hz.
            harmonicRelHz = (j + 1) * SampFreq / SampNum
            XPointData(0, j) = harmonicRelHz
        Next

        Return True
    End Function

    Public Shared Function BuildEccenXPointData(ByRef XPointData As Double(,), AdjustedRawData As Double(),
                                                SampNum As Long, SampFreq As Single, ByRef UI As Object, Optional isPSeries As Boolean = False) As Boolean
        ' The raw data holds one triple per point, and the Double quotient is rounded into the
        ' Long. For example, 30 values (upper bound 29) give 29/3 − 1 ≈ 8.67, which rounds to 9,
        ' so rows run 0 to 9 and read indices up to 29.
        Dim dataPoints As Long = AdjustedRawData.GetUpperBound(0) / 3 - 1      'From Emax VB6 Code 3 point recording
        ReDim XPointData(3, dataPoints)

        With XPointData

            '**************************
            'create x axis Frequency and converted units
            '**************************
            Dim Hz As Double, shift As Integer = 1, Part As Single = 0.00215
            ' P-series corrections apply from 150 Hz up. Normally Hz grows by 0.215%, so 1000
            ' becomes 1002.15; below 12000 sampling it shrinks by 0.0215%, so 1000 becomes
            ' 999.785.
            If isPSeries And SampFreq < 12000 Then
                shift = -1                                      'Emax 2552 have a reverse compensation for filters
                Part = 0.000215
            End If

            For j As Long = 0 To dataPoints
                Hz = j * (SampFreq / SampNum)
                If isPSeries Then
                    If Hz >= 150 Then Hz += shift * Part * Hz       'Emax VB6 code corrections to Hz 
                End If
                .SetValue(Hz, 0, j)                             'set Hz 'see .SetValue syntax if (column, row)
                .SetValue(AdjustedRawData(j * 3), 1, j)         'y axis 1 
                .SetValue(AdjustedRawData(j * 3 + 1), 2, j)         'y axis 2 
                .SetValue(AdjustedRawData(j * 3 + 2), 3, j)         'y axis 3 
            Next
        End With

        Return True
    End Function

End Class
