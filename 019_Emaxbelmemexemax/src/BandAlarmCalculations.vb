''' <summary>
''' Band alarm peak search over the demodulated current spectrum (BandAlarms, Demod): the
''' spectrum of one range comes from the DemodSpectrumData table that Demod.GetACDynamicNumData
''' fills (columns ref_id, range, enabled, data, dBdata), and bin i lies at i times the step that
''' XPointDataBuilder.Demod gives its x axis.
''' </summary>
Public Class BandAlarmCalculations

    ''' <summary>The spectrum (linear and dB) and the range of the row ref_id = range_ref_id.</summary>
    Public Shared Function getDataForRange(ByRef data() As Single, ByRef db_data() As Single, ByRef data_size As Integer,
                                           ByVal range_ref_id As Object, ByVal spectrum_dataset As DataSet) As Boolean
        Dim rows() As DataRow = spectrum_dataset.Tables("DemodSpectrumData").Select("ref_id='" & range_ref_id & "'")
        If rows.Length = 0 Then Return False
        Return ReadRow(rows(0), data, db_data, data_size)
    End Function

    ''' <summary>The spectrum (linear and dB) and the range of the enabled row with the highest range.</summary>
    Public Shared Function getDataWithHighestRange(ByRef data() As Single, ByRef db_data() As Single, ByRef data_size As Integer,
                                                   ByVal spectrum_dataset As DataSet) As Boolean
        Dim best As DataRow = Nothing
        For Each row As DataRow In spectrum_dataset.Tables("DemodSpectrumData").Rows
            If IsDBNull(row("data")) OrElse row("data") Is Nothing Then Continue For
            If best Is Nothing OrElse CInt(row("range")) > CInt(best("range")) Then best = row
        Next
        If best Is Nothing Then Return False
        Return ReadRow(best, data, db_data, data_size)
    End Function

    Private Shared Function ReadRow(row As DataRow, ByRef data() As Single, ByRef db_data() As Single, ByRef data_size As Integer) As Boolean
        If IsDBNull(row("data")) Then Return False
        data = CType(row("data"), Single())
        If Not IsDBNull(row("dBdata")) Then db_data = CType(row("dBdata"), Single())
        data_size = CInt(row("range"))
        Return True
    End Function

    ''' <summary>
    ''' The highest level between min_freq and max_freq (Hz) and its frequency. data_size is the
    ''' demodulation range of the data (as XPointDataBuilder.Demod takes it). With no bin in the
    ''' band both stay 0.
    ''' </summary>
    Public Shared Sub FindPeak(ByVal data() As Single, ByVal data_size As Integer, ByVal min_freq As Single, ByVal max_freq As Single,
                               ByRef peak_freq As Double, ByRef peak_level As Double, ByVal samp_freq As Single, ByVal samp_freq_factor As Single)
        peak_freq = 0
        peak_level = 0
        If data Is Nothing OrElse data.Length < 2 OrElse data_size = 0 Then Exit Sub
        Dim cycles As Single = data_size / 60
        Dim incr As Double = samp_freq / (samp_freq_factor / 2) / ((data.Length / cycles - 1) * 2)
        If incr <= 0 Then Exit Sub
        Dim found As Boolean = False
        For i As Integer = Math.Max(0, CInt(Math.Ceiling(min_freq / incr))) To data.Length - 1
            Dim f As Double = i * incr
            If f > max_freq Then Exit For
            If f < min_freq Then Continue For
            If Not found OrElse data(i) > peak_level Then
                peak_level = data(i)
                peak_freq = f
                found = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Percent of full-load current above 150 is out of the range the band alarms are set for:
    ''' marks it on the spectrum and returns False.
    ''' </summary>
    Public Shared Function verifyGoodCalculatePctFLA(ByVal atd As ActiveTestData) As Boolean
        atd.demod.Spec.bPercentFLAAbove150 = atd.demod.PctFLA > 150
        Return Not atd.demod.Spec.bPercentFLAAbove150
    End Function
    ''' <summary>
    ''' A new band at the cursor: centred on center_freq (Hz), as wide as two lines of the spectrum on
    ''' each side (the x step of atd.demod.m_xPointData), with its alarm and alert levels at the amplitude
    ''' the horizontal cursor marks (0 when it is not shown), in the units the spectrum is plotted in,
    ''' and the band's peak in the spectrum of the range shown, as the band alarm dialog shows them.
    ''' </summary>
    Public Shared Sub CalcNewBandAlarm(ByVal band_row As DataRow, ByVal center_freq As Single, ByVal atd As ActiveTestData, ByVal amplitude As Single)
        Dim step_hz As Single = 0
        Dim x_points As Single(,) = atd.demod.m_xPointData
        If x_points IsNot Nothing AndAlso x_points.GetLength(1) > 1 Then step_hz = x_points(0, 1) - x_points(0, 0)
        band_row("centerFreq") = center_freq
        band_row("freqRange") = step_hz * 2
        For Each level As String In {"alarmLevel", "alertLevel", "dBalarmLevel", "dBalertLevel"}
            band_row(level) = amplitude
        Next
        Dim data() As Single = Nothing, db_data() As Single = Nothing, data_size As Integer
        Dim peak_freq, peak_level, db_peak_freq, db_peak_level As Double
        getDataForRange(data, db_data, data_size, atd.demod.RangeRefID, atd.demod.dsDemodSpectrumData)
        FindPeak(data, data_size, center_freq - step_hz * 2, center_freq + step_hz * 2, peak_freq, peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
        FindPeak(db_data, data_size, center_freq - step_hz * 2, center_freq + step_hz * 2, db_peak_freq, db_peak_level, atd.demod.SampFreq, atd.demod.SampFreqFactor)
        band_row("PeakFreq") = peak_freq
        band_row("PeakLevel") = peak_level
        band_row("dBPeakFreq") = db_peak_freq
        band_row("dBPeakLevel") = db_peak_level
    End Sub
End Class
