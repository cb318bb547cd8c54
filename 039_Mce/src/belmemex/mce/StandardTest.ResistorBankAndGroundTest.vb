' Runs the low-voltage part of the standard test and then starts the high-voltage
' resistance-to-ground stage. ResistorBank walks grid rows 4 to 13 in a fixed order: capacitance
' to ground, three lead-to-lead resistances, resistive imbalance from those three, four lead
' checks, and finally CalcResistance. Each capture and lead-check call treats a status of 1 as
' success; any other status is reported through TestStartError and ends the sequence with False,
' and a user stop is checked between steps. CalcResistance picks the charge time and runs either
' PITest or DoRTGTest. DoRTGTest powers up the HV module and starts RTGTimer, and each tick of
' that timer takes a reading in ReadResistanceToGround until a finishing routine runs.
Namespace belmemex.mce
Partial Public Class StandardTest
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Returns True once every low-voltage step has passed and the high-voltage stage has been
    ''' started. False means the sequence stopped early on a port error, a lead failure or a user
    ''' stop, and no later row was run.
    ''' </summary>
    Private Function ResistorBank() As Boolean
        Dim retVal As Boolean
        Dim capStatus As Integer
        Dim MOver As Integer
        Dim tempString As String = ""

        AddToTestText(Global.belmemex.util.MultiLang.Translate("Ambient Temperature = ") & getPreferredTemperatureValue())
        AddToTestText("")

        ' The port is closed here because this path returns before CalcResistance, which is where
        ' the port is otherwise closed.
        If TestAllLeads(4) = False Then
            capStatus = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
            Return False
        End If
        HighLightRow(4)

        Dim CMValue As Single
        Dim LeadShorted As Boolean

        AddToTestText("")
        AddToTestText(Global.belmemex.util.MultiLang.Translate("Capacitance Lead 1 to Ground"))

        If _MCERun.MagneticDischargeOn Then
            retVal = MagneticDischarge(capStatus, 10)
        End If

        ' Measures capacitance from lead 1 to ground into _capToGroundVal. tempString comes back
        ' holding either the reading text or the message that is passed to TestStartError.
        capStatus = _MCERun.CaptureCapToGND(_calibrationValue, 1, _capToGroundVal, MOver, AssemblyLocation, tempString, UI.ActiveSelection.isPractice)
        If capStatus <> 1 Then
            TestStartError(tempString, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)

        AddToTestText(tempString)

        ' The fifth argument is the grid row, so it has to match the HighLightRow call above it.
        ' The same pairing holds for every later CheckValue call.
        CheckValue(_capDataStatus,
                   _belmemexMlocOverID_Cap,
                   _belmemexMlocTypeID_Cap,
                   _capToGroundVal, 4, True, 0, False, "", 0, -1)

        If UserRequestedStopTest() Then Return False

        HighLightRow(5)
        If _pauseIsOn Then pause(500)

        ' Magnetic discharge runs twice before the resistance readings, but only once before the
        ' capacitance reading.
        If _MCERun.MagneticDischargeOn Then
            retVal = MagneticDischarge(capStatus, 10)
            retVal = MagneticDischarge(capStatus, 10)
        End If

        AddToTestText("")
        AddToTestText(Global.belmemex.util.MultiLang.Translate("Resistance Test Lead 1 to 2"))

        ' The third argument selects the lead pair (12, 23, 13). The results are stored in
        ' _resisVals at index 0, 2 and 1 respectively, so lead 3 to 1 ends up in slot 1 and lead 2
        ' to 3 in slot 2. CalculateResImbal then reads the slots in 0, 1, 2 order.
        capStatus = _MCERun.CaptureResPhToPh(_calibrationValue,
                                             0,
                                             12,
                                             _scaleFactor,
                                             _initialScale,
                                             _actualScale,
                                             _resisVals(0),
                                             MOver,
                                             AssemblyLocation,
                                             tempString,
                                             UI.ActiveSelection.isPractice)
        If capStatus <> 1 Then
            TestStartError(tempString, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)

        DisplayOffsetCheck()

        CheckValue(_resValsDataStatus(0),
                   _belmemexMlocOverID_ResPHtoPH(0),
                   _belmemexMlocTypeID_ResPHtoPH(0),
                   _resisVals(0), 5, True, 0, False, "", 0, -1)
        ' The capture text is echoed only when CheckValue has left a nonzero status for this
        ' reading.
        If _resValsDataStatus(0) <> 0 Then
            AddToTestText(tempString)
        End If
        If UserRequestedStopTest() Then Return False

        HighLightRow(6)

        AddToTestText("")
        AddToTestText(Global.belmemex.util.MultiLang.Translate("Resistance Test Lead 2 to 3"))

        capStatus = _MCERun.CaptureResPhToPh(_calibrationValue,
                                             0,
                                             23,
                                             _scaleFactor,
                                             _initialScale,
                                             _actualScale,
                                             _resisVals(2),
                                             MOver,
                                             AssemblyLocation,
                                             tempString,
                                             UI.ActiveSelection.isPractice)
        If capStatus <> 1 Then
            TestStartError(tempString, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)

        DisplayOffsetCheck()

        CheckValue(_resValsDataStatus(2),
                   _belmemexMlocOverID_ResPHtoPH(2),
                   _belmemexMlocTypeID_ResPHtoPH(2),
                   _resisVals(2), 6, True, 0, False, "", 0, -1)
        If _resValsDataStatus(2) <> 0 Then
            AddToTestText(tempString)
        End If
        If UserRequestedStopTest() Then Return False

        HighLightRow(7)
        AddToTestText("")
        AddToTestText(Global.belmemex.util.MultiLang.Translate("Resistance Test Lead 3 to 1"))
        capStatus = _MCERun.CaptureResPhToPh(_calibrationValue,
                                             0,
                                             13,
                                             _scaleFactor,
                                             _initialScale,
                                             _actualScale,
                                             _resisVals(1),
                                             MOver,
                                             AssemblyLocation,
                                             tempString,
                                             UI.ActiveSelection.isPractice)

        If capStatus <> 1 Then
            TestStartError(tempString, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)
        DisplayOffsetCheck()

        CheckValue(_resValsDataStatus(1),
                   _belmemexMlocOverID_ResPHtoPH(1),
                   _belmemexMlocTypeID_ResPHtoPH(1),
                   _resisVals(1), 7, True, 0, False, "", 0, -1)

        If _resValsDataStatus(1) <> 0 Then
            AddToTestText(tempString)
        End If
        If UserRequestedStopTest() Then Return False

        HighLightRow(8)
        ' The imbalance is calculated only when UpdateLCStatus, given all three resistance
        ' statuses, yields 0. Otherwise _resImbl is set to 2, and that status is passed to
        ' CheckValue as its tenth argument, so row 8 is graded with it. The status returned by
        ' CalculateResImbal is not checked.
        _doResImb = True
        UpdateLCStatus(_resImblLCStatus, _resValsDataStatus)
        If _resImblLCStatus = 0 Then
            capStatus = _MCERun.CalculateResImbal(_resisVals(0), _resisVals(1), _resisVals(2), _resImbl, MOver)
        Else
            _resImbl = 2
        End If

        CheckValue(_resImblDataStatus,
                   _belmemexMlocOverID_ResImbl,
                   _belmemexMlocTypeID_ResImbl,
                   _resImbl, 8, True, 0, False, "", _resImblLCStatus, -1)
        ProgressBar2.Increment(1)

        If UserRequestedStopTest() Then Return False

        HighLightRow(9)
        AddToTestText("")

        ' Lead checks 1 to 4 fill rows 9 to 12. The cell and the status window are updated before
        ' the impedance limit is compared, so a failing lead still shows its result before
        ' LeadFailure ends the sequence.
        capStatus = _MCERun.LeadCheck(_calibrationValue, 1, CMValue, MOver, AssemblyLocation, tempString, UI.ActiveSelection.isPractice, eLeadCheckMode.leadCheckNormal)
        If capStatus <> 1 Then
            TestStartError(tempString, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)

        UpdateLeadCheckCell(9, MOver)
        AddLeadCheckStatusToStatusWindow(1, MOver)

        DeHighLightRow(9)

        If CMValue > _MCERun.MaximumLeadCheckImpedance Then
            LeadFailure()
            Return False
        End If


        If UserRequestedStopTest() Then Return False

        HighLightRow(10)
        capStatus = _MCERun.LeadCheck(_calibrationValue, 2, CMValue, MOver, AssemblyLocation, tempString, UI.ActiveSelection.isPractice, eLeadCheckMode.leadCheckNormal)

        If capStatus <> 1 Then
            TestStartError(tempString, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)
        UpdateLeadCheckCell(10, MOver)
        AddLeadCheckStatusToStatusWindow(2, MOver)

        DeHighLightRow(10)
        If CMValue > _MCERun.MaximumLeadCheckImpedance Then
            LeadFailure()
            Return False
        End If

        If UserRequestedStopTest() Then Return False

        HighLightRow(11)
        capStatus = _MCERun.LeadCheck(_calibrationValue, 3, CMValue, MOver, AssemblyLocation, tempString, UI.ActiveSelection.isPractice, eLeadCheckMode.leadCheckNormal)

        If capStatus <> 1 Then
            TestStartError(tempString, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)
        UpdateLeadCheckCell(11, MOver)
        AddLeadCheckStatusToStatusWindow(3, MOver)

        DeHighLightRow(11)
        If CMValue > _MCERun.MaximumLeadCheckImpedance Then
            LeadFailure()
            Return False
        End If

        If UserRequestedStopTest() Then Return False

        HighLightRow(12)
        capStatus = _MCERun.LeadCheck(_calibrationValue, 4, CMValue, MOver, AssemblyLocation, tempString, UI.ActiveSelection.isPractice, eLeadCheckMode.leadCheckNormal)

        If capStatus <> 1 Then
            TestStartError(tempString, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)
        UpdateLeadCheckCell(12, MOver)
        AddLeadCheckStatusToStatusWindow(4, MOver)

        DeHighLightRow(12)

        If CMValue > _MCERun.MaximumLeadCheckImpedance Then
            LeadFailure()
            Return False
        End If

        If UserRequestedStopTest() Then Return False

        ' CalcResistance drives row 13 and sets _doPITest. The last progress step is added here
        ' only for the non-PI path.
        LeadShorted = CalcResistance(13)
        If Not _doPITest Then
            ProgressBar2.Increment(1)
        End If
        Return True

    End Function

    ''' <summary>
    ''' Returns True after the chosen high-voltage test has been started. If an exception occurs, it
    ''' is shown through Debug.DisplayError and the function ends without reaching a Return, so it
    ''' yields the Boolean default, False.
    ''' </summary>
    Private Function CalcResistance(CellRow As Integer) As Boolean
        Try
            HighLightRow(CellRow)
            Dim retVal As Integer
            Dim megTime As Integer

            ' Closes the port used by the low-voltage captures before
            ' PerformResistanceToGroundTestSetup opens the HV module port.
            retVal = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)

            If _pauseIsOn Then pause(1000)

            ' The result statuses start at 1 for this run. The skip path and the stop-during-read
            ' path later overwrite them with 3.
            _resDataStatus = 1
            StandardCorrResDataStatus = 1
            _PIMCENotRespond = False
            ProgressBar1.Value = 0

            ' Auto tests cap the charge time at 60; the other two branches both use _chargeTime
            ' unchanged. For example, _chargeTime 600 gives megTime 60 in an auto test and 600
            ' otherwise, and 45 gives 45 either way.
            If _chargeTime > 60 And _doAutoTest Then
                megTime = 60
            ElseIf _chargeTime >= 300 And Not _doAutoTest Then
                megTime = _chargeTime
            Else
                megTime = _chargeTime
            End If

            ' The PI decision is based on _chargeTime, not megTime. An auto test with _chargeTime
            ' 600 still runs PI with megTime 60, so _testForHVReading = CInt(60 / 5 - 1) = 11. A
            ' manual 600 gives 119. CInt rounds the Double result, so 302 gives CInt(59.4) = 59.
            If _chargeTime >= 300 Then
                _doPITest = True
                _testForHVReading = CInt(megTime / 5 - 1)
            Else
                _doPITest = False
            End If

            _limitChecker.ClearBuffer()
            DoubleMagneticDischarge = True
            _rtgDisplayRowIndex = CellRow
            If _doPITest Then
                PITest()
            Else
                DoRTGTest(megTime)
            End If
            ' After either test call returns, a user stop fills the untested corrected-resistance
            ' data at _resCorrLoc.
            If _userStopTest Then
                GetUntestedResCorrected(_resCorrLoc)
            End If
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Runs or skips the resistance-to-ground test according to the first test selection in the
    ''' agent preferences.
    ''' </summary>
    Private Sub DoRTGTest(megTime As Integer)

        Dim agentPrefs As AgentPreferences = CType(References.UI.agentPreferences, AgentPreferences)
        Dim rtgSucceeded As Boolean
        _lowLimitError = False

        If agentPrefs.TestSelection(0).McePerformRtgInStandardTest = True Then
            ' These fields must be set before setup, because setup starts RTGTimer and the tick
            ' handler reads _megTime, _readMode and _elapsedRTGTestTimeSeconds.
            _megResult = 0

            _megTime = megTime
            _readMode = eContinuousReadMode.readModeNoInterrupt
            _elapsedRTGTestTimeSeconds = 0

            rtgSucceeded = PerformResistanceToGroundTest()
            ' When setup fails, the test is wrapped up at once through the same finishing routine
            ' the tick handler uses for a stop request.
            If rtgSucceeded = Not True Then

                ReadResistanceToGroundTestIsAbsolutelyFinished("")
            End If
        Else
            Debug.Info("Skipping the RTG test due to user preference...")
            ' Skipping writes 3 to all four resistance results, which is the same value
            ' UserStoppedTest writes when a stop arrives mid-read. The standard test is then
            ' completed directly, without any timer ticks.
            _corrResDataStatus = 3
            _corrRes = 3
            _resDataStatus = 3
            _resToGroundMegResults = 3
            _testDone = True
            GetUntestedResCorrected(_resCorrLoc)
            StandardTestCompleted()
        End If


    End Sub

    ''' <summary>
    ''' Announces the test and runs setup. Only when setup succeeds does it size ProgressBar1 to
    ''' _megTime and show it. A True result means RTGTimer is running and readings will arrive on
    ''' its ticks.
    ''' </summary>
    Private Function PerformResistanceToGroundTest() As Boolean
        Dim rebuildFileName As String = ""

        AddToTestText("")
        AddToTestText(Global.belmemex.util.MultiLang.Translate("5KV Module - Resistance Lead 1 to Ground"))
        AddToTestText("")
        AddToTestText(Global.belmemex.util.MultiLang.Translate("Initializing HV Supply"))

        If PerformResistanceToGroundTestSetup() Then
            AddToTestText(Global.belmemex.util.MultiLang.TranslateFormat("Testing at {0} volts", _selectedVoltage))
            AddToTestText(Global.belmemex.util.MultiLang.TranslateFormat("Charging circuit for {0} seconds", _megTime))

            ProgressBar1.Maximum = _megTime
            ProgressBar1.Value = 0
            lblIndvTests.Text = Global.belmemex.util.MultiLang.Translate("Get Resistance Progress")
            ProgressBar1.Visible = True
            lblIndvTests.Visible = True
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Outside practice mode, the hardware order is: open the HV port, select function "02", set
    ''' the voltage setpoint to 0, switch the supply on, ramp to _selectedVoltage, then check the
    ''' tolerance. The supply is switched on only after its setpoint is 0, and it reaches the test
    ''' voltage through the later ramped call. Each failed step reports through TestStartError with
    ''' its first flag True, calls NoDischarge and returns False. Practice mode skips all the
    ''' hardware and only starts the timer.
    ''' </summary>
    Private Function PerformResistanceToGroundTestSetup() As Boolean
        Dim result As eCaptureStatus
        If IsPractice = Not True Then

            result = _MCERun.OpenHVCommport(1, AssemblyLocation, IsPractice)
            If result <> eCaptureStatus.captureCompleted Then
                TestStartError(Global.belmemex.util.MultiLang.Translate("Unable To Initiate Tester, Check Battery"), True, False, False)
                NoDischarge()
                Return False
            End If
            If _pauseIsOn Then pause(1000)
            result = _MCERun.SetFunction("02", AssemblyLocation, IsPractice)

            If result <> eCaptureStatus.captureCompleted Then
                TestStartError(Global.belmemex.util.MultiLang.Translate("Unable To Set Measuring Function"), True, False, False)
                NoDischarge()
                Return False
            End If
            If _pauseIsOn Then pause(1000)
            result = _MCERun.SetUISOWithRamping(0, AssemblyLocation, IsPractice)

            If result <> eCaptureStatus.captureCompleted Then
                TestStartError(Global.belmemex.util.MultiLang.Translate("Unable To Set Supply Voltage"), True, False, False)
                NoDischarge()
                Return False
            End If
            If _pauseIsOn Then pause(1000)
            result = _MCERun.SetHVPowerSupplyOn(AssemblyLocation, IsPractice)

            If result <> eCaptureStatus.captureCompleted Then
                TestStartError(Global.belmemex.util.MultiLang.Translate("Unable To Supply Voltage"), True, False, False)
                NoDischarge()
                Return False
            End If
            AddToTestText(Global.belmemex.util.MultiLang.Translate("5KV Module Power Supply On"))
            If _pauseIsOn Then pause(1000)
            result = _MCERun.SetUISOWithRamping(_selectedVoltage, AssemblyLocation, IsPractice)

            If result <> eCaptureStatus.captureCompleted Then
                TestStartError(Global.belmemex.util.MultiLang.Translate("Unable To Set Supply Voltage"), True, False, False)
                NoDischarge()
                Return False
            End If
            RTGTimer.Start()
            ' Success of the tolerance check is judged from _dataQuality, which must come back as
            ' dataValid, and not from the returned status.
            result = _MCERun.HVPowerToleranceCheck(_selectedVoltage, _dataQuality, AssemblyLocation, UI.ActiveSelection.isPractice)
            If _dataQuality <> eDataQuality.dataValid Then
                TestStartError("Unable To Set Supply Voltage", True, False, False)
                NoDischarge()
                Return False
            End If
        Else
            RTGTimer.Start()

        End If

        Return True

    End Function

    ''' <summary>
    ''' Timer tick that advances elapsed time and takes one resistance reading, or stops the test
    ''' when the user has asked to exit.
    ''' </summary>
    Private Sub ReadResistanceToGround() Handles RTGTimer.Tick
        Dim Result As eCaptureStatus

        Dim Res As Single
        Dim ResCorrected As Single

        ' Each tick adds 5 to the elapsed count, which is compared against _megTime. For example,
        ' with _megTime 60, practice mode finishes on the 12th tick.
        _elapsedRTGTestTimeSeconds += 5

        If _userStopTest Then
            AddToTestText(Global.belmemex.util.MultiLang.Translate("Test Exit Requested"))
            RTGTimer.Stop()

            ReadResistanceToGroundTestIsAbsolutelyFinished("")
        Else
            ' Practice mode takes no reading and finishes on elapsed time alone. In a real test,
            ' finishing is left to HandleReadResistanceToGroundRead.
            If IsPractice Then
                If _elapsedRTGTestTimeSeconds >= _megTime Then
                    ReadResistanceToGroundTestingFinished()
                End If
            End If

            If IsPractice = Not True Then
                ' _dataQuality carries the read mode into ReadResistancePlus. The first tick after
                ' DoRTGTest uses readModeNoInterrupt, and every later tick uses readModeNormal.
                ' After the call, the same field is passed to the handler cast to eDataQuality.
                _dataQuality = _readMode
                If _readMode = eContinuousReadMode.readModeNoInterrupt Then
                    _readMode = eContinuousReadMode.readModeNormal
                End If

                Result = _MCERun.ReadResistancePlus(_dataQuality, Res, ResCorrected, AssemblyLocation, IsPractice)

                HandleReadResistanceToGroundRead(Result, CType(_dataQuality, eDataQuality), Res, ResCorrected)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True and completes the standard test when the user has asked to stop; otherwise it
    ''' returns False and changes nothing.
    ''' </summary>
    Private Function UserStoppedTest() As Boolean

        If _userStopTest Then
            AddToTestText(Global.belmemex.util.MultiLang.Translate("Test Exit Requested"))
            Debug.WriteLine("Test Exit Requested")
            ' The last meg result is kept unless a low-limit error was flagged. If a reading is in
            ' progress, the branch below overwrites it with 3 anyway.
            If _lowLimitError = False Then

                _resToGroundMegResults = _megResult
            End If
            ' When no reading is in progress, the circuit is discharged using _megTime. When a
            ' reading is in progress, every resistance result is marked 3 and the untested
            ' corrected data is filled instead.
            If _readingResistance = False Then
                Discharge(_megTime)
            Else
                _corrResDataStatus = 3
                _corrRes = 3
                _resDataStatus = 3
                _resToGroundMegResults = 3
                _megResult = 3
                GetUntestedResCorrected(_resCorrLoc)
            End If
            StandardTestCompleted()
            Return True
        Else

            Return False
        End If
    End Function
End Class
End Namespace
