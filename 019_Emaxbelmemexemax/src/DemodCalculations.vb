' Turns demodulated current readings into scaled RMS current, percent of full-load amps,
' load-variation figures, a spectrum of the load, and speeds. CalcDataSpectrum does most of the
' work. It steps through the raw array three elements at a time, window by window, and gets each
' window's RMS after DC removal through MfcLibrary. It then takes the mean, the mean absolute
' deviation and the peak deviation of those RMS values as percentages of the mean. Finally it runs
' an FFT over the RMS series and keeps the lower half. CalcCurrentRMS_1 and CalcPctFLA read values
' already held in ActiveTestData, while CalcFreq and CalcSpeed use only their arguments.
Imports System.Math
Imports ZenroLin.belmemex.emax

Public Class DemodCalculations


    Public Shared Function CalcCurrentRMS_1(active_test_data As ActiveTestData) As Single
        Try
            Dim transformer_current As Single

            ' A zero reading skips the scaling and falls through to return 0.
            If active_test_data.demod.CurrentRMS_1 = 0 Then GoTo ExitFunction

            ' Divides out the default scale ratio, then applies this test's ratio; e.g. 10 / (100
            ' / 1) = 0.1, then 0.1 * (200 / 2) = 10.
            transformer_current = active_test_data.demod.CurrentRMS_1 / (active_test_data.com.defCurrentTransScale / active_test_data.com.defCSFactorA)
            Return transformer_current * (active_test_data.demod.CurrentTransformer / active_test_data.demod.CurrentScaleFactorA)

ExitFunction:
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        Return 0
    End Function

    '****spectrum 数据转换
    Public Shared Function CalcDataSpectrum(ByRef active_test_data As ActiveTestData,
                                  demod_range As Integer,
                                  ByRef raw_data_array() As Double,
                                  cal_i1 As Single,
                                  samp_freq_factor As Integer,
                                  ByRef demod_data_array() As Single,
                                  ByRef demod_current_data_array() As Single,
                                  ByRef load_variation As Single,
                                  ByRef max_load_variation As Single,
                                  ByRef np_fla As Single,
                                  ByRef pct_fla As Single,
                                  ByRef current1_rms As Single) As Boolean

        Try
            Dim i As Long
            Dim demod As Long
            Dim k_index As Long
            Dim temp_data_array() As Double
            Dim num_of_cycles As Long
            Dim temp_current_data_array() As Single
            Dim ok As Boolean

            '计入循环次数
            Dim current_value As Double, average_value As Single
            Dim max_value, min_value As Double
            Dim ave_value1 As Double
            Dim sum_value As Double

            ReDim temp_data_array(samp_freq_factor - 1)
            ' Each 60 units of demod_range give 8192 windows; demod_range 30 gives 4096.
            num_of_cycles = demod_range / 60 * 2 * 4096
            ReDim temp_current_data_array(num_of_cycles - 1)

            Dim actual_index As Long = 0
            Try
                For i = 0 To num_of_cycles - 1
                    For demod = 0 To samp_freq_factor - 1
                        ' Windows start samp_freq_factor / (2 * demod_range / 60) samples apart,
                        ' and the sample index is tripled. With factor 1024 and range 60, window 1
                        ' starts at raw index 512 * 3 = 1536, so neighbouring windows overlap by
                        ' half.
                        actual_index = (samp_freq_factor / (2 * (demod_range / 60)) * i + demod) * 3

                        ' Reaching the array length ends this window early, and the
                        ' remaining slots keep the previous window's values.
                        If actual_index >= raw_data_array.Length Then Exit For

                        ' A nonzero cal_i1 rescales each sample by CurrentTransformer / cal_i1;
                        ' zero leaves samples unscaled.
                        If cal_i1 <> 0 Then
                            temp_data_array(demod) = (raw_data_array(actual_index) * active_test_data.demod.CurrentTransformer / cal_i1)
                        Else
                            temp_data_array(demod) = raw_data_array(actual_index)
                        End If
                    Next
                    Try
                        ' The window buffer is cleared of DC in place before its RMS is taken, and
                        ' the same buffer is reused by the next window.
                        ok = MfcLibrary.CalcRemoveDC(temp_data_array, samp_freq_factor) <> 0
                        temp_current_data_array(i) = MfcLibrary.CalcRMS(temp_data_array, samp_freq_factor)
                    Catch ex As Exception
                        ' A failure here is logged and the loop moves on, so that window's RMS
                        ' slot keeps its value of 0.
                        EmaxCalculations.LogCalculation("CalcDemodDataSpectrum1", CalcDataSpectrum, active_test_data.com.m_Mode)
                    End Try
                Next
            Catch ex As Exception
                EmaxCalculations.LogCalculation("CalcDemodDataSpectrum2", CalcDataSpectrum, active_test_data.com.m_Mode)
            End Try

            ' The caller receives the per-window RMS series itself.
            demod_current_data_array = temp_current_data_array

            max_value = temp_current_data_array(0)
            min_value = temp_current_data_array(0)

            ' A new buffer of num_of_cycles + 1 elements holds a copy of the RMS series for the
            ' FFT below.
            ReDim temp_data_array(num_of_cycles)
            For k_index = 0 To num_of_cycles - 1
                temp_data_array(k_index) = temp_current_data_array(k_index)
                sum_value = sum_value + temp_current_data_array(k_index)
                If temp_current_data_array(k_index) > max_value Then
                    max_value = temp_current_data_array(k_index)
                End If
                If temp_current_data_array(k_index) < min_value Then
                    min_value = temp_current_data_array(k_index)
                End If
            Next k_index

            '平均值
            average_value = sum_value / num_of_cycles
            ' The reported current is the mean of the window RMS values; a mean of 5 with np_fla
            ' 20 gives pct_fla 25.
            current1_rms = average_value
            pct_fla = average_value / np_fla * 100

            ' Sums absolute deviations from the mean; for RMS values 4 and 6 (mean 5),
            ' load_variation = 2 / 2 / 5 * 100 = 20.
            For k_index = 0 To num_of_cycles - 1
                If temp_current_data_array(k_index) > average_value Then
                    current_value = temp_current_data_array(k_index) - average_value
                Else
                    current_value = average_value - temp_current_data_array(k_index)
                End If
                ave_value1 = ave_value1 + current_value
            Next k_index
            '负载变化
            load_variation = ave_value1 / num_of_cycles / average_value * 100
            '负载变化的最大值
            If (max_value - average_value) > (average_value - min_value) Then
                ' Uses whichever of the peak above or the dip below the mean is larger; for max 6
                ' and min 4, (6 - 5) / 5 * 100 = 20.
                max_load_variation = (max_value - average_value) / average_value * 100
            Else
                max_load_variation = (average_value - min_value) / average_value * 100
            End If

            ' The RMS series is DC-removed and transformed in place over num_of_cycles points.
            ok = MfcLibrary.CalcRemoveDC(temp_data_array, num_of_cycles) <> 0
            ok = MfcLibrary.CalcFFT(temp_data_array, num_of_cycles, 0, active_test_data.com.m_Mode) <> 0 'do fft analysis

            ' Only the first half of the FFT output is kept, so 8192 windows yield 4096 spectrum
            ' values.
            ReDim Preserve temp_data_array(num_of_cycles / 2 - 1)
            ReDim demod_data_array(num_of_cycles / 2 - 1)
            For i = 0 To num_of_cycles / 2 - 1
                demod_data_array(i) = temp_data_array(i)
            Next
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            EmaxCalculations.LogCalculation("CalcDemodDataSpectrum", CalcDataSpectrum, active_test_data.com.m_Mode)
            ' Outputs assigned before the failure keep their values even though False is returned.
            Return False
        End Try
    End Function

    Public Shared Function CalcFreq(modified_speed As Single, Optional data_mode As Mode = 1) As Single
        Try
            ' Turns rpm into Hz; 1800 gives 30.
            CalcFreq = modified_speed / 60
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            EmaxCalculations.LogCalculation("CalcDemodFreq", CalcFreq, data_mode)
            Throw ex
        End Try
    End Function

    Public Shared Function CalcPctFLA(active_test_data As ActiveTestData) As Single
        Try
            If active_test_data.demod.CurrentRMS_1 = 0 Then GoTo ExitFunction

            ' Percent of nameplate full-load amps; 15 / 20 * 100 = 75.
            Return active_test_data.demod.CurrentRMS_1 / active_test_data.com.m_NPFLA * 100

ExitFunction:
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

        Return 0
    End Function

    Public Shared Sub CalcSpeed(v_cursor_freq As Single, np_poles As Integer, carrier_freq As Single, ByRef pole_pass_speed As Single, ByRef mechanical_speed As Single, ByRef reflected_speed As Single, Optional data_mode As Mode = 1)
        Dim synch_speed As Single
        Dim slip_speed As Double

        ' With carrier 60 Hz and 4 poles, synch_speed is 1800. A cursor of 2 Hz gives slip 0.5, so
        ' pole_pass_speed = 1800 - 30 = 1770.
        synch_speed = 120 * carrier_freq / Int(np_poles)
        slip_speed = v_cursor_freq / Int(np_poles)
        pole_pass_speed = synch_speed - 60 * slip_speed

        ' A 2 Hz cursor gives mechanical_speed 120, and with a 60 Hz carrier reflected_speed = 60
        ' * 62 = 3720.
        mechanical_speed = v_cursor_freq * 60
        reflected_speed = 60 * (v_cursor_freq + carrier_freq)

        ' Only the mechanical speed is logged.
        EmaxCalculations.LogCalculation("CalcDemodSpeed", mechanical_speed, data_mode)
    End Sub

End Class
