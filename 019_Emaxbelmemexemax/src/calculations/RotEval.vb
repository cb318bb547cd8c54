Imports System.Math
Imports ZenroLin.belmemex.emax

Namespace calculations
Public Class RotEval
    ''' <summary>The kinds of rotor evaluation ATDRetriever loads: standard (an AC capture, power type 1), summary (a DC current test, power type 2, as RunDCCurrentTest calculates it).</summary>
    Public Enum Type As Short
        Standard = 1
        Summary = 2
    End Enum
    Private atd_val As ActiveTestData
    Private charting As Object
    Property References As ReferenceObjects

    Public Sub New(ByRef refs As ReferenceObjects, ByRef activeTestData As ActiveTestData)
        References = refs
        atd_val = activeTestData
    End Sub
    Public Property atd As ActiveTestData
        Get
            Return atd_val
        End Get
        Set(ByVal Value As ActiveTestData)
            atd_val = Value
        End Set
    End Property

    Sub InitRotEvalData(PowerType As Int16)
        ' this sub does the following on form initialization
        ' 1) gets runresults number (the last record...in chron order
        ' 2) gets scalar data tied to the event numand sets the variables in atd
        ' 3) formats the raw data to correct 2-byte integer format
        ' 4) calculates a spectrum based on the raw data and assigns needed vars to atd 
        ' get database txn number (if its a composite it'll get the right rec id - id of last run result)
        Try
            ' Manual mode returns before any event, scalar or raw data is loaded.
            If atd.com.m_Mode = Mode.MANUAL Then Return
            atd.RotEval.GetEventNumData(atd)
            atd.RotEval.GetScalarData(atd)
            RawDataFormatter.FomatCurrentRawData(atd.com.m_TestDataDataSet, atd.RotEval.rawData)
            If Not CalcSpectrum(False, False, PowerType) Then
                ' try to calculate the spectrum data
                ' the calc spectrum function generates the message...
            End If
        Catch ex As Exception

            Debug.DisplayError(ex, "Empty Exception Handler")
        End Try
    End Sub

    Function RecalculateCalcSpectrum(ProbeChanged As Boolean, isFormInitialized As Boolean, Optional powertype As Int16 = 1) As Boolean
        ' Tech type 9 formats into rotor rawData and adjusts a clone of it with
        ' power type 1. It returns without recalculating the spectrum or speed.
        If References.UI.activeSelection.testHistory.tech_type_id = 9 Then
            RawDataFormatter.FomatCurrentRawData(atd.com.m_TestDataDataSet, atd.RotEval.rawData)
            If Not RawDataAdjustment.EAMAdjustCurrentDataSCM(atd.RotEval.rawData.Clone, atd.RotEval.m_AdjustedRawData, _
                                              CSng(atd.RotEval.CurrentScaleFactorA), CSng(atd.RotEval.CurrentScaleFactorB), CSng(atd.RotEval.CurrentScaleFactorC), _
                                              atd.RotEval.CurrentTransformer, atd.RotEval.Current_OffSet, _
                                              References.UI.activeSelection.test.test_setup, atd.com.m_BelmemexAssetSectionId, atd.com.m_TestTypeId, 1, atd.com.m_Mode) Then Return False
            Return True
        Else
            Dim CalVals As New calibration.CalibrationValues(References)
            ' set the vType Calibration values for this test from the calibration db table vals
            ' and set the rotor eval calibration values from the calibration db table, current vals
            ' these Values will be used in the adjustment of the raw data below.
            If Not CalVals.LoadChangedRotorEvalCalValuesIntoAtd(atd.RotEval, atd.com) Then Return False

            ' Inversion runs before the swap, so PhaseInvertSignalIndex addresses signals in their
            ' captured order.
            SignalModification.InvertSelectedSignals(CType(atd.com.m_TestTypeId, BelmemexTestTypes), atd.RotEval.rawData, atd.com.PhaseInvertSignalIndex, atd.com.m_Mode)
            SignalModification.Swap2Signals(CType(atd.com.m_TestTypeId, BelmemexTestTypes), CInt(atd.com.PhaseSwapSignalIndex), atd.RotEval.rawData, atd.com.m_Mode)

            If Not RawDataAdjustment.AdjustCurrentData(atd.RotEval.rawData, atd.RotEval.m_AdjustedRawData,
                                                       CSng(atd.RotEval.CurrentScaleFactorA),
                                                       CSng(atd.RotEval.CurrentScaleFactorB),
                                                       CSng(atd.RotEval.CurrentScaleFactorC),
                                                       atd.RotEval.CurrentTransformer,
                                                       atd.RotEval.Current_OffSet, powertype,
                                                       atd.com.m_Mode) Then Return False

            ' with call to calculation library...
            Return CalculateRotEval(isFormInitialized, powertype)
        End If

    End Function
    Function CalcSpectrum(ProbeChanged As Boolean, isFormInitialized As Boolean, Optional powertype As Int16 = 1) As Boolean

        Dim CalVals As New calibration.CalibrationValues(References)
        ' set the vType Calibration values for this test from the calibration db table vals
        ' and set the rotor eval calibration values from the calibration db table, current vals
        If Not CalVals.LoadRotorEvalCalValuesIntoATD(ProbeChanged, atd.RotEval, atd.com) Then Return False

        If References.UI.activeSelection.testHistory.tech_type_id = 9 Then
            If Not RawDataAdjustment.EAMAdjustCurrentDataSCM(atd.RotEval.rawData.Clone, atd.RotEval.m_AdjustedRawData,
                                              CSng(atd.RotEval.CurrentScaleFactorA), CSng(atd.RotEval.CurrentScaleFactorB), CSng(atd.RotEval.CurrentScaleFactorC),
                                              atd.RotEval.CurrentTransformer, atd.RotEval.Current_OffSet,
                                              References.UI.activeSelection.test.test_setup, atd.com.m_BelmemexAssetSectionId, atd.com.m_TestTypeId, powertype, atd.com.m_Mode) Then Return False
        Else
            If Not RawDataAdjustment.AdjustCurrentData(atd.RotEval.rawData, atd.RotEval.m_AdjustedRawData,
                                                       CSng(atd.RotEval.CurrentScaleFactorA),
                                                       CSng(atd.RotEval.CurrentScaleFactorB),
                                                       CSng(atd.RotEval.CurrentScaleFactorC),
                                                       atd.RotEval.CurrentTransformer,
                                                       atd.RotEval.Current_OffSet, powertype,
                                                       atd.com.m_Mode) Then Return False
        End If

        Return CalculateRotEval(isFormInitialized, powertype, force_speed_and_slip_assignment:=False)

    End Function
    Function CalculateRotEval(is_form_initialized As Boolean, Optional power_type As Int16 = 1, Optional force_speed_and_slip_assignment As Boolean = False) As Boolean
        ' returns true or false to determine if calcspec was successful
        ' NOTE: this is going to get the data converted to volts but is NOT going to adjust for phase currents
        ' so MAX_AMP in the Rotor eval spectrum will be invalid!  Must use the CT offset and Range vars to fix!!
        If MfcLibrary.CalcCurrentTimeDomain(CType(atd.RotEval.m_AdjustedRawData, Double()), atd.com.m_ResultsArray, atd.RotEval.SampNum, power_type, atd.com.m_Mode) = 0 Then Return False
        ' convert from floating to fixed array within MFC library
        If MfcLibrary.CalcCurrentSpectrumFFT(atd.RotEval.m_AdjustedRawData, atd.com.m_ResultsArray, atd.RotEval.SampNum, atd.RotEval.SampFreq, atd.RotEval.WindowsFunction, power_type, atd.com.m_Mode) Then
            ' These spectrum values are read from vType after the FFT call succeeds.
            atd.RotEval.Spec.MaxAmp1_Spectrum = atd.com.vType.MaxAmp1_108
            atd.RotEval.Spec.MaxAmp2_Spectrum = atd.com.vType.MaxAmp2_109
            atd.RotEval.Spec.MaxAmp3_Spectrum = atd.com.vType.MaxAmp3_110
            atd.RotEval.Spec.MaxAmpFreq1_Spectrum = atd.com.vType.MaxAmpFreq1_111
            atd.RotEval.Spec.CurrentTotRMS1_Spectrum = CSng(atd.com.vType.CurrentTotRMS1_32)

            atd.RotEval.Spec.CurrentTotRMS2_Spectrum = CSng(atd.com.vType.CurrentTotRMS2_36)
            atd.RotEval.Spec.CurrentTotRMS3_Spectrum = CSng(atd.com.vType.CurrentTotRMS3_40)
            atd.RotEval.PctFLA = EmaxCalculations.PctFlaForCurrent(atd)

            ' Speed estimation runs only when is_form_initialized is False. An FPFreq that is
            ' already positive is kept, except in manual mode, where it is always taken from the
            ' spectrum peak.
            If Not is_form_initialized Then
                ' calculate the speed once per form load
                If atd.RotEval.FPFreq <= 0 Then
                    ' set the frequency only if it is not set
                    atd.RotEval.FPFreq = atd.RotEval.Spec.MaxAmpFreq1_Spectrum
                End If
                ' set the velocity only when the form is initialized
                If atd.com.m_Mode = Mode.MANUAL Then atd.RotEval.FPFreq = atd.com.vType.MaxAmpFreq1_111

                atd.RotEval.Spec.SynchSpeed = EmaxCalculations.SyncSpeed(atd.RotEval.CarrierFreq, atd.com.m_NPPoles, atd.com.m_Mode)
                atd.RotEval.Spec.ModifiedSpeed = EmaxCalculations.ModifiedSpeed(atd.RotEval.Spec.SynchSpeed, atd.RotEval.CarrierFreq, atd.com.m_NPSpeed, atd.RotEval.PctFLA, atd.com.m_Mode)
                ' The forced path skips the mode checks and the recorded speed lookup.
                If force_speed_and_slip_assignment Then
                    If atd.RotEval.Speed = 0 Then
                        atd.RotEval.Speed = atd.RotEval.Spec.ModifiedSpeed
                    End If
                    ' FPFreq is derived back from the speed only while the speed is below
                    ' synchronous and was calculated. A negative result is clamped to 0 before
                    ' speed and slip are recomputed.
                    If atd.RotEval.Speed < atd.RotEval.Spec.SynchSpeed And atd.RotEval.Speed_lc_status = 0 Then
                        atd.RotEval.FPFreq = EmaxCalculations.SpeedFreq(atd.com.vType.MaxAmpFreq1_111, atd.RotEval.Spec.SynchSpeed, atd.RotEval.Speed, atd.com.m_NPPoles, atd.com.m_Mode)
                        If atd.RotEval.FPFreq < 0 Then
                            atd.RotEval.FPFreq = 0
                        End If
                        calcSpeedAndSlip()
                    End If
                Else
                    Select Case atd.com.m_Mode
                        Case Mode.AUTO
                            If atd.RotEval.Speed = 0 Then
                                atd.RotEval.Speed = atd.RotEval.Spec.ModifiedSpeed
                            End If

                        Case Mode.MANUAL
                            ' A recorded speed is used only when one exists. Otherwise the
                            ' estimate from synchronous speed and load is used.
                            If atd.RotEval.Speed = 0 And atd.com.isAutoTest = False Then
                                Dim rsCount As Integer = 0
                                Dim rs As New RecordedSpeed(atd)
                                Dim last_speed = rs.LastSpeedTaken(rsCount, -20)
                                If rsCount > 0 Then
                                    ' 4 is the same value calcSpeed writes when speed is not
                                    ' calculatable. A stored speed equal to it falls back to
                                    ' ModifiedSpeed.
                                    If last_speed <> 4F Then ' constant check, rs last speedtaken return value for strip chart alone
                                        atd.RotEval.Speed = last_speed
                                    Else
                                        atd.RotEval.Speed = atd.RotEval.Spec.ModifiedSpeed
                                    End If
                                Else
                                    atd.RotEval.Speed = atd.RotEval.Spec.ModifiedSpeed
                                End If
                            End If

                            If atd.RotEval.Speed < atd.RotEval.Spec.SynchSpeed And atd.RotEval.Speed_lc_status = 0 Then
                                atd.RotEval.FPFreq = EmaxCalculations.SpeedFreq(atd.com.vType.MaxAmpFreq1_111, atd.RotEval.Spec.SynchSpeed, atd.RotEval.Speed, atd.com.m_NPPoles, atd.com.m_Mode)
                                If atd.RotEval.FPFreq < 0 Then
                                    atd.RotEval.FPFreq = 0
                                End If
                                calcSpeedAndSlip()
                            End If
                    End Select
                End If
            End If
            ' Adjust Current data by Current Transformer Scale factor, current scale factor, etc...
            ' That is...let's get it into volts!
            If Not RawDataAdjustment.CurrentDataForCharting(atd.RotEval.m_AdjustedRawData, atd.RotEval.m_chartRawData, CLng(atd.RotEval.SampNum)) Then Return False

            Dim AtASPseries As Boolean = False
            Dim CurrentMaxPeak As Double
            Dim CurrentMinPeak As Double

            ' Without a UI, the P-series check is skipped and the toolbar peak search never runs.
            If Not (References.UI Is Nothing) Then
                AtASPseries = DataTechType.IsPSeries(atd.com, References.UI)
            End If

            ' Only MeanFigure and StandardDeviation are kept. The max and min peaks are discarded.
            EmaxCalculations.StandardDeviation(atd.RotEval.m_chartRawData, atd.RotEval.Spec.MeanFigure, atd.RotEval.Spec.StandardDeviation, CurrentMaxPeak, CurrentMinPeak)
            ' build X scale array for adjust Current Data for Charting

            If References.UI Is Nothing Then
                XPointDataBuilder.BuildEccenXPointData(atd.RotEval.m_xPointData, atd.RotEval.m_chartRawData, atd.RotEval.SampNum, atd.RotEval.SampFreq, Nothing,
                                 AtASPseries)
            Else
                XPointDataBuilder.BuildEccenXPointData(atd.RotEval.m_xPointData, atd.RotEval.m_chartRawData, atd.RotEval.SampNum, atd.RotEval.SampFreq, atd.GetUIRef,
                                 AtASPseries)
                'Automatic calculations on UI are stopped at times so manually calculations will not be performed
                Dim IsAutoTestCalcUISet = atd.GetUIRef.activeSelection.test.isToolbarAutoTest
                If IsAutoTestCalcUISet Then

                    ' The flag is cleared first, so the peak search and the speed recalculation
                    ' run once per toolbar request.
                    atd.GetUIRef.activeSelection.test.isToolbarAutoTest = False
                    ' Chart data holds three values per point. Only every third value, starting at
                    ' index 0, is paired with row 0 of m_xPointData for the peak search.
                    Dim xValueArrayCount As Double = (atd.RotEval.m_chartRawData.GetUpperBound(0) - 1) \ 3

                    Dim xValues() As Double = New Double(xValueArrayCount) {}

                    For cnt As Double = 0 To xValueArrayCount
                        xValues(cnt) = atd.RotEval.m_xPointData(0, cnt)
                    Next

                    Dim yValues() As Double = New Double(xValueArrayCount) {}
                    Dim i As Integer = 0
                    For cnt = 0 To atd.RotEval.m_chartRawData.GetUpperBound(0) - 1 Step 3
                        yValues(i) = atd.RotEval.m_chartRawData(cnt)
                        i += 1
                    Next


                    ' This searches 6 points either side of the current FPFreq and moves FPFreq
                    ' onto the local peak before speed and slip are recalculated.
                    atd.RotEval.FPFreq = GetPeakAtX(yValues, xValues, atd.RotEval.FPFreq, 6)
                    calcSpeedAndSlip()
                End If
            End If

            '!!On the first canvas screen, the charting reports current that is always non-adjusted by CT's
            '!!Adjust by CT before charting on first screen by calling 
            '!!Rawdataadujustment.phaseCurrentForCharting()  ONLY ON RotorEval charting on the main canvas screen
            Return True

        End If
        Return False

    End Function


    ''' <summary>
    ''' Returns the x of the largest y within tolerance_value points of the x nearest center_value.
    ''' Returns 0 when no center index is usable. Example: x 0, 0.5, 1.0, 1.5 with center 0.8 picks
    ''' index 2, because 0.8 is above the 0.75 midpoint.
    ''' </summary>
    Public Function GetPeakAtX(ByVal peak_series_array() As Double, ByVal x_series_array() As Double, ByVal center_value As Double, ByVal tolerance_value As Integer, Optional ByRef return_y_peak As Single = 0, Optional ByRef return_array_location_of_peak As Integer = 0, Optional ByVal adjust_firt_and_last_point_formula As Boolean = False) As Single
        'First Find The x_series index that matches center value
        Dim length As Long = peak_series_array.Length
        Dim count, index_center As Long
        index_center = length - 1
        For count = 0 To length - 1
            If center_value < x_series_array(count) Then

                If count > 0 Then

                    Dim mid_point As Double = (x_series_array(count) + x_series_array(count - 1)) / 2

                    ' A center exactly on the midpoint goes to the lower index.
                    If center_value > mid_point Then
                        index_center = count
                    Else
                        index_center = count - 1
                    End If
                Else
                    index_center = 0
                End If
                Exit For
            End If
        Next

        ' Find start and stop located at tolerance_value spacing around center
        Dim start_pt As Long = index_center - tolerance_value
        Dim stop_pt As Long = index_center + tolerance_value
        adjust_firt_and_last_point_formula = False
        If adjust_firt_and_last_point_formula = True Then
            start_pt = index_center - 2 * tolerance_value
            stop_pt = index_center - 0.25 * tolerance_value
        End If
        ' error check for out of range ...i.e index_center found is not found in the array
        If index_center < 0 Or index_center > length Then
            Return 0
        Else
            ' error check for start and stop values < 0 or > Length of array
            If start_pt < 0 Then start_pt = 0
            If stop_pt > length - 1 Then stop_pt = length - 1

            return_y_peak = peak_series_array(start_pt)
            Dim return_x_peak As Single = x_series_array(start_pt)
            return_array_location_of_peak = start_pt

            For count = start_pt + 1 To stop_pt
                If return_y_peak < peak_series_array(count) Then
                    return_y_peak = peak_series_array(count)
                    return_x_peak = x_series_array(count)
                    return_array_location_of_peak = count
                End If
            Next
            Return return_x_peak
        End If

    End Function


    Public Function CalcTimeDomain(Optional PowerType As Int16 = 1) As Boolean
        ' returns true or false on success 

        If Not References.UI.activeSelection.testHistory.tech_type_id = 9 Then
            If Not RawDataAdjustment.AdjustCurrentData(atd.RotEval.rawData, atd.RotEval.m_AdjustedRawData,
                                                       CSng(atd.RotEval.CurrentScaleFactorA),
                                                       CSng(atd.RotEval.CurrentScaleFactorB),
                                                       CSng(atd.RotEval.CurrentScaleFactorC),
                                                       atd.RotEval.CurrentTransformer,
                                                       atd.RotEval.Current_OffSet,
                                                       PowerType, atd.com.m_Mode) Then Return False
        Else
            ' Tech type 9 passes 2 in place of Current_OffSet and 1 as the power type, whatever
            ' PowerType is given.
            If Not RawDataAdjustment.EAMAdjustCurrentDataSCM(atd.RotEval.rawData.Clone, atd.RotEval.m_AdjustedRawData,
                                          CSng(atd.RotEval.CurrentScaleFactorA), CSng(atd.RotEval.CurrentScaleFactorB), CSng(atd.RotEval.CurrentScaleFactorC),
                                          atd.RotEval.CurrentTransformer, 2,
                                          References.UI.activeSelection.test.test_setup, atd.com.m_BelmemexAssetSectionId, atd.com.m_TestTypeId, 1, atd.com.m_Mode) Then Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' The order matters because calcSlipSpeed reads the Speed and Speed_lc_status that calcSpeed
    ''' has just written.
    ''' </summary>
    Public Function calcSpeedAndSlip() As Boolean
        calcSpeed()
        calcSlipSpeed()
    End Function
    ''' <summary>
    ''' Speed in rpm is the synchronous speed minus the sideband spacing per pole. Example:
    ''' SynchSpeed 1800, MaxAmpFreq1 60, FPFreq 58, 4 poles gives ES 30, DF 2, DR 0.5, EA 29.5 and
    ''' Speed 1770.
    ''' </summary>
    Public Function calcSpeed() As Boolean
        If isSpeedCalculatable() Then
            Dim ES As Single = atd.RotEval.Spec.SynchSpeed / 60
            Dim DF As Single = Math.Abs(atd.com.vType.MaxAmpFreq1_111 - atd.RotEval.FPFreq)
            Dim DR As Single = DF / atd.com.m_NPPoles
            Dim EA As Single = (ES) - (DR)
            Dim INSPEED As Single = (EA) * (60)
            atd.RotEval.Speed = INSPEED
            atd.RotEval.Speed_lc_status = 0
            Return True
        Else
            ' When speed cannot be calculated, Speed is set to 4 and Speed_lc_status to 1.
            ' calcSlipSpeed and CalculateRotEval check that status.
            atd.RotEval.Speed = 4
            atd.RotEval.Speed_lc_status = 1
            Return False
        End If

    End Function

    Public Function isSpeedCalculatable() As Boolean
        ' This guards the division by m_NPPoles in calcSpeed. A zero fundamental frequency also
        ' counts as not calculatable.
        Return atd.com.vType.MaxAmpFreq1_111 <> 0F And atd.com.m_NPPoles > 0F
    End Function
    ''' <summary>
    ''' Slip is a percentage of synchronous speed. Example: 1800 and 1770 give 1.667. It needs
    ''' Speed_lc_status 0 from calcSpeed, so calcSpeed must run first.
    ''' </summary>
    Public Function calcSlipSpeed() As Boolean
        If isSpeedCalculatable() And atd.RotEval.Speed_lc_status = 0 Then
            atd.RotEval.Slip = (atd.RotEval.Spec.SynchSpeed - atd.RotEval.Speed) / atd.RotEval.Spec.SynchSpeed * 100
            atd.RotEval.Slip_lc_status = 0
            Return True
        Else
            atd.RotEval.Slip = 4
            atd.RotEval.Slip_lc_status = 1
            Return False
        End If

    End Function

    ''' <summary>
    ''' F_RPM is slip as a fraction, not a percentage. Example: 1800 and 1770 with harmonic 1 at 60
    ''' Hz give (1 - 0.4 * 0.01667) * 300 = 298 Hz. A zero synchSpeed gives infinity or NaN in
    ''' Single rather than an exception.
    ''' </summary>
    Public Function CalcSwirlEffect(synchSpeed As Single, actualSpeed As Single, harmonicIndex As Integer, lineFrequency As Single) As Single
        Dim F_RPM As Single = (synchSpeed - actualSpeed) / synchSpeed
        Dim L As Single = 0.4
        Dim BF_FREQ As Single = (1 - L * harmonicIndex * F_RPM) * (5 * lineFrequency)
        Return BF_FREQ
    End Function

End Class
End Namespace
