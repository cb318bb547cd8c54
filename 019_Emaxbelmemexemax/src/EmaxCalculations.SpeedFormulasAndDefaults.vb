' Shared calculation helpers for motor test data. They turn measured RMS currents into a percent
' of nameplate full-load amps, estimate running speed from load, and derive pole-pass and speed
' frequencies. They also find the strongest spectrum bin near an expected frequency in interleaved
' three-phase data, and snapshot per-test-type scaling settings into default fields. The formula
' methods report each result through LogCalculation, tagged with a mode. SetDefaultValues and
' HACK_GetSampFreqFactor both branch on com.m_TestTypeId, so a test type added to one Select
' should be checked against the other.
#Region " Imports "

Imports System.Math
Imports Newtonsoft.Json
Imports Emax.belmemex.emax.EmaxCalculations.frmMainEmax
Imports InstructRpt
Imports System.IO
Imports Emax.belmemex.emax.ActiveTestData
Imports System.CodeDom
Imports Emax.belmemex.emax.EmaxCalculations.frmEccent
Imports ZenroLin
Imports Emax.belmemex.emax.EmaxCalculations.frmElect
Imports Emax.belmemex.emax.EmaxCalculations.frmFrText
Imports Emax.belmemex.emax.EmaxCalculations.frmGraphs
Imports Emax.belmemex.emax.EmaxCalculations.frmInrush
Imports Emax.belmemex.emax.EmaxCalculations.frmPartialDisch
Imports Emax.belmemex.emax.EmaxCalculations.frmPower
Imports Emax.belmemex.emax.EmaxCalculations.frmRotEval
Imports Emax.belmemex.emax.EmaxCalculations.frmRvr


#End Region

Partial Public Class EmaxCalculations
    Implements ICloneable

