' Runs a fixed measurement sequence through _MCERun and mirrors each step in the test grid,
' progress bars and test text. ResistorBank works through the leads check, capacitance of lead 1
' to ground, three lead-to-lead resistances, the imbalance and four lead checks, returning False
' on a failed capture or a stop request. CalcResistance then runs either PITest or a
' resistance-to-ground reading loop. In that loop, DoRTGTest resets the shared state (_megTime,
' _megResult, _readMode, _elapsedRTGTestTimeSeconds), setup powers the supply and starts RTGTimer,
' and every tick reads and checks one value. Every path ends in
' ReadResistanceToGroundTestIsAbsolutelyFinished, which discharges and calls
' StandardTestCompleted.
#Region " Imports "

Imports belmemex
Imports belmemex.util
Imports Mce.belmemex.mce.belmemex
Imports belmemex.entities
Imports ZenroLin

#End Region

Namespace belmemex.mce
Partial Public Class StandardTestForm
    Inherits Form

#Region " ResistorBank "

    Private Function ResistorBank() As Boolean

#Region " Dimensions "

        Dim IntStat As Integer
        Dim ReturnBool As Boolean
        Dim sCommand As String
        Dim Temp As Single
        Dim intLCStatus As Integer

#End Region

#Region " Steps for Resistor Bank "

        ' sCommand starts empty and is reused by every capture below: on a failed status it goes
        ' to TestStartError, and on success it may be added to the test text.
        sCommand = ""
        AddToTestText(MultiLang.Translate("Ambient Temperature = ") & getPreferredTemperatureValue())
        AddToTestText("")
        ' Gate for the whole sequence: if the leads test does not pass, the comm port is closed
        ' here because no later step runs to close it.
        Dim doneLeads As Boolean = TestAllLeads(4)
        If Not doneLeads Then
            IntStat = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
            Return False
        End If


        HighLightRow(4)  ' Lead Check 1
        AddToTestText("")

#Region " Capacitance Lead 1 to ground"
        AddToTestText(MultiLang.Translate("Capacitance Lead 1 to Ground"))
        ' Magnetic discharge runs only when the runner has it switched on, and always before the
        ' capture it protects; the same check appears before the first lead-to-lead resistance.
        If _MCERun.MagneticDischargeOn Then
            ReturnBool = MagneticDischarge(IntStat, 10)
        End If

        IntStat = _MCERun.CaptureCapToGND(_calValue, 1, _Cap, intLCStatus, AssemblyLocation, sCommand, IsPractice:=UI.ActiveSelection.isPractice)

        ' Any status other than Normal ends the whole sequence, so later steps never run on a
        ' failed capture.
        If IntStat <> eCaptureStatus.Normal Then
            TestStartError(sCommand, False, False, False)
            Return False
        End If

        ProgressBar2.Increment(1)
        AddToTestText(sCommand)
        ' Grid row 4 matches the row highlighted above; each later CheckValue uses the row it
        ' highlights (5, 6, 7, 8).
        CheckValue(_CapDataStatus, _belmemexMlocOverID_Cap, _belmemexMlocTypeID_Cap, _Cap, 4, True, 0, False, "", 0, -1)
        ' Lets see if the user wants to stop
        If UserRequestedStopTest() Then Return False

#End Region

#Region " Lead1 To Lead 2"

        HighLightRow(5)  ' Resistance 1 to 2
        If PauseIsOn Then pause(500)

        If _MCERun.MagneticDischargeOn Then
            ReturnBool = MagneticDischarge(IntStat, 10)
        End If
        AddToTestText("")
        AddToTestText(MultiLang.Translate("Resistance Test Lead 1 to 2"))

        ' Pair code 12 stores into slot 0. Note the slot order: pair 23 goes to slot 2 and pair 13
        ' to slot 1, and the same slot index is used for the status, override ID and type ID
        ' arrays of that pair.
        IntStat = _MCERun.CaptureResPhToPh(_calValue, 0, 12, _scaleFactor, _initialScale, _actualScale, _ResisVals(0), intLCStatus, AssemblyLocation, sCommand, IsPractice:=UI.ActiveSelection.isPractice)

        If IntStat <> eCaptureStatus.Normal Then
            TestStartError(sCommand, False, False, False)
            Return False
        Else
            ProgressBar2.Increment(1)
            DisplayOffsetCheck()
            CheckValue(_ResValsDataStatus(0), _belmemexMlocOverID_ResPHtoPH(0), _belmemexMlocTypeID_ResPHtoPH(0), _ResisVals(0), 5, True, 0, False, "", 0, -1)
            ' The raw command text is shown only when CheckValue leaves a nonzero data status for
            ' this pair; the same rule holds for the other two pairs.
            If _ResValsDataStatus(0) <> 0 Then AddToTestText(sCommand)
            If UserRequestedStopTest() Then Return False ' exit if requested
        End If

