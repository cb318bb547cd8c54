' Computes an eccentricity current spectrum for the active test and derives motor speed and
' eccentricity frequency from it. All methods share one ActiveTestData held in atd, mostly its
' eccen and com parts, so call order matters. Calibration values are loaded into atd first, then
' raw data is scaled into m_AdjustedRawData, and the MfcLibrary time-domain and FFT calls fill com
' results. CalculateSpectrumInternal then copies the peaks, chart data and noise level into eccen.
' CalcSpectrumEccenPoints relies on Speed, NPBars and Spec.ChartDataMax already being set;
' calcChartMaxMin fills that last value from m_xPointData.
Imports Emax.belmemex.emax.calculations.EmaxCalculations
Imports Emax.belmemex.emax.calibration
Imports ZenroLin.belmemex.emax
Imports belmemex.util


Namespace calculations
Public Class Eccen
    Private atd_val As ZenroLin.belmemex.emax.ActiveTestData
    Private charting As Object
    Property References As ReferenceObjects

    ''' <summary>
    ''' Both arguments are kept for the object's lifetime; later methods reach the UI selection
    ''' through References and the measurement state through atd.
    ''' </summary>
    Sub New(ByRef ref_objects As ReferenceObjects, ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData)
        References = ref_objects
        Me.atd = active_test_data
    End Sub

    Public Property atd As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd_val
        End Get
        Set(value As ZenroLin.belmemex.emax.ActiveTestData)
            atd_val = value
        End Set
    End Property

    ''' <summary>
    ''' Loads event and scalar data into atd.eccen, formats raw data from the test dataset, then
    ''' runs a full CalcSpectrum with calibration. Neutral mode returns before anything is loaded. A
    ''' False result is ignored, and exceptions are reported through Debug.DisplayError and
    ''' swallowed.
    ''' </summary>
    Public Sub InitEccenData()

        Try

            If atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.MODE_NEUTRAL Then
                Exit Sub
            End If

            atd.eccen.GetEventNumData(atd)
            atd.eccen.GetScalarData(atd)

            ' Formatting must come before CalcSpectrum because the adjustment step reads
            ' atd.eccen.rawData.
            RawDataFormatter.FomatCurrentRawData(atd.com.m_TestDataDataSet, atd.eccen.rawData)

            ' With every optional argument at its default, calibration is loaded and the
            ' adjustment path is chosen by tech type alone.
            If (Not CalcSpectrum(False, False, False, False, Nothing)) Then
                'do nothing
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try

    End Sub

    ''' <summary>
    ''' For tech type 9 this only re-formats and rescales the raw data and returns that result, so
    ''' no time-domain, FFT or CalculateSpectrumInternal step runs. Otherwise it loads the changed
    ''' calibration values, applies phase inversion and swap, and then follows the same pipeline as
    ''' CalcSpectrum.
    ''' </summary>
    Public Function RecalculateCalcSpectrum(probe_changed As Boolean, is_form_initialized As Boolean) As Boolean
        If References.UI.activeSelection.testHistory.tech_type_id = 9 Then  'EAM Impulse
            RawDataFormatter.FomatCurrentRawData(atd.com.m_TestDataDataSet, atd.eccen.rawData)
            ' A clone of rawData is passed, so the EAM adjustment reads a copy rather than the
            ' array held in eccen.
            Return RawDataAdjustment.EAMAdjustCurrentDataSCM(CType(atd.eccen.rawData.Clone(), Int32()), atd.eccen.m_AdjustedRawData, CSng(atd.eccen.CurrentScaleFactorA), CSng(atd.eccen.CurrentScaleFactorB), CSng(atd.eccen.CurrentScaleFactorC), atd.eccen.CurrentTransformer, 2, References.UI.activeselection.test.test_setup, CStr(atd.com.m_BelmemexAssetSectionId), CStr(atd.com.m_TestTypeId), 1, atd.com.m_Mode)

        Else
            Dim calc_cal As CalibrationValues = New CalibrationValues(References)

            If calc_cal.LoadChangedEccentricityCalValuesIntoATD(probe_changed, atd.eccen, atd.com) = False Then
                Return False
            End If
            ' Inversion runs before the swap, and both change rawData before scaling, so
            ' m_AdjustedRawData reflects them.
            SignalModification.InvertSelectedSignals(CType(atd.com.m_TestTypeId, Integer), atd.eccen.rawData, atd.com.PhaseInvertSignalIndex, atd.com.m_Mode)
            SignalModification.Swap2Signals(CType(atd.com.m_TestTypeId, Integer), CType(atd.com.PhaseSwapSignalIndex, Int32), atd.eccen.rawData, atd.com.m_Mode)
            If (RawDataAdjustment.AdjustCurrentData(CType(atd.eccen.rawData, Int32()), atd.eccen.m_AdjustedRawData, CSng(atd.eccen.CurrentScaleFactorA), CSng(atd.eccen.CurrentScaleFactorB), CSng(atd.eccen.CurrentScaleFactorC), atd.eccen.CurrentTransformer, atd.com.m_Mode, 1, ZenroLin.belmemex.emax.Mode.MODE_INITIALIZED) = False) Then
                Return False
            End If
            ' The time-domain call signals failure with a numeric zero, while the FFT call below
            ' returns a Boolean.
            If (MfcLibrary.CalcCurrentTimeDomain(atd.eccen.m_AdjustedRawData, atd.com.m_ResultsArray, atd.eccen.SampNum, 1, atd.com.m_Mode) = 0) Then
                Return False
            End If

            If (MfcLibrary.CalcCurrentSpectrumFFT(atd.eccen.m_AdjustedRawData, atd.com.m_ResultsArray, atd.eccen.SampNum, atd.eccen.SampFreq, atd.eccen.WindowsFunction, 1, atd.com.m_Mode) = False) Then
                Return False
            End If

            Return CalculateSpectrumInternal(is_form_initialized)
        End If
    End Function

    ''' <summary>
    ''' skip_calibration lets a caller keep calibration values already in atd. A non-null
    ''' scm_config_dataset forces the SCM adjustment whatever the tech type. With no dataset, tech
    ''' type 9 uses the SCM adjustment with the active test setup and any other type uses
    ''' AdjustCurrentData. Every route then runs the time domain, the FFT and
    ''' CalculateSpectrumInternal, and returns False at the first failing step.
    ''' </summary>
    Public Function CalcSpectrum(ByVal probe_changed As Boolean, is_form_initialized As Boolean, Optional ByVal skip_calibration As Boolean = False, Optional ByVal eam_capture As Boolean = False, Optional ByVal scm_config_dataset As DataSet = Nothing) As Boolean


        Dim calc_cal As CalibrationValues = New CalibrationValues(References)

        If skip_calibration = False Then
            If calc_cal.LoadEccentricityCalValuesIntoATD(probe_changed, atd.eccen, atd.com) = False Then
                Return False
            End If
        End If

        If (scm_config_dataset Is Nothing) Then
            If References.UI.activeSelection.testHistory.tech_type_id = 9 Then  '9 = EAM_IMPULSE
                If RawDataAdjustment.EAMAdjustCurrentDataSCM(CType(atd.eccen.rawData.Clone(), Int32()), atd.eccen.m_AdjustedRawData, CSng(atd.eccen.CurrentScaleFactorA), CSng(atd.eccen.CurrentScaleFactorB), CSng(atd.eccen.CurrentScaleFactorC), atd.eccen.CurrentTransformer, 2, References.UI.activeselection.test.test_setup, CStr(atd.com.m_BelmemexAssetSectionId), CStr(atd.com.m_TestTypeId), 1, atd.com.m_Mode) = False Then
                    Return False
                End If
            Else
                If RawDataAdjustment.AdjustCurrentData(CType(atd.eccen.rawData, Int32()), atd.eccen.m_AdjustedRawData, CSng(atd.eccen.CurrentScaleFactorA), CSng(atd.eccen.CurrentScaleFactorB), CSng(atd.eccen.CurrentScaleFactorC), atd.eccen.CurrentTransformer, atd.com.m_Mode, 1, ZenroLin.belmemex.emax.Mode.MODE_INITIALIZED) = False Then
                    Return False
                End If
            End If
        Else 'call this only for SCM tapes
            ' The caller's dataset takes the place of the active test's test_setup used in the
            ' tech type 9 branch.
            If RawDataAdjustment.EAMAdjustCurrentDataSCM(CType(atd.eccen.rawData.Clone(), Int32()), atd.eccen.m_AdjustedRawData, CSng(atd.eccen.CurrentScaleFactorA), CSng(atd.eccen.CurrentScaleFactorB), CSng(atd.eccen.CurrentScaleFactorC), atd.eccen.CurrentTransformer, 2, scm_config_dataset, CStr(atd.com.m_BelmemexAssetSectionId), CStr(atd.com.m_TestTypeId), 1, atd.com.m_Mode) = False Then
                Return False
            End If
        End If

        If (MfcLibrary.CalcCurrentTimeDomain(atd.eccen.m_AdjustedRawData, atd.com.m_ResultsArray, atd.eccen.SampNum, 1, atd.com.m_Mode) = 0) Then
            Return False
        End If
        If (MfcLibrary.CalcCurrentSpectrumFFT(atd.eccen.m_AdjustedRawData, atd.com.m_ResultsArray, atd.eccen.SampNum, atd.eccen.SampFreq, atd.eccen.WindowsFunction, 1, atd.com.m_Mode) = False) Then
            Return False
        End If
        Return CalculateSpectrumInternal(is_form_initialized)
    End Function

    ''' <summary>
    ''' Copies peak amplitudes, their frequencies and RMS values from com.vType, where the
    ''' MfcLibrary calls above leave them, into eccen. It then computes PctFLA, may fill Speed,
    ''' builds chart and x-point data, and sets NoiseLevel. It fails only if the charting conversion
    ''' fails.
    ''' </summary>
    Public Function CalculateSpectrumInternal(is_form_initialized As Boolean) As Boolean
        atd.eccen.MaxAmp1 = atd.com.vType.MaxAmp1_108
        atd.eccen.MaxAmp2 = atd.com.vType.MaxAmp2_109
        atd.eccen.MaxAmp3 = atd.com.vType.MaxAmp3_110
        atd.eccen.MaxAmpFreq1 = atd.com.vType.MaxAmpFreq1_111
        atd.eccen.MaxAmpFreq2 = atd.com.vType.MaxAmpFreq2_112
        atd.eccen.MaxAmpFreq3 = atd.com.vType.MaxAmpFreq3_113
        atd.eccen.CurrentTotRMS1 = CSng(atd.com.vType.CurrentTotRMS1_32)
        atd.eccen.CurrentTotRMS2 = CSng(atd.com.vType.CurrentTotRMS2_36)
        atd.eccen.CurrentTotRMS3 = CSng(atd.com.vType.CurrentTotRMS3_40)
        atd.eccen.CurrentTotRMSImbal = atd.com.vType.CurrentTotRMSImbal_106
        ' PctFLA must be set before the speed step because CalculateModifiedSpeed reads
        ' atd.eccen.PctFLA.
        atd.eccen.PctFLA = PctFlaForCurrent(atd)
        ' Speed is filled only before the form is initialized, outside auto tests, and when it is
        ' still 0, so a non-zero speed is kept. Mode 1 always computes a modified speed, mode 2
        ' prefers a recorded speed, and other modes leave Speed alone.
        If (is_form_initialized = False) Then
            Select Case atd.com.m_Mode
                Case 1

                    If atd.com.isAutoTest = False Then
                        If atd.eccen.Speed = 0 Then
                            atd.eccen.Speed = CalculateModifiedSpeed()
                        End If
                    End If
                Case 2

                    If atd.com.isAutoTest = False Then
                        If (atd.eccen.Speed = 0) Then
                            SetSpeed()
                        End If
                    End If
            End Select
        End If
        ' The statistics and the x-point builder below both read m_chartRawData, so it has to be
        ' produced first.
        If RawDataAdjustment.CurrentDataForCharting(atd.eccen.m_AdjustedRawData, atd.eccen.m_chartRawData, atd.eccen.SampNum) = False Then
            Return False
        End If

        Dim is_pseries As Boolean = False
        ' With no UI, is_pseries stays False and the builder receives Nothing in place of the UI
        ' reference.
        If References.UI IsNot Nothing Then
            is_pseries = DataTechType.IsPSeries(atd.com, References.UI)
        End If
        StandardDeviation(atd.eccen.m_chartRawData, atd.eccen.Spec.MeanFigure, atd.eccen.Spec.StandardDeviation, 0, 0)


        If References.UI Is Nothing Then
            XPointDataBuilder.BuildEccenXPointData(atd.eccen.m_xPointData, atd.eccen.m_chartRawData, atd.eccen.SampNum, atd.eccen.SampFreq, Nothing, is_pseries)
        Else
            XPointDataBuilder.BuildEccenXPointData(atd.eccen.m_xPointData, atd.eccen.m_chartRawData, atd.eccen.SampNum, atd.eccen.SampFreq, atd.GetUIRef, is_pseries)
        End If
        ' NoiseLevel is the mean plus one standard deviation of the chart data; for example, a
        ' mean of 0.2 and a deviation of 0.05 give 0.25.
        atd.eccen.NoiseLevel = CDbl(atd.eccen.Spec.MeanFigure + atd.eccen.Spec.StandardDeviation)
        Return True
    End Function 'CalculateSpectrumInternal

    ''' <summary>
    ''' LastSpeedTaken reports elapsed time through the ByRef time_since_last_speed; -20 is passed
    ''' as it stands. Only a positive elapsed value uses the recorded speed, and zero or negative
    ''' falls back to the modified speed.
    ''' </summary>
    Private Sub SetSpeed()
        Dim time_since_last_speed As Integer
        Dim last_speed_taken As RecordedSpeed
        Dim recorded_speed As Single
        last_speed_taken = New RecordedSpeed(atd)
        recorded_speed = last_speed_taken.LastSpeedTaken(time_since_last_speed, -20)
        If (time_since_last_speed > 0) Then
            atd.eccen.Speed = CDbl(recorded_speed)
        Else
            atd.eccen.Speed = CDbl(CalculateModifiedSpeed())
        End If
    End Sub

    ''' <summary>
    ''' Computes SyncSpeed from the carrier frequency and pole count, then ModifiedSpeed from it
    ''' with m_NPSpeed and PctFLA. Both are stored in Spec as a side effect, and the modified value
    ''' is returned.
    ''' </summary>
    Private Function CalculateModifiedSpeed() As Single
        atd.eccen.Spec.SyncSpeed = SyncSpeed(atd.eccen.CarrierFreq, atd.com.m_NPPoles, atd.com.m_Mode)
        atd.eccen.Spec.ModifiedSpeed = ModifiedSpeed(atd.eccen.Spec.SyncSpeed, atd.eccen.CarrierFreq, atd.com.m_NPSpeed, atd.eccen.PctFLA, atd.com.m_Mode)
        Return atd.eccen.Spec.ModifiedSpeed
    End Function

    Public Function CalcSpectrumEccenPoints(Optional ByVal is_manual As Boolean = False, Optional ByVal show_messages As Boolean = False, Optional ByVal is_form_initialized As Boolean = True) As Boolean

        ' Converts between Hz and rpm, so EccenFreq = Speed / 60 × NPBars.
        Const sync_rpm As Integer = 60

        '- if NPBars = 0 then exit
        If (atd.eccen.Spec.NPBars = 0 Or atd.eccen.Speed = 0 Or atd.eccen.Speed_lc_status = LCStatus.LC_SPEED_INVALID) And Not is_manual Then
            If show_messages Then
                If (atd.eccen.Spec.NPBars = 0) Then
                    InformUser.ProgramError(MultiLang.Translate("The number of rotor bars is unknown."), MultiLang.Translate("Error!"))
                End If

                If (atd.eccen.Speed_lc_status = LCStatus.LC_SPEED_INVALID) Then
                    InformUser.ProgramError(MultiLang.Translate("The speed is invalid!"), MultiLang.Translate("Error!"))

                End If

                If (atd.eccen.Speed = 0) Then
                    InformUser.ProgramError(MultiLang.Translate("The speed is 0."), MultiLang.Translate("Error!"))
                End If
            End If
            Debug.WriteLine("Exiting the CalcSpectrumEccenPoints because NPbars is 0, or Speed is 0 or speed_lc_status = 1....")
            Debug.WriteLine(String.Format("    NPBars is: {0}", atd.eccen.Spec.NPBars))
            Debug.WriteLine(String.Format("    Speed is: {0}", atd.eccen.Speed))
            Debug.WriteLine(String.Format("    Speed_lc_status is: {0}", atd.eccen.Speed_lc_status))

            If is_manual Then atd.eccen.EccenFreq = 0

            Return False
        End If

        ' The cursor offset is added to the first peak frequency. For example, 400 + 60 gives 460
        ' Hz, and with 28 bars the speed becomes 460 × 60 / 28 ≈ 985.7 rpm.
        If is_manual Then  ' calculate eccentricity from bar pass
            atd.eccen.EccenFreq = atd.eccen.Spec.CursorFreq + atd.eccen.MaxAmpFreq1
            atd.eccen.EccenFreqLCStatus = LCStatus.LC_VALID
            ' With zero bars the speed and its status are left unchanged, but EccenFreq is still
            ' marked valid.
            If atd.eccen.Spec.NPBars <> 0 Then
                atd.eccen.Speed_lc_status = LCStatus.LC_VALID
                If Not atd.eccen.Speed = (atd.eccen.EccenFreq * sync_rpm) / atd.eccen.Spec.NPBars Then
                    atd.eccen.Speed = (atd.eccen.EccenFreq * sync_rpm) / atd.eccen.Spec.NPBars
                End If
            End If
        Else ' automatic calculating speed from bar pass
            ' A valid positive EccenFreq outside form initialization counts as user-selected, and
            ' speed is recomputed from it. Otherwise EccenFreq comes from speed: 1785 rpm with 28
            ' bars gives 1785 / 60 × 28 = 833 Hz.
            If (atd.eccen.EccenFreq > 0 And atd.eccen.EccenFreqLCStatus = LCStatus.LC_VALID And Not is_form_initialized) Then 'eccentircity is user selected
                If (atd.eccen.Spec.NPBars <> 0) Then
                    If Not atd.eccen.Speed = ((atd.eccen.EccenFreq * sync_rpm) / atd.eccen.Spec.NPBars) Then
                        atd.eccen.Speed = ((atd.eccen.EccenFreq * sync_rpm) / atd.eccen.Spec.NPBars)
                    End If
                Else
                    Debug.WriteLine("Number of bars is unknown (0).")
                End If
            Else
                atd.eccen.EccenFreq = (atd.eccen.Speed / sync_rpm) * atd.eccen.Spec.NPBars
            End If
        End If

        ' The accepted range is 200 up to Spec.ChartDataMax. A rejected frequency returns False
        ' before EccenPeaks, but the EccenFreq and Speed already written stay in atd.
        If (atd.eccen.EccenFreq < 200) Then
            If show_messages Then
                InformUser.ProgramError(MultiLang.Translate("Eccentricity frequency too low."), MultiLang.Translate("Error!"))
            End If
            Return False
        End If
        If (atd.eccen.EccenFreq > atd.eccen.Spec.ChartDataMax) Then
            If show_messages Then
                InformUser.ProgramError(MultiLang.Translate("Eccentricity frequency too high."), MultiLang.Translate("Error!"))
            End If
            Return False
        End If

        ' Runs only once the eccentricity frequency is in range.
        EccenPeaks(atd)

        Return True
     End Function 'End CalcSpectrumEccenPoints

    ''' <summary>
    ''' Scans row 0 of m_xPointData across its second dimension for the largest and smallest values
    ''' and stores them as single-precision limits. If the array is empty, the first index throws,
    ''' and the error is reported while the old limits stay.
    ''' </summary>
    Sub calcChartMaxMin()
        Dim i As Single
        Dim MaxVal As Double
        Dim MinVal As Double

        Try
            With atd.eccen
                'intialize the max & min to the first value
                MaxVal = .m_xPointData(0, 0)
                MinVal = .m_xPointData(0, 0)

                For i = 1 To .m_xPointData.GetUpperBound(1)
                    If MaxVal < .m_xPointData(0, i) Then
                        MaxVal = .m_xPointData(0, i)
                    End If

                    If MinVal > .m_xPointData(0, i) Then
                        MinVal = .m_xPointData(0, i)
                    End If
                Next

                .Spec.ChartDataMax = CSng(MaxVal)
                .Spec.ChartDataMin = CSng(MinVal)
            End With
        Catch ex As Exception
            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub

    ''' <summary>
    ''' Performs only the raw-data scaling into m_AdjustedRawData, with the same tech type split as
    ''' CalcSpectrum. It runs no calibration, time-domain calculation, FFT or result copying.
    ''' </summary>
    Function CalcEccenTimeDomain() As Boolean

        If References.UI.activeSelection.testHistory.tech_type_id = 9 Then  'EAM_IMPULSE
            If RawDataAdjustment.EAMAdjustCurrentDataSCM(CType(atd.eccen.rawData.Clone(), Int32()), atd.eccen.m_AdjustedRawData, CSng(atd.eccen.CurrentScaleFactorA), CSng(atd.eccen.CurrentScaleFactorB), CSng(atd.eccen.CurrentScaleFactorC), atd.eccen.CurrentTransformer, 2, References.UI.activeselection.test.test_setup, CStr(atd.com.m_BelmemexAssetSectionId), CStr(atd.com.m_TestTypeId), 1, atd.com.m_Mode) = False Then
                Return False
            End If
        Else
            If RawDataAdjustment.AdjustCurrentData(CType(atd.eccen.rawData, Int32()), atd.eccen.m_AdjustedRawData, CSng(atd.eccen.CurrentScaleFactorA), CSng(atd.eccen.CurrentScaleFactorB), CSng(atd.eccen.CurrentScaleFactorC), atd.eccen.CurrentTransformer, atd.com.m_Mode, 1, ZenroLin.belmemex.emax.Mode.MODE_INITIALIZED) = False Then
                Return False
            End If
        End If

        Return True
    End Function

End Class
End Namespace