#Region "update settings from definitions.json file"

    ''' <summary>
    ''' Gives the measured current as a percent of nameplate full-load amps. Asset types 4 and 8 use
    ''' phase 1 alone, and every other type averages three phases. Example: phases 90, 100 and 110
    ''' with m_NPFLA 200 give 300 / 200 * 100 / 3 = 50.
    ''' </summary>
    Public Shared Shadows Function PctFlaForCurrent(active_test_data As ZenroLin.belmemex.emax.ActiveTestData) As Single
        Dim retVal As Single

        ' A zero nameplate value skips the division, so retVal keeps its Single default of 0, and
        ' that 0 is still logged and returned.
        If active_test_data.com.m_NPFLA <> 0 Then
            If (active_test_data.com.m_AssetTypeID = 4) Or (active_test_data.com.m_AssetTypeID = 8) Then
                retVal = active_test_data.com.vType.CurrentTotRMS1_32 / active_test_data.com.m_NPFLA * 100
            Else
                retVal = (active_test_data.com.vType.CurrentTotRMS1_32 + active_test_data.com.vType.CurrentTotRMS2_36 + active_test_data.com.vType.CurrentTotRMS3_40) / active_test_data.com.m_NPFLA * 100 / 3
            End If
        End If

        LogCalculation("CalcPctFlaForCurrent", retVal, active_test_data.com.m_Mode)

        Return retVal
    End Function


    ''' <summary>
    ''' Interpolates speed linearly against load. At 25 percent FLA it returns sync_speed, at 100
    ''' percent it returns np_speed, and outside that range it extrapolates, so loads under 25
    ''' percent give a speed above synchronous. Example: sync 1800, nameplate 1780 and 62.5 percent
    ''' give 1800 - 37.5 * 20 / 75 = 1790.
    ''' </summary>
    Public Shared Shadows Function ModifiedSpeed(ByVal sync_speed As Single, ByVal carrier_freq As Single, ByVal np_speed As Single, ByVal pct_fla As Single, Optional ByVal data_mode As Mode = Mode.Production) As Single
        Dim retVal As Single
        Try
            retVal = sync_speed - (pct_fla - 25.0F) * (sync_speed - np_speed) / 75.0F
            LogCalculation("CalcModifiedSpeed", retVal, data_mode)


        Catch exc As Exception
            ' The error is shown and logged with retVal as it stood (0 if the formula never
            ' completed), then rethrown so the caller still sees the failure.
            Debug.DisplayError(exc)                                 ' Centralized Error Handling
            ' The calculation is also logged when an exception is raised.
            LogCalculation("CalcModifiedSpeed", retVal, data_mode)
            Throw exc                                               ' mimic Raise method from VB 6
        End Try

        Return retVal
    End Function


    ''' <summary>
    ''' The term carrier_freq * 120 / (np_poles * 60) is synchronous speed in revolutions per
    ''' second. The demodulated frequency is subtracted and the remainder is scaled by the pole
    ''' count. Example: 60 Hz and 4 poles give 30, and with calc_demod_freq 29.5 the result is 0.5 *
    ''' 4 = 2.
    ''' </summary>
    Public Shared Shadows Function PolePassFreq(ByVal carrier_freq As Single, ByVal calc_demod_freq As Single, _
                                                ByVal np_poles As Single, _
                                                Optional ByVal data_mode As Mode = Mode.Production) As Single
        Dim retVal As Single
        Try
            ' Single arithmetic: zero poles gives Infinity or NaN rather than an exception, so the
            ' Catch below is not reached for that case.
            retVal = ((carrier_freq * 120 / (np_poles * 60)) - calc_demod_freq) * np_poles
            LogCalculation("CalcPolePassFreq", retVal, data_mode)

        Catch exc As Exception
            Debug.DisplayError(exc)                     ' Centralized Error Handling
            LogCalculation("CalcPolePassFreq", retVal, data_mode)
            Throw exc
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Subtracts slip in rpm times poles / 60 from the carrier. Example: 60 Hz, sync 1800, speed
    ''' 1780 and 4 poles give 60 - 20 * 4 / 60 = 58.667. There is no Try block, so errors propagate
    ''' without being displayed or logged here.
    ''' </summary>
    Public Shared Shadows Function SpeedFreq(ByVal carrier_freq As Single, ByVal synch_speed As Single, _
                                            ByVal speed_value As Single, ByVal np_poles As Single, _
                                             Optional ByVal data_mode As Mode = Mode.Production) As Single

        Dim retVal As Single

        retVal = carrier_freq - (synch_speed - speed_value) * np_poles / 60     ' Speed Freq - carrier freq - freq present w/o speed
        LogCalculation("CalcSpeedFreq", retVal, data_mode)

        Return retVal
    End Function

    ''' <summary>
    ''' Locates the bin nearest FPFreq and splits the interleaved raw spectrum into phases A, B and
    ''' C. It then scans 41 bins centred on that bin for the largest phase A amplitude and stores
    ''' all three phase amplitudes at that bin. It returns True on success, and False on any
    ''' exception without logging. A peak closer than 20 bins to either end of the arrays indexes
    ''' out of range and ends up as False.
    ''' </summary>
    Public Shared Shadows Function PFAmp(active_test_data As ZenroLin.belmemex.emax.ActiveTestData) As Boolean
        Dim retVal As Boolean

        Try
            Dim PeakIndex As Integer
            Dim ArrayElements As Integer
            Dim SpeedAmpYA(), SpeedAmpYB(), SpeedAmpYC() As Double
            Dim PartNoAmpYA As Double
            Dim Ptr As Integer

            'Search thru array 20 locations on each side of the peak.
            PeakIndex = ChartDataPoints.FindPoint(active_test_data.RotEval.m_xPointData, active_test_data.RotEval.FPFreq, active_test_data.com.m_Mode)

            ' The / gives a Double that is rounded when stored in the Integer. Example: 300 values
            ' give UBound 299, 299 / 3 = 99.67 rounds to 100, minus 1 is 99, so triplets 0 to 99
            ' are read and the last index used is 299.
            ArrayElements = (UBound(active_test_data.RotEval.m_chartRawData) / 3) - 1                               ' Spectrum Data Divided By 3
            ReDim SpeedAmpYA(ArrayElements), SpeedAmpYB(ArrayElements), SpeedAmpYC(ArrayElements)
            ' Dimension Variables EQ To Number Of Elements

            For i As Integer = 0 To ArrayElements
                ' Raw data is stored as consecutive A, B, C triplets, so element i of each phase
                ' array comes from index i * 3 plus the phase offset.
                SpeedAmpYA(i) = active_test_data.RotEval.m_chartRawData((i * 3))                                    ' All Phase Spectrum
                SpeedAmpYB(i) = active_test_data.RotEval.m_chartRawData((i * 3) + 1)
                SpeedAmpYC(i) = active_test_data.RotEval.m_chartRawData((i * 3) + 2)
            Next i

            ' The search starts at the low edge. Because the test below is a strict >, ties keep
            ' the lowest bin.
            PartNoAmpYA = SpeedAmpYA(PeakIndex - 20)            ' Set Initial Value To Find Highest Value
            Ptr = PeakIndex - 20
            For i As Integer = PeakIndex - 20 To PeakIndex + 20              ' -20 And +20 Based On Shift
                If SpeedAmpYA(i) > PartNoAmpYA Then                             ' Get Associated YCoord Then Frequency
                    PartNoAmpYA = SpeedAmpYA(i)
                    Ptr = i
                End If
            Next i

            ' B and C are taken at the bin where A peaked, not at their own maxima.
            active_test_data.RotEval.SpeedAmpA = CType(SpeedAmpYA(Ptr), Single)                         ' Set Partial Number Amps And Freq
            active_test_data.RotEval.SpeedAmpB = CType(SpeedAmpYB(Ptr), Single)
            active_test_data.RotEval.SpeedAmpC = CType(SpeedAmpYC(Ptr), Single)
            ' Converts the winning bin back to a frequency using a resolution of SampFreq /
            ' SampNum per bin. Example: bin 500 with SampFreq 5000 and SampNum 50000 gives 500 *
            ' 0.1 = 50. This overwrites FPFreq, so a repeat call searches around the refined
            ' frequency.
            active_test_data.RotEval.FPFreq = Ptr * (active_test_data.RotEval.SampFreq / active_test_data.RotEval.SampNum)
            retVal = True
            LogCalculation("CalcPFAmp", retVal, active_test_data.com.m_Mode)

        Catch exc As Exception
            Debug.DisplayError(exc)
            retVal = False
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Copies the active test's scale factors, transformer ratios, probe setting and, where
    ''' present, a cloned raw data array into the com.def fields. These keep the values as captured.
    ''' Test types not listed return False and leave every default untouched.
    ''' </summary>
    Public Shared Shadows Function SetDefaultValues(ByVal active_test_data As ZenroLin.belmemex.emax.ActiveTestData) As Boolean
        Select Case active_test_data.com.m_TestTypeId
            Case BelmemexTestTypes.EccentricityTesting                      '=11
                active_test_data.com.defCSFactorA = active_test_data.eccen.CurrentScaleFactorA
                active_test_data.com.defCSFactorB = active_test_data.eccen.CurrentScaleFactorB
                active_test_data.com.defCSFactorC = active_test_data.eccen.CurrentScaleFactorC
                active_test_data.com.defCurrentTransScale = active_test_data.eccen.CurrentTransformer
                active_test_data.com.defProbeSetting = active_test_data.eccen.ProbeSetting
                ' Clone gives defRawData its own array, so later changes to the live array's
                ' elements are not reflected in the defaults.
                active_test_data.com.defRawData = CType(active_test_data.eccen.rawData.Clone(), Array)
            Case BelmemexTestTypes.InrushTesting, BelmemexTestTypes.StaticVoltageTest, BelmemexTestTypes.StaticVoltageTest_Historical                         '=12, =22, =24
                active_test_data.com.defCSFactorA = active_test_data.inrush.CurrentScaleFactorA
                active_test_data.com.defCSFactorB = active_test_data.inrush.CurrentScaleFactorB
                active_test_data.com.defCSFactorC = active_test_data.inrush.CurrentScaleFactorC
                active_test_data.com.defCurrentTransScale = active_test_data.inrush.CurrentTransformer
                active_test_data.com.defChannel = active_test_data.inrush.Channel
                active_test_data.com.defProbeSetting = active_test_data.inrush.ProbeSetting
                ' The inrush raw defaults depend on the capture type. For any capture type other
                ' than the two shown, defRawData is not updated.
                If active_test_data.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.FileLoadRms Then
                    active_test_data.com.defRawData = CType(active_test_data.inrush.RMSData.Clone(), Array)
                ElseIf active_test_data.inrush.CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.FileLoadRaw Then
                    active_test_data.com.defRawData = CType(active_test_data.inrush.SixChannelRawData.Clone(), Array)
                    ' Each channel array is copied, so rescaling SixChannelRmsData in place leaves the
                    ' saved defaults as captured.
                    active_test_data.inrush.defSixChannelRmsData = active_test_data.inrush.SixChannelRmsData.Select(Function(channel) CType(channel.Clone, Array)).ToArray()
                    ' Sampling frequency and its factor are saved only for raw file loads,
                    ' together with the per-channel RMS copies.
                    active_test_data.inrush.defSampFreq = active_test_data.inrush.SampFreq
                    active_test_data.inrush.defSampFreqFactor = active_test_data.inrush.SampFreqFactor
                End If
            Case BelmemexTestTypes.PoweringTesting, BelmemexTestTypes.SurgeTesting     '=13, =21
                active_test_data.com.defVSFactorA = active_test_data.power.VoltageScaleFactorA
                active_test_data.com.defVSFactorB = active_test_data.power.VoltageScaleFactorB
                active_test_data.com.defVSFactorC = active_test_data.power.VoltageScaleFactorC
                active_test_data.com.defCSFactorA = active_test_data.power.CurrentScaleFactorA
                active_test_data.com.defCSFactorB = active_test_data.power.CurrentScaleFactorB
                active_test_data.com.defCSFactorC = active_test_data.power.CurrentScaleFactorC
                active_test_data.com.defCurrentTransScale = active_test_data.power.CurrentTransformer
                active_test_data.com.defPotentialTransScale = active_test_data.power.PotentialTransformer
                active_test_data.com.defPhaseConfiguration = active_test_data.power.PhaseConfiguration
                active_test_data.com.defPhaseRotationSeq = active_test_data.power.PhaseRotationSeq
                active_test_data.com.defPhaseAngle = active_test_data.power.PhaseAngle
                active_test_data.com.defMissingCurrents = active_test_data.power.MissingCurrents
                active_test_data.com.defProbeSetting = active_test_data.power.ProbeSetting
                active_test_data.com.defRawData = CType(active_test_data.power.RawData.Clone(), Array)

            Case BelmemexTestTypes.RotorEvaluationTesting, BelmemexTestTypes.RotorBarTesting    '=14, =20
                active_test_data.com.defCSFactorA = active_test_data.RotEval.CurrentScaleFactorA
                active_test_data.com.defCSFactorB = active_test_data.RotEval.CurrentScaleFactorB
                active_test_data.com.defCSFactorC = active_test_data.RotEval.CurrentScaleFactorC
                active_test_data.com.defCurrentTransScale = active_test_data.RotEval.CurrentTransformer
                active_test_data.com.defProbeSetting = active_test_data.RotEval.ProbeSetting
                active_test_data.com.defRawData = CType(active_test_data.RotEval.rawData.Clone(), Array)

            ' Demodulation keeps a single current scale factor and no raw data copy.
            Case BelmemexTestTypes.DemodulationTesting  '=15
                active_test_data.com.defCSFactorA = active_test_data.demod.CurrentScaleFactorA
                active_test_data.com.defCurrentTransScale = active_test_data.demod.CurrentTransformer
                active_test_data.com.defProbeSetting = active_test_data.demod.ProbeSetting

            ' Exciter reads the power section but keeps only the phase A voltage factor, the A and
            ' B current factors and the transformer and probe settings, with no raw data.
            Case BelmemexTestTypes.ExciterTesting   '=19
                active_test_data.com.defVSFactorA = active_test_data.power.VoltageScaleFactorA
                active_test_data.com.defCSFactorA = active_test_data.power.CurrentScaleFactorA
                active_test_data.com.defCSFactorB = active_test_data.power.CurrentScaleFactorB
                active_test_data.com.defCurrentTransScale = active_test_data.power.CurrentTransformer
                active_test_data.com.defPotentialTransScale = active_test_data.power.PotentialTransformer
                active_test_data.com.defProbeSetting = active_test_data.power.ProbeSetting

            Case Else
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Loads definitions from the assembly location and asks GetTestDef for the current test type.
    ''' The matching section's SampFreqFactor is passed as the target, while the local SampFreq is
    ''' dropped when the method ends. Test types not listed do nothing.
    ''' </summary>
    Public Shared Shadows Sub HACK_GetSampFreqFactor(active_test_data As ZenroLin.belmemex.emax.ActiveTestData)
        Dim def As EmaxDefinition = New EmaxDefinition(active_test_data.assemblyLocation)
        Dim SampFreq As Single
        Dim blnOK As Boolean

        Select Case active_test_data.com.m_TestTypeId

            Case BelmemexTestTypes.EccentricityTesting      ' =11
                blnOK = def.GetTestDef(active_test_data.com.m_TestTypeId, SampFreq, active_test_data.eccen.SampFreqFactor, "")
                ' Nothing follows the Select, so exiting on failure here has the same effect as
                ' falling through.
                If Not blnOK Then Exit Sub
            Case BelmemexTestTypes.InrushTesting, BelmemexTestTypes.StaticVoltageTest, BelmemexTestTypes.StaticVoltageTest_Historical '  =12, =22, =24
                blnOK = def.GetTestDef(active_test_data.com.m_TestTypeId, SampFreq, active_test_data.inrush.SampFreqFactor, "")
                If Not blnOK Then Exit Sub
            Case BelmemexTestTypes.PoweringTesting, BelmemexTestTypes.ExciterTesting, BelmemexTestTypes.SurgeTesting   '=13, =19, =21
                blnOK = def.GetTestDef(active_test_data.com.m_TestTypeId, SampFreq, active_test_data.power.SampFreqFactor, "")
                If Not blnOK Then Exit Sub
            Case BelmemexTestTypes.RotorEvaluationTesting, BelmemexTestTypes.RotorBarTesting '=14, =20
                blnOK = def.GetTestDef(active_test_data.com.m_TestTypeId, SampFreq, active_test_data.RotEval.SampFreqFactor, "")
                If Not blnOK Then Exit Sub
            Case BelmemexTestTypes.DemodulationTesting                                                      '=15
                blnOK = def.GetTestDef(active_test_data.com.m_TestTypeId, SampFreq, active_test_data.demod.SampFreqFactor, "")
                If Not blnOK Then Exit Sub
        End Select

    End Sub


#End Region

    ''' <summary>
    ''' Size limit in kilobytes, judged by its name. 500000 KB is roughly 488 MB.
    ''' </summary>
    Private _errorLogFileMaxSizeInKB As Integer = 500000
    ''' <summary>
    ''' Count of archived asset error logs to keep, judged by its name.
    ''' </summary>
    Private _maxAssetErrorLogArchive As Integer = 10
    '###############################################################################################
    Private _eamFileName As String = "EAMCaptureAsset_"
    '###############################################################################################


End Class