#End Region

#Region " Lead 2 To Lead 3"

        HighLightRow(6)  ' Resistance 2 to 3
        AddToTestText("")
        AddToTestText(MultiLang.Translate("Resistance Test Lead 2 to 3"))
        IntStat = _MCERun.CaptureResPhToPh(_calValue, 0, 23, _scaleFactor, _initialScale, _actualScale, _ResisVals(2), intLCStatus, AssemblyLocation, sCommand, IsPractice:=UI.ActiveSelection.isPractice)

        If IntStat <> eCaptureStatus.Normal Then
            TestStartError(sCommand, False, False, False)
            Return False
        Else
            ProgressBar2.Increment(1)
            DisplayOffsetCheck()
            CheckValue(_ResValsDataStatus(2), _belmemexMlocOverID_ResPHtoPH(2), _belmemexMlocTypeID_ResPHtoPH(2), _ResisVals(2), 6, True, 0, False, "", 0, -1)
            If _ResValsDataStatus(2) <> 0 Then AddToTestText(sCommand)

            If UserRequestedStopTest() Then Return False
        End If

#End Region

#Region " Lead 3 To Lead 1"

        HighLightRow(7)  ' Resistance 3 to 1
        AddToTestText("")
        AddToTestText(MultiLang.Translate("Resistance Test Lead 3 to 1"))
        IntStat = _MCERun.CaptureResPhToPh(_calValue, 0, 13, _scaleFactor, _initialScale, _actualScale, _ResisVals(1), intLCStatus, AssemblyLocation, sCommand, IsPractice:=UI.ActiveSelection.isPractice)

        If IntStat <> eCaptureStatus.Normal Then
            TestStartError(sCommand, False, False, False)
            Return False
        Else
            ProgressBar2.Increment(1)
            DisplayOffsetCheck()
            CheckValue(_ResValsDataStatus(1), _belmemexMlocOverID_ResPHtoPH(1), _belmemexMlocTypeID_ResPHtoPH(1), _ResisVals(1), 7, True, 0, False, "", 0, -1)
            If _ResValsDataStatus(1) <> 0 Then AddToTestText(sCommand)
            If UserRequestedStopTest() Then Return False ' exit if requested
        End If

#End Region

#Region " Resistance Imbalance"
        ' Calculate the Resistance Imbalance If there is no Lead Check error
        HighLightRow(8)  ' Resistance Imbalance
        ' UpdateLCStatus is given the three pair data statuses to set _ResImblLCStatus, which
        ' decides whether the imbalance is calculated or set to 2.
        _doResImb = True
        UpdateLCStatus(_ResImblLCStatus, _ResValsDataStatus)

        If _ResImblLCStatus = eLeadCheckStatus.Normal Then
            ' The three readings are passed in slot order 0, 1, 2, which is pairs 1-2, 3-1 and
            ' 2-3.
            IntStat = _MCERun.CalculateResImbal(_ResisVals(0), _ResisVals(1), _ResisVals(2), _ResImbl, intLCStatus)
        Else
            _ResImbl = 2
        End If
        ' Unlike the earlier CheckValue calls, which pass 0 in this position, the imbalance passes
        ' its lead-check status.
        CheckValue(_ResImblDataStatus, _belmemexMlocOverID_ResImbl, _belmemexMlocTypeID_ResImbl, _ResImbl, 8, True, 0, False, "", _ResImblLCStatus, -1)

        ProgressBar2.Increment(1)
        If UserRequestedStopTest() Then Return False ' exit if requested

#End Region

