' Loads a power test's captured waveforms into the shared ActiveTestData, scales them into
' adjusted samples and derives the power, efficiency, speed, torque and load results stored back
' on that same object. InitPowerData does the first load. CalcPower and RecalculateCalcPower redo
' the calibration, adjustment and results after settings change. Every path ends in
' Calc_PowerResults, which relies on RawData and m_AdjustedRawData already being filled. Results
' are written in place into ATD.com.vType and ATD.power, so each step reads the values left by the
' one before it.
Option Strict Off
Option Explicit On

Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports VB = Microsoft.VisualBasic

Namespace calculations
    ''' <summary>
    ''' Works on the ATD and References objects given to the constructor; the helpers it calls
    ''' receive ATD and may change it as well.
    ''' </summary>
    Public Class Power
        ''' <summary>The kinds of power test ATDRetriever loads: power (an AC capture, power type 1), current (a DC power test, capture design 2, PowerTest's DCCurrent).</summary>
        Public Enum Type As Short
            Power = 1
            Current = 2
        End Enum

        Dim _chartingRef As Object

        ''' <summary>
        ''' Holds the raw data, the adjusted data, the calibration factors and the result fields
        ''' that every method here reads and overwrites.
        ''' </summary>
        Public Property ATD() As ZenroLin.belmemex.emax.ActiveTestData

        ''' <summary>
        ''' Is kept for the object's lifetime and called one or more times in each result pass to
        ''' update the estimated speed inside ATD.
        ''' </summary>
        Dim _estimatedSpeedCalculator As New EstimatedSpeedCalculater

        ''' <summary>
        ''' Supplies the Pdo lookup, the UI reference for efficiency and the argument for
        ''' CalibrationValues.
        ''' </summary>
        Public Property References() As ReferenceObjects


        ''' <summary>
        ''' Keeps the two passed references, so any changes made here show up in the caller's
        ''' ActiveTestData.
        ''' </summary>
        Public Sub New(ByRef ref_objects As ReferenceObjects, ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData)
            References = ref_objects
            ATD = active_test_data
        End Sub

        Public Sub InitPowerData(ByVal power_type As Short)



            Try

                ' In Setup mode nothing is loaded or calculated, and ATD is left as it is.
                If ATD.com.m_Mode = Mode.Setup Then
                    Exit Sub
                Else
                    ' Event numbers and scalar data are read into ATD.power first, because the raw
                    ' data formatting and adjustment below use them.
                    ATD.power.GetEventNumData(ATD)
                    ATD.power.GetScalarData(ATD)
                    RawDataFormatter.FomatPowerRawData(ATD.com.m_TestDataDataSet, ATD.power.RawData, ATD.com.m_TestTypeId)
                    ' The defaults are filled only once, so they keep the loaded test's own values (its probe,
                    ' transformers, phase set-up and first formatted raw data), which a correction is compared
                    ' with and a reset returns to; later calls leave them as they are.
                    If ATD.com.defRawData Is Nothing Then
                        EmaxCalculations.SetDefaultValues(ATD)
                        ATD.com.defRawData = CType(ATD.power.RawData.Clone(), Array)
                    End If

                    Dim scmTestSetup As DataSet

                    Dim bSuccess As Boolean
                    ' Tech type 9 goes through the SCM adjustment, which also needs a test setup
                    ' DataSet; every other type uses the plain adjustment.
                    If ATD.power.BelmemexTechTypeId = 9 Then
                        scmTestSetup = ATD.GetUIRef.activeSelection.Test.test_setup
                        ' The setup comes from the UI's active selection if it has one; otherwise
                        ' it is looked up by asset UUID, GMT test time, asset section and test
                        ' type.
                        If scmTestSetup Is Nothing Then
                            scmTestSetup = References.Pdo.getBelmeMexTestEventChannelTestSetupDataValue(ATD.com.m_AssetUUID, "", ATD.com.m_GMTTestDateTime, ATD.com.m_BelmemexAssetSectionId, ATD.com.m_TestTypeId)
                        End If
                        bSuccess = RawDataAdjustment.EAMAdjustPowerDataSCM(ATD.power.RawData,
                                    ATD.power.m_AdjustedRawData, ATD.power.VoltageScaleFactorA, ATD.power.VoltageScaleFactorB, ATD.power.VoltageScaleFactorC,
                                    ATD.power.CurrentScaleFactorA, ATD.power.CurrentScaleFactorB, ATD.power.CurrentScaleFactorC, ATD.power.CurrentTransformer, ATD.power.PotentialTransformer,
                                    ATD.power.Current_OffSet, ATD.power.Voltage_OffSet, scmTestSetup, ATD.com.m_BelmemexAssetSectionId, ATD.com.m_TestTypeId, power_type, ATD.com.m_Mode, ATD)
                        ' If an adjustment fails, InitPowerData returns silently and the results
                        ' keep their earlier values.
                        If Not bSuccess Then
                            Exit Sub
                        End If
                    Else
                        bSuccess = RawDataAdjustment.AdjustPowerData(ATD.power.RawData,
                                ATD.power.m_AdjustedRawData, ATD.power.VoltageScaleFactorA, ATD.power.VoltageScaleFactorB, ATD.power.VoltageScaleFactorC,
                                ATD.power.CurrentScaleFactorA, ATD.power.CurrentScaleFactorB, ATD.power.CurrentScaleFactorC, ATD.power.CurrentTransformer, ATD.power.PotentialTransformer,
                                ATD.power.Current_OffSet, ATD.power.Voltage_OffSet, power_type, ATD.com.m_Mode)
                        If Not bSuccess Then
                            Exit Sub
                        End If
                    End If


                    ' Results are calculated only after m_AdjustedRawData has been filled by one
                    ' of the adjustments above.
                    If Not Calc_PowerResults(power_type) Then
                        Exit Sub
                    End If
                End If


            Catch ex As Exception
                Debug.DisplayError(ex, "Empty Exception Handler")
            End Try
        End Sub


        ''' <summary>
        ''' Reloads the calibration into ATD, taking probe_changed into account, then adjusts the
        ''' raw data and recomputes the results; it returns False at the first step that fails.
        ''' Channels are not inverted or swapped here.
        ''' </summary>
        Public Function CalcPower(ByVal probe_changed As Boolean, Optional ByVal power_type As Short = 1) As Boolean

            Dim cal_obj = New calibration.CalibrationValues(References)

            If Not cal_obj.LoadPowerCalValuesIntoATD(probe_changed, ATD.power, ATD.com) Then
                Return False
            End If

            If Not RawDataAdjustment.AdjustPowerData(ATD.power.RawData, ATD.power.m_AdjustedRawData,
                      ATD.power.VoltageScaleFactorA, ATD.power.VoltageScaleFactorB, ATD.power.VoltageScaleFactorC,
                      ATD.power.CurrentScaleFactorA, ATD.power.CurrentScaleFactorB, ATD.power.CurrentScaleFactorC,
                      ATD.power.CurrentTransformer, ATD.power.PotentialTransformer, ATD.power.Current_OffSet, ATD.power.Voltage_OffSet,
                       power_type, ATD.com.m_Mode) Then
                Return False
            End If


            If Not Calc_PowerResults(power_type) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Recalculates the power results after a correction (DisplayUpdater.UpdatePower): the probe's
        ''' calibration when use_default_probe (the probe differs from the captured one), the swapped and
        ''' inverted channels, the adjustment and the results. False when a step fails.
        ''' </summary>
        Public Function RecalculateCalcPower(ByVal use_default_probe As Boolean, Optional ByVal power_type As Short = 1) As Boolean
            Dim cal_obj = New calibration.CalibrationValues(References)
            If use_default_probe AndAlso Not cal_obj.LoadChangedPowerCalValuesIntoAtd(ATD.power, ATD.com) Then Return False
            ' The inversion runs before the swap, and both change RawData in place before it is
            ' scaled.
            SignalModification.InvertSelectedSignals(CType(ATD.com.m_TestTypeId, Integer), ATD.power.RawData, ATD.com.PhaseInvertSignalIndex, ATD.com.m_Mode)
            SignalModification.Swap2Signals(CType(ATD.com.m_TestTypeId, Integer), CType(ATD.com.PhaseSwapSignalIndex, Int32), ATD.power.RawData, ATD.com.m_Mode)
            If Not RawDataAdjustment.AdjustPowerData(ATD.power.RawData, ATD.power.m_AdjustedRawData,
                      ATD.power.VoltageScaleFactorA, ATD.power.VoltageScaleFactorB, ATD.power.VoltageScaleFactorC,
                      ATD.power.CurrentScaleFactorA, ATD.power.CurrentScaleFactorB, ATD.power.CurrentScaleFactorC,
                      ATD.power.CurrentTransformer, ATD.power.PotentialTransformer, ATD.power.Current_OffSet, ATD.power.Voltage_OffSet,
                      power_type, ATD.com.m_Mode) Then Return False
            Return Calc_PowerResults(power_type)
        End Function

        ''' <summary>
        ''' Fills the power FFT's x-axis points and always returns True.
        ''' </summary>
        Public Function Calc_pw_FFT() As Boolean

            ' The point count is a quarter of the samples minus one; for example, SampNum 1024
            ' gives 255 points.
            XPointDataBuilder.PowerFFT(ATD.power.Pw_FFT.m_xPointData, ATD.power.SampNum / 4 - 1, ATD.power.SampNum, ATD.power.SampFreq)
            Return True
        End Function

        Public Function Calc_vc_FFT() As Boolean

            XPointDataBuilder.VoltageCurrentFFT(ATD.power.vc_FFT.m_xPointData, ATD.power.SampNum / 4 - 1, ATD.power.SampNum, ATD.power.SampFreq)
            Return True
        End Function


        ''' <summary>
        ''' Gives True only when every step finishes. A failure in MfcLibrary.CalcPower, or any
        ''' exception, gives False after the exception goes to Debug.DisplayError.
        ''' </summary>
        Public Function Calc_PowerResults(Optional ByVal power_type As Short = 1, Optional ByVal cost_analysis_obj As Object = Nothing) As Boolean
            Try
                ' Fills ATD.com.m_ResultsArray and the vType fields from the adjusted samples;
                ' every later line reads those fields.
                If Not MfcLibrary.CalcPower(ATD.power.m_AdjustedRawData, ATD.com.m_ResultsArray, 14, ATD.power.PhaseRotationSeq, ATD.power.PhaseConfiguration,
                       ATD.power.MissingCurrents, ATD.power.PhaseAngle, ATD.power.SampNum, ATD.power.SampFreq, 0, ATD.power.BelmemexTechTypeId, power_type, ATD.com.m_Mode) Then
                    Exit Try
                End If

                ' Asset type 1 gets full-load amps, speed from full-load amps and an efficiency
                ' estimate; other types get the vType-only efficiency overload. When
                ' cost_analysis_obj is given, EAMEfficiency is used.
                If CStr(ATD.com.m_AssetTypeID) = CStr(1) Then

                    CalcPercentFullLoadAmp()
                    _estimatedSpeedCalculator.FullLoadAmpSpeed(ATD)
                    If cost_analysis_obj IsNot Nothing Then
                        ATD.com.vType.ApproxEfficiency_77 = EmaxCalculations.EAMEfficiency(ATD, cost_analysis_obj, ATD.com.m_Mode) * 100
                    Else
                        ATD.com.vType.ApproxEfficiency_77 = EmaxCalculations.Efficiency(ATD, References.UI, ATD.com.m_Mode) * 100
                    End If
                Else
                    ATD.com.vType.ApproxEfficiency_77 = EmaxCalculations.Efficiency(ATD.com.vType, ATD.com.m_Mode) * 100
                End If

                ' Example: efficiency 90 and KW_PhaseTotal 74.556 give 0.9 × 74.556 / 0.74556 = 90
                ' HP.
                ATD.com.vType.OutputHP_78 = ATD.com.vType.ApproxEfficiency_77 / 100 * ATD.com.vType.KW_PhaseTotal_69 / 0.74556

                ATD.com.vType.OutputKW_79 = ATD.com.vType.ApproxEfficiency_77 / 100 * ATD.com.vType.KW_PhaseTotal_69

                ' Fundamental and total RMS averages are divided by vType.NPFLA and given as
                ' percentages; for example, 45 A on a 50 A rating gives 90.
                ATD.com.vType.CurrentFundRMSImbalFLA_45 = ATD.com.vType.CurrentFundRMSavg_43 / ATD.com.vType.NPFLA * 100
                ATD.com.vType.CurrentTotRMSImbalFLA_46 = ATD.com.vType.CurrentTotRMSavg_44 / ATD.com.vType.NPFLA * 100

                ' Turns CurrentZero_56 into a ratio of the total RMS average, and uses 0 when that
                ' average is zero.
                If ATD.com.vType.CurrentTotRMSavg_44 <> 0 Then
                    ATD.com.vType.CurrentZero_56 = ATD.com.vType.CurrentZero_56 / ATD.com.vType.CurrentTotRMSavg_44
                Else
                    ATD.com.vType.CurrentZero_56 = 0
                End If


                ' These two factors are multiplied by 100 in place, so they are percentages only
                ' from here on.
                ATD.com.vType.VoltUnbalDeratFact_15 = ATD.com.vType.VoltUnbalDeratFact_15 * 100
                ATD.com.vType.HarmonicDeratingFactor_16 = ATD.com.vType.HarmonicDeratingFactor_16 * 100

                CalcPercentFullLoadHP()
                CalcPercentFullLoadAmp()

                ' For asset type 1, slip speed, efficiency and output are recalculated twice. Each
                ' pass reads the output HP and percent load written by the pass before it.
                If CStr(ATD.com.m_AssetTypeID) = CStr(1) Then
                    _estimatedSpeedCalculator.SlipSpeed(ATD)
                    If cost_analysis_obj IsNot Nothing Then
                        ATD.com.vType.ApproxEfficiency_77 = EmaxCalculations.EAMEfficiency(ATD, cost_analysis_obj, ATD.com.m_Mode) * 100
                    Else
                        ATD.com.vType.ApproxEfficiency_77 = EmaxCalculations.Efficiency(ATD, References.UI, ATD.com.m_Mode) * 100
                    End If
                    ATD.com.vType.OutputHP_78 = ATD.com.vType.ApproxEfficiency_77 / 100 * ATD.com.vType.KW_PhaseTotal_69 / 0.74556
                    ' Output kW here is 0.746 × HP instead of efficiency × input kW; for example,
                    ' 90 HP gives 67.14 kW, where the earlier formula gave 67.10.
                    ATD.com.vType.OutputKW_79 = 0.746 * ATD.com.vType.OutputHP_78
                    CalcPercentFullLoadHP()
                    _estimatedSpeedCalculator.SlipSpeed(ATD)
                    If cost_analysis_obj IsNot Nothing Then
                        ATD.com.vType.ApproxEfficiency_77 = EmaxCalculations.EAMEfficiency(ATD, cost_analysis_obj, ATD.com.m_Mode) * 100
                    Else
                        ATD.com.vType.ApproxEfficiency_77 = EmaxCalculations.Efficiency(ATD, References.UI, ATD.com.m_Mode) * 100
                    End If
                    ATD.com.vType.OutputHP_78 = ATD.com.vType.ApproxEfficiency_77 / 100 * ATD.com.vType.KW_PhaseTotal_69 / 0.74556
                    ATD.com.vType.OutputKW_79 = 0.746 * ATD.com.vType.OutputHP_78
                Else
                    ' Assets other than type 1 get their speed from the general Speed estimate.
                    _estimatedSpeedCalculator.Speed(ATD)
                End If

                ' Torque comes after the final output HP and speed, because it reads both.
                CalcEstTorque()


                ' Differential current and per-channel averages are calculated only for asset
                ' types 2, 4 and 8.
                If ATD.com.m_AssetTypeID = 4 Or ATD.com.m_AssetTypeID = 8 Or ATD.com.m_AssetTypeID = 2 Then
                    calcDifferentialCurrent()
                    CalcChannelAverages()
                End If

                Return True

            Catch ex As Exception
                Debug.DisplayError(ex, "Empty Exception Handler")
            End Try
            Return False
        End Function


        ''' <summary>
        ''' Without a positive output HP and a positive nameplate HP it stores 0 and returns the
        ''' default False.
        ''' </summary>
        Private Function CalcPercentFullLoadHP() As Boolean
            Try
                Dim HP As Single = ATD.com.vType.OutputHP_78
                If HP > 0 And ATD.com.m_NPHP > 0 Then
                    ' Example: 45 HP output on a 50 HP nameplate gives 90.
                    ATD.power.PercentFullLoadHP = HP / ATD.com.m_NPHP * 100
                    Return True
                Else
                    ATD.power.PercentFullLoadHP = 0
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Empty Exception Handler")
            End Try
        End Function

        ''' <summary>
        ''' The percentage is based on ATD.com.m_NPFLA, not on vType.NPFLA used in
        ''' Calc_PowerResults; it is 0 unless both values are positive.
        ''' </summary>
        Private Function CalcPercentFullLoadAmp() As Single
            Try
                Dim Amp As Single = ATD.com.vType.CurrentFundRMSavg_43
                If Amp > 0 And ATD.com.m_NPFLA > 0 Then
                    ATD.power.PercentFullLoadAmp = Amp / ATD.com.m_NPFLA * 100
                Else
                    ATD.power.PercentFullLoadAmp = 0
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Empty Exception Handler")
            End Try

        End Function

        Private Function CalcEstTorque() As Boolean
            Dim EstTorque As String
            Try
                Dim speed As Single = ATD.power.EstimatedSpeed
                Dim hp As Single = ATD.com.vType.OutputHP_78
                ' Torque is HP × 5252 / speed; for example, 100 HP at 1750 gives about 300.1. If
                ' either value is not positive, the torque is set to 0.
                If hp > 0 And speed > 0 Then
                    EstTorque = hp * 5252 / speed
                Else
                    ATD.com.vType.EstimatedTorqueOutput_107 = 0
                    Exit Try
                End If

                ' EstTorque is a String, so with Option Strict Off the number is converted to text
                ' and back when it is stored.
                ATD.com.vType.EstimatedTorqueOutput_107 = EstTorque
                Return True
            Catch ex As Exception
                Debug.DisplayError(ex, "Empty Exception Handler")
            End Try
        End Function

        Private Sub calcDifferentialCurrent()
            Try
                Dim DifferentialCurrent As Single
                ' Shows how far channel 2's total RMS falls below channel 1's, as a percentage of
                ' channel 1; for example, 10 A and 9.5 A give 5. A zero on channel 1 gives 0.
                If ATD.com.vType.CurrentTotRMS1_32 <> 0 Then
                    DifferentialCurrent = (ATD.com.vType.CurrentTotRMS1_32 - ATD.com.vType.CurrentTotRMS2_36) / ATD.com.vType.CurrentTotRMS1_32 * 100
                Else
                    DifferentialCurrent = 0
                End If
                ATD.power.DifferentialCurrent = DifferentialCurrent
            Catch ex As Exception
                Debug.DisplayError(ex, "Empty Exception Handler")
            End Try
        End Sub

        Private Sub CalcChannelAverages()
            Try

                Dim count1(5) As Single
                Dim average(5) As Single
                Dim temp As String
                ' The adjusted samples are treated as interleaved in groups of six channels, so
                ' sample i goes to channel i Mod 6; twelve samples give two per channel.
                For i As Integer = 0 To ATD.power.m_AdjustedRawData.Length - 1
                    count1(i Mod 6) += ATD.power.m_AdjustedRawData(i)
                    average(i Mod 6) += 1
                Next
                ' A channel with no samples divides 0 by 0 as Single, which gives NaN instead of
                ' an exception.
                For i As Integer = 0 To count1.Length - 1
                    ATD.power.ChannelAverages(i) = count1(i) / average(i)
                Next

                temp = "breakpoint"
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

    End Class
End Namespace
