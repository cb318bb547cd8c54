' Wraps the numeric routines in modCalc for power, current spectrum FFT, time-domain current, FFT,
' RMS and DC removal. Each wrapper passes the first element of its arrays ByRef, so the routine
' gets a reference to the start of the buffer. Any exception, including one from indexing an empty
' array, is caught and turned into False or 0. Three wrappers also record their result with
' EmaxCalculations.LogCalculation, tagged with DataMode.
Imports ZenroLin
Public Class MfcLibrary

    ''' <summary>
    ''' Runs the native power calculation for one chart. Returns False when any step throws,
    ''' including when either array is empty. belmemexTechTypeId is ByRef, so the caller's own
    ''' variable is changed here and set back after the call.
    ''' </summary>
    Public Shared Function CalcPower(ByRef AdjustedRawData As Double(), ByRef ResultArray As Double(), ByRef ChartType As Integer, ByRef PhaseSeq As Int16, ByRef PhaseConfig As Int16,
     ByRef missingCurrent As Integer, ByRef phaseAngle As Integer, ByRef NumSamples As Integer, ByRef SampFreq As Single, ByRef Windowfn As Short,
     ByRef belmemexTechTypeId As Short,
     Optional ByRef PowerType As Short = PowerCalcType.Rms,
     Optional ByVal DataMode As ZenroLin.belmemex.emax.Mode = ZenroLin.belmemex.emax.Mode.DEM) As Boolean

        ' Records whether the hybrid id was swapped, so that both the normal path and the
        ' exception path put it back.
        Dim restoreHybTypeId As Boolean = False
        Try
            ' The routine receives the AC id for hybrid rotors, and every other id passes through
            ' unchanged.
            If belmemexTechTypeId = belmemex.emax.TechTypes.Rotor_Hybrid Then
                belmemexTechTypeId = belmemex.emax.TechTypes.Rotor_AC
                restoreHybTypeId = True
            End If

            ' PhaseConfig 1 with phaseAngle 1 maps to 120 degrees, and PhaseConfig 1 with any
            ' other angle maps to 180 degrees. Any other PhaseConfig means three-phase. phaseAngle
            ' is used only here and is not passed on.
            Dim phaseConfigArgument As Short = PhaseConfigType.ThreePhase
            If (PhaseConfig = 1) Then
                If (phaseAngle = 1) Then
                    phaseConfigArgument = PhaseConfigType.SinglePhase120Degrees
                Else
                    phaseConfigArgument = PhaseConfigType.SinglePhase180Degrees
                End If
            End If

            ' Dumps every argument before the call. DataMode appears only in this dump and is not
            ' passed to the routine.
            Dim debugMsg As String = ""
            debugMsg &= "========== Emax.ClsCalc.CalcPower ==========" & Environment.NewLine
            debugMsg &= "    ChartType: " & ChartType & Environment.NewLine
            debugMsg &= "    PhaseSeq: " & PhaseSeq & Environment.NewLine
            debugMsg &= "    phaseConfigArgument: " & phaseConfigArgument & Environment.NewLine
            debugMsg &= "    missingCurrent: " & missingCurrent & Environment.NewLine
            debugMsg &= "    NumSamples: " & NumSamples & Environment.NewLine
            debugMsg &= "    SampFreq: " & SampFreq & Environment.NewLine
            debugMsg &= "    Windowfn: " & Windowfn & Environment.NewLine
            debugMsg &= "    PowerType: " & PowerType & Environment.NewLine
            debugMsg &= "    DataMode: " & DataMode & Environment.NewLine
            debugMsg &= "    BelmemexTechTypeId: " & belmemexTechTypeId & Environment.NewLine

            debugMsg &= "==================================================" & Environment.NewLine
            Debug.WriteLine(debugMsg)

            ' Logs the first element of each array. An empty array is reported here, and the same
            ' index at the call below throws again, so the outer handler returns False.
            Try
                Debug.Info(String.Format("AdjustedRawData(0): {0}", AdjustedRawData(0)))
                Debug.Info(String.Format("ResultArray(0): {0}", ResultArray(0)))
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

            ' The function's result is whatever CalcPowerItems returns.
            CalcPower = modCalc.CalcPowerItems(AdjustedRawData(0), ResultArray(0), ChartType, PhaseSeq, phaseConfigArgument, missingCurrent,
                NumSamples, SampFreq, Windowfn, PowerType, belmemexTechTypeId)

            If restoreHybTypeId Then
                belmemexTechTypeId = belmemex.emax.TechTypes.Rotor_Hybrid
            End If

        Catch ex As Exception
            If restoreHybTypeId Then
                belmemexTechTypeId = belmemex.emax.TechTypes.Rotor_Hybrid
            End If
            Debug.Warning("in the exception handler for calcPower")
            Debug.DisplayError(ex, "")
            Debug.Warning("==========================================")
            CalcPower = False
        End Try
    End Function

    ''' <summary>
    ''' Windowfn is passed before SampFreq, the reverse of this method's parameter order. The result
    ''' is logged whether the call succeeded or failed.
    ''' </summary>
    Public Shared Function CalcCurrentSpectrumFFT(ByRef SpectrumData As Double(), ByRef ResultArray As Double(),
                                           ByRef NumSamples As Integer, ByRef SampFreq As Single, ByRef Windowfn As Short,
                                           Optional ByRef PowerType As Short = PowerCalcType.Rms,
                                           Optional ByVal DataMode As ZenroLin.belmemex.emax.Mode = ZenroLin.belmemex.emax.Mode.DEM) As Boolean
        Dim returnSuccess As Boolean
        Try
            ' An empty array throws while reading element 0, so the result becomes False.
            returnSuccess = modCalc.CalcCurrentFFT(SpectrumData(0), ResultArray(0), NumSamples, Windowfn, SampFreq, PowerType)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            returnSuccess = False
        End Try
        EmaxCalculations.LogCalculation("CalcCurrentSpectrumFFT", returnSuccess, DataMode)
        Return returnSuccess
    End Function

    ''' <summary>
    ''' Returns the routine's Double result, or 0 after an exception. That value is also what gets
    ''' logged.
    ''' </summary>
    Public Shared Function CalcCurrentTimeDomain(ByRef AdjustedRawData As Double(), ByRef ResultArray As Double(),
                                           ByRef NumSamples As Integer,
                                           Optional ByRef PowerType As Short = PowerCalcType.Rms,
                                           Optional ByVal DataMode As ZenroLin.belmemex.emax.Mode = ZenroLin.belmemex.emax.Mode.DEM) As Double
        Dim ReturnSuccess As Double
        Try
            ReturnSuccess = modCalc.CalcCurrentTD(AdjustedRawData(0), ResultArray(0), NumSamples, PowerType)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ReturnSuccess = 0
        End Try
        EmaxCalculations.LogCalculation("CalcCurrentTimeDomain", ReturnSuccess, DataMode)
        Return ReturnSuccess
    End Function

    ''' <summary>
    ''' Windowfn is accepted but not forwarded, and the routine gets a fixed third argument instead.
    ''' </summary>
    Public Shared Function CalcFFT(ByRef SpectrumData As Double(), ByRef NumSamples As Integer, ByRef Windowfn As Short, Optional ByVal DataMode As ZenroLin.belmemex.emax.Mode = ZenroLin.belmemex.emax.Mode.DEM) As Double
        Dim ReturnSuccess As Double
        Try
            ReturnSuccess = modCalc.CalculateFFT(SpectrumData(0), NumSamples, 0)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ReturnSuccess = 0
        End Try
        EmaxCalculations.LogCalculation("CalcFFT", ReturnSuccess, DataMode)
        Return ReturnSuccess
    End Function

    ''' <summary>
    ''' No logging is done here. An exception gives 0, the same value a real result of 0 would give,
    ''' so the return alone cannot show a failure.
    ''' </summary>
    Public Shared Function CalcRMS(ByRef RMSData As Double(), ByRef NumSamples As Integer) As Double
        Try
            CalcRMS = modCalc.CalculateRMS(RMSData(0), NumSamples)
        Catch ex As Exception
            CalcRMS = 0
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as CalcRMS: the array's first element goes to RemoveDC, and an exception gives
    ''' 0 with no logging.
    ''' </summary>
    Public Shared Function CalcRemoveDC(ByRef RMSData As Double(), ByRef NumSamples As Integer) As Double
        Try
            CalcRemoveDC = modCalc.RemoveDC(RMSData(0), NumSamples)
        Catch ex As Exception
            CalcRemoveDC = 0
        End Try
    End Function


End Class