#Region " Capture Lead Checks"

        HighLightRow(9)  ' do leadcheck 0
        AddToTestText("")
        ' Lead checks 1 to 4 run in order on grid rows 9 to 12, all in OverTestVoltage mode. Each
        ' check updates its cell and the status window before its impedance (Temp) is compared, so
        ' a failing check is still displayed before LeadFailure stops the sequence.
        IntStat = _MCERun.LeadCheck(_calValue, 1, Temp, intLCStatus, AssemblyLocation, sCommand, UI.ActiveSelection.isPractice, eLeadCheckMode.OverTestVoltage)
        If IntStat <> eCaptureStatus.Normal Then
            TestStartError(sCommand, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)
        UpdateLeadCheckCell(9, intLCStatus)
        AddLeadCheckStatusToStatusWindow(1, intLCStatus)
        DeHighLightRow(9)
        If Temp > _MCERun.MaximumLeadCheckImpedance Then
            LeadFailure()
            Return False
        End If
        If UserRequestedStopTest() Then Return False ' exit if requested

        HighLightRow(10)  ' do leadcheck 2
        IntStat = _MCERun.LeadCheck(_calValue, 2, Temp, intLCStatus, AssemblyLocation, sCommand, UI.ActiveSelection.isPractice, eLeadCheckMode.OverTestVoltage)
        If IntStat <> eCaptureStatus.Normal Then
            TestStartError(sCommand, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)
        UpdateLeadCheckCell(10, intLCStatus)
        AddLeadCheckStatusToStatusWindow(2, intLCStatus)
        DeHighLightRow(10)
        If Temp > _MCERun.MaximumLeadCheckImpedance Then
            LeadFailure()
            Return False
        End If
        If UserRequestedStopTest() Then Return False ' exit if requested

        HighLightRow(11)  ' do leadcheck 3
        IntStat = _MCERun.LeadCheck(_calValue, 3, Temp, intLCStatus, AssemblyLocation, sCommand, UI.ActiveSelection.isPractice, eLeadCheckMode.OverTestVoltage)
        If IntStat <> eCaptureStatus.Normal Then
            TestStartError(sCommand, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)
        UpdateLeadCheckCell(11, intLCStatus)
        AddLeadCheckStatusToStatusWindow(3, intLCStatus)
        DeHighLightRow(11)
        If Temp > _MCERun.MaximumLeadCheckImpedance Then
            LeadFailure()
            Return False
        End If
        If UserRequestedStopTest() Then Return False ' exit if requested

        HighLightRow(12)  ' do leadcheck 4
        IntStat = _MCERun.LeadCheck(_calValue, 4, Temp, intLCStatus, AssemblyLocation, sCommand, UI.ActiveSelection.isPractice, eLeadCheckMode.OverTestVoltage)
        If IntStat <> eCaptureStatus.Normal Then
            TestStartError(sCommand, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)
        UpdateLeadCheckCell(12, intLCStatus)
        AddLeadCheckStatusToStatusWindow(4, intLCStatus)
        DeHighLightRow(12)
        If Temp > _MCERun.MaximumLeadCheckImpedance Then
            LeadFailure()
            Return False
        End If
        If UserRequestedStopTest() Then Return False ' exit if requested

        ' CalcResistance sets _doPITest, so this progress increment must come after the call; on
        ' the PI path no increment is added here.
        Dim bResult As Boolean = CalcResistance(13)
        If Not _doPITest Then ProgressBar2.Increment(1)

#End Region

        ' True only means the synchronous steps completed; on the timer path the
        ' resistance-to-ground reading continues after this returns.
        Return True

#End Region

    End Function
#End Region

#Region " CalcResistance "

    Private Function CalcResistance(ByVal CellRow As Integer) As Boolean
        Try
#Region " Allow time for the unit to be recharged after the capacitance test "

            HighLightRow(CellRow)

            ' The port used by the earlier captures is closed before the setup opens the HV port.
            Dim intStat As Integer = _MCERun.CloseCommport(IsPractice:=UI.ActiveSelection.isPractice)
            If PauseIsOn Then pause(1000)
            ' This flag gets reset to 0 after a calc test is done
            ' The shared reading count starts again for this run (as StandardTest's TestResisToGnd resets it).
            _TestsCompleted = 0
            _ResDataStatus = 1
            StandardCorrResDataStatus = 1
            ' Initialze the global variable to know the status of the PI calculation.
            _PIMCENotRespond = False

#End Region

            ' Set this vaule to the actual charge time that you want to have
            Dim ChargeTimeForTest As Integer
            ProgressBar1.Value = 0
            ' Auto tests cap the charge time at 60; every other case uses _chargeTime unchanged,
            ' because the two remaining branches assign the same value.
            If _chargeTime > 60 And _doAutoTest = True Then
                ChargeTimeForTest = 60
                'Actual charge time
            ElseIf _chargeTime >= 300 And _doAutoTest = False Then
                ChargeTimeForTest = _chargeTime
            Else
                ChargeTimeForTest = _chargeTime
            End If
            ' PI mode depends on _chargeTime, not the capped time. Example: _chargeTime 600 in
            ' auto mode charges for 60 but still runs PI with _TestForHVReading = 60/5 - 1 = 11;
            ' in manual mode it would be 600/5 - 1 = 119.
            If _chargeTime >= 300 Then
                _doPITest = True
                _TestForHVReading = (ChargeTimeForTest / 5) - 1
                'Set up the number of reading = number of the 5-second gap in order to find out the peak
            Else
                _doPITest = False
            End If

            'Reset the value of 60 old ten mohm readings
            _limitChecker.ClearBuffer()

            ' do test here
            If _doPITest = True Then
                PITest()
            Else


                _rtgDisplayRowIndex = CellRow
                DoRTGTest(ChargeTimeForTest)
            End If

            ' After a user stop, the corrected resistance location is filled with its untested
            ' value instead of a computed one.
            If _userStopTest = True Then
                GetUntestedResCorrected(_resCorrLoc)
                Exit Try
            End If

        Catch ex As Exception
            ' Any exception is only reported here, so no exception escapes to ResistorBank.
            Debug.DisplayError(ex, "")
        End Try

    End Function
#End Region

#Region " In Progress - RTG Control "

    Private Sub DoRTGTest(megTime As Integer)
        Dim preferences As AgentPreferences = UI.agentPreferences
        ' Only the first TestSelection entry is consulted for this preference.
        If preferences.TestSelection(0).McePerformRtgInStandardTest Then
            ' These fields must be reset before setup starts RTGTimer, because the tick handler
            ' reads them from the first tick on.
            _megResult = 0
            _megTime = megTime
            _readMode = eContinuousReadMode.TestCurrent
            _elapsedRTGTestTimeSeconds = 0
            Dim isSuccess As Boolean = PerformResistanceToGroundTest()
            ' A failed setup goes straight to the final path, which still runs Discharge and
            ' StandardTestCompleted.
            If Not isSuccess Then ReadResistanceToGroundTestIsAbsolutelyFinished()
        Else
            ' Skip the test...
            Debug.Info("Skipping the RTG test due to user preference...")
            ' Both the values and their statuses are marked UserSkipped, and the test is completed
            ' at once without any hardware access.
            _CorrResDataStatus = eDataValidity.UserSkipped
            _CorrRes = eDataValidity.UserSkipped
            _ResDataStatus = eDataValidity.UserSkipped
            _Res = eDataValidity.UserSkipped
            _testDone = True
            GetUntestedResCorrected(_resCorrLoc)
            StandardTestCompleted()
        End If
    End Sub

    Private Function PerformResistanceToGroundTest() As Boolean

        Dim tripMessage As String = ""
        AddToTestText("")
        AddToTestText(MultiLang.Translate("5KV Module - Resistance Lead 1 to Ground"))
        AddToTestText("")
        AddToTestText(MultiLang.Translate("Initializing HV Supply"))

        Dim isReady As Boolean = PerformResistanceToGroundTestSetup()

        If isReady Then
            AddToTestText(MultiLang.TranslateFormat("Testing at {0} volts", _selectedVoltage))
            AddToTestText(MultiLang.TranslateFormat("Charging circuit for {0} seconds", _megTime))
            ' The bar's maximum is the charge time, and each good reading adds one step.
            ProgressBar1.Maximum = _megTime
            ProgressBar1.Value = 0    'Zero is or Array Bounds for Progrssbar is from 0-Max Value set.
            lblIndvTests.Text = MultiLang.Translate("Get Resistance Progress")
            ProgressBar1.Visible = True
            lblIndvTests.Visible = True
            Return True
        Else
            Return False
        End If

    End Function

    Private Function PerformResistanceToGroundTestSetup() As Boolean
        ' In practice mode no hardware is touched; only the timer is started.
        If Not IsPractice Then
            ' The order is: open port, set function code "02", ramp to 0 V, switch the supply on,
            ' ramp to the selected voltage, then start the timer. Each failure reports its
            ' message, calls NoDischarge and returns False before the timer starts.
            Dim status As eCaptureStatus = _MCERun.OpenHVCommport(1, AssemblyLocation, IsPractice)
            If status <> eCaptureStatus.Normal Then
                TestStartError(MultiLang.Translate("Unable To Initiate Tester, Check Battery"), True, False, False)
                NoDischarge()
                Return False 'unable to open com port
            End If
            If PauseIsOn Then pause(1000)

            status = _MCERun.SetFunction("02", AssemblyLocation, IsPractice)
            If status <> eCaptureStatus.Normal Then
                TestStartError(MultiLang.Translate("Unable To Set Measuring Function"), True, False, False)
                NoDischarge()
                Return False ' unable to set measuring function
            End If
            If PauseIsOn Then pause(1000)

            ' The supply is ramped to 0 before it is switched on; the ramp to _selectedVoltage
            ' happens only after it is on.
            status = _MCERun.SetUISOWithRamping(0, AssemblyLocation, IsPractice)  '0v
            If status <> eCaptureStatus.Normal Then
                TestStartError(MultiLang.Translate("Unable To Set Supply Voltage"), True, False, False)
                NoDischarge()
                Return False ' unable to set UISO
            End If
            If PauseIsOn Then pause(1000)

            status = _MCERun.SetHVPowerSupplyOn(AssemblyLocation, IsPractice)    ' Turn on
            If status <> eCaptureStatus.Normal Then
                TestStartError(MultiLang.Translate("Unable To Supply Voltage"), True, False, False)
                NoDischarge()
                Return False
            End If

            AddToTestText(MultiLang.Translate("5KV Module Power Supply On"))
            If PauseIsOn Then pause(1000)

            status = _MCERun.SetUISOWithRamping(_selectedVoltage, AssemblyLocation, IsPractice)
            If status <> eCaptureStatus.Normal Then
                TestStartError(MultiLang.Translate("Unable To Set Supply Voltage"), True, False, False)
                NoDischarge()
                Return False 'unable to set UISO
            End If
            RTGTimer.Start()
        Else
            RTGTimer.Start()
        End If
        Return True
    End Function

    Private Sub ReadResistanceToGround() Handles RTGTimer.Tick
        Dim status As eCaptureStatus = eCaptureStatus.NoResponse
        Dim RawDataRes As Single = 0
        Dim OutputVoltage As Single = 0

        ' Elapsed time grows by the timer interval in seconds each tick. Example: a 1000 ms
        ' interval adds 1, and a 500 ms interval adds 0.5.
        _elapsedRTGTestTimeSeconds += RTGTimer.Interval / 1000

        ' A stop request is handled before any reading, so no further hardware read happens after
        ' a stop.
        If _userStopTest Then
            AddToTestText(MultiLang.Translate("Test Exit Requested"))
            RTGTimer.Stop()
            ReadResistanceToGroundTestIsAbsolutelyFinished()
            Exit Sub
        End If

        If IsPractice Then
            ' Practice runs take no readings and finish once elapsed time reaches _megTime.
            If _elapsedRTGTestTimeSeconds >= _megTime Then ReadResistanceToGroundTestingFinished()
        Else
            DataQuality = _readMode
            ' Only the first tick reads in TestCurrent mode; every later tick uses PITestCurrent.
            If _readMode = eContinuousReadMode.TestCurrent Then _readMode = eContinuousReadMode.PITestCurrent
            ' DataQuality carries the read mode into ReadResistancePlus and is then handed to the
            ' handler as the read quality.
            status = _MCERun.ReadResistancePlus(DataQuality, RawDataRes, OutputVoltage, AssemblyLocation, IsPractice)
            HandleReadResistanceToGroundRead(status, DataQuality, RawDataRes, OutputVoltage)
        End If
    End Sub

    Private Sub HandleReadResistanceToGroundRead(executionStatus As eCaptureStatus, readQuality As eDataQuality,
                                                 RawDataRes As Single, outputVoltage As Single)
        ' Every reading overwrites _megResult, so the stored result is the last reading taken.
        _megResult = RawDataRes
        Dim testFinished = False
        ' The time check comes before the limit check, so the timer is stopped even when the last
        ' reading also fails the limit.
        If _elapsedRTGTestTimeSeconds >= _megTime Then
            testFinished = True
            RTGTimer.Stop()
        End If

        ' A failed limit check trips the test: the timer stops, the low-limit message shows the
        ' selected voltage, and the displayed rows are marked tripped.
        If Not ResistanceLimitCheckPassed(RawDataRes) Then
            RTGTimer.Stop()
            testFinished = True
            NoDischarge()
            TestStartError("", True, True, False)
            LowLimitErrorMessage.Display(_selectedVoltage)
            SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
        Else
            If executionStatus <> eCaptureStatus.Normal Then
                TestStartError(MultiLang.Translate("Unable To Read Resistance"), True, False, False)
                NoDischarge()
                Exit Sub
            End If

            ' A NoResponseError read quality shows the elapsed time in the label and a message
            ' box, and skips the progress updates.
            If readQuality = eDataQuality.NoResponseError Then
                _PIMCENotRespond = True
                lblTestProgress.Visible = True
                lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", _elapsedRTGTestTimeSeconds)
                MsgBox(MultiLang.Translate("MCE Stopped Responding."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Stopped"))
                NoDischarge()
            Else
                ProgressBar1.Increment(1)
                ' The second bar advances only when elapsed time is a whole multiple of 10.
                ' Example: at 30 seconds it steps; at 35 it does not.
                If (_elapsedRTGTestTimeSeconds Mod 10 = 0) Then ProgressBar2.Increment(1)
                If testFinished Then ReadResistanceToGroundTestingFinished()
            End If
        End If
    End Sub

    Private Sub ReadResistanceToGroundTestingFinished()
        ProgressBar1.Visible = False
        lblIndvTests.Visible = False
        Dim tripMessage As String = ""
        ' The phase-to-ground tech type and _selectedVoltage go with the last reading into
        ' CheckValue; the text added on the next line is tripMessage as CheckValue leaves it.
        CheckValue(_ResDataStatus, _belmemexMlocOverID_Res, _belmemexMlocTypeID_Res, _megResult, 0, False, _selectedVoltage, True, tripMessage, 0, GetBelmemexTechTypeId.ForPhaseToGround())
        AddToTestText(MultiLang.Translate("Measured Resistance = ") & tripMessage)
        ReadResistanceToGroundTestIsAbsolutelyFinished()
    End Sub

    Private Sub ReadResistanceToGroundTestIsAbsolutelyFinished()
        ' Discharge runs first on every ending (normal, stopped or failed setup), and it also
        ' stops the timer.
        Discharge(_megTime)

        ' If Low Limit Error, then Res is equal to 0, so we don't want to check Res against Corrected Res
        ' Catching this error would require a change in the limitchecker, so instead we'll just ignore the results of
        ' Res in this instance.
        If Not _lowLimitError Then
            _Res = _megResult

            ' The corrected resistance is worked out only for runs the user did not stop; stopped
            ' runs were already given untested values.
            If Not _userStopTest Then GetResCorrected(_rtgDisplayRowIndex)
        End If

        ' StandardTestCompleted is called on every path through this method.
        StandardTestCompleted()
    End Sub

    Private Sub Discharge(MegTime As Integer)
        ProgressBar1.Visible = False
        lblIndvTests.Visible = False
        RTGTimer.Stop()
        AddToTestText(MultiLang.Translate("HV supply turned off - Monitoring voltage decay"))
        ' The decay check is given twice the charge time. Example: a 60 second charge gives 120.
        _MCERun.DeEnergizedCheck(1, AssemblyLocation, MegTime * 2, 0, "De-Energized Motor Check", IsPractice, False)
    End Sub

#End Region

End Class
End Namespace
