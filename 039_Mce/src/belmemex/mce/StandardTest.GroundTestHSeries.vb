' Runs the phase-to-ground resistance test as a timer-driven loop. Each RTGTimer tick calls
' ReadResistanceToGroundHSeries, which powers up the high-voltage supply on the first tick, then
' takes one reading per tick, checks it against the limits and schedules the next tick about five
' seconds later. Form fields such as _tickCount, _elapsedRTGTestTimeSeconds, _tickExecutionStatus,
' _megResult and _lowLimitError carry the test from one tick to the next. At the end,
' ReadResistanceToGroundTestingFinished formats the result and passes control to
' ReadResistanceToGroundTestIsAbsolutelyFinished, which discharges, stores the corrected results
' and calls StandardTestCompleted.
Imports Microsoft.VisualBasic
Imports System.Threading
Imports Mce.belmemex.main
Imports belmemex.util
Imports ZenroLin
Namespace belmemex.mce
  Partial Public Class StandardTest
    Inherits BelmemexForm


    ''' <summary>
    ''' Handles one tick, standing for one test interval. Stopping RTGTimer first keeps ticks from
    ''' overlapping while the instrument calls block, and only the paths that continue the test
    ''' restart it. GoTo_RTG_exit gathers every reason to end, and the tail of the method either
    ''' schedules the next tick or runs the finishing sequence.
    ''' </summary>
    Private Sub ReadResistanceToGroundHSeries(sender As Object, e As EventArgs)
      RTGTimer.Stop()
      '** Turn Off
      _readingResistance = True
      Dim Timer3 As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
      Debug.WriteLine("==================================================> Tick Count: " & _tickCount.ToString())
      Debug.WriteLine("Timer Stopped at: " & DateTime.Now())
      Dim GoTo_RTG_exit As Boolean = False
      Dim RawDataRes, PIEOut As Single
      Dim executionStatusHVToleranceCheck As eCaptureStatus
      ' Only the first tick powers up the supply. Any data quality other than HVON_NO_RDGS
      ' afterwards ends the test without taking a reading.
      If _tickCount = 0 Then                   '<-- Handles setting up the high-voltage for both actual 5 kV and practice test 1 kV.
        Dim timer1 As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
        Debug.Info("Starting High Voltage Tolerance Check")
        executionStatusHVToleranceCheck = CType(_MCERun.HVPowerToleranceCheck(_selectedVoltage, _dataQuality, AssemblyLocation, UI.ActiveSelection.isPractice), eCaptureStatus)
        timer1.Stop()
        Debug.WriteLine("Duration of HVPowerToleranceCheck: " + String.Format("{0:00}.{1:00}s", timer1.Elapsed.Seconds, timer1.Elapsed.Milliseconds / 10))
        If _dataQuality <> eDataQuality.HVON_NO_RDGS Then
          Debug.WriteLine("--- UNABLE TO SET SUPPLY VOLTAGE ---")
          GoTo_RTG_exit = True
          'Error Checking removed and swap to Select Phase screen to correct issue
        End If
      End If
      _tickCount += 1

      RawDataRes = 0
      PIEOut = 0

      ' Each tick counts as five seconds, so a _megTime of 600 ends the test on the 120th tick.
      _elapsedRTGTestTimeSeconds += 5
      ' A user stop discharges and returns at once, skipping the finishing sequence and leaving
      ' the timer stopped.
      If UserStoppedTest() Then
        GoTo_RTG_exit = True
        Discharge(_megTime)
        EnableX(Me)
        _logTestCompleted = False
        _readingResistance = False
        Exit Sub
      End If

      ' Practice runs take no readings here. They only re-arm the timer until the time is up, and
      ' then the exit flag sends the reading block below to its Else branch.
      If IsPractice Then '   <--- The End Test Phase, for both the Practice 1kV test at 120 seconds, and the actual 5kV test at 600 seconds.
        If _elapsedRTGTestTimeSeconds >= _megTime OrElse GoTo_RTG_exit Then
          GoTo_RTG_exit = True
        Else
          RTGTimer.Start()
          Exit Sub
        End If
      End If

      ' A new reading starts only when the previous one reported Complete. Any other status ends
      ' the test through the Else branch.
      If _tickExecutionStatus = eCaptureStatus.Complete AndAlso Not GoTo_RTG_exit Then ' by this point in time the Execution status better be good.
        Debug.WriteLine($"Tick ExecutionStatus: {_tickExecutionStatus}")
        _dataQuality = _readMode
        If _readMode = eContinuousReadMode.MAX Then
          _readMode = eContinuousReadMode.MIN
        End If

        _tickExecutionStatus = eCaptureStatus.Reading ' clear executionStatus so we don't repeat the same logic until a successful capture has occurred.
        Dim timer2 As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
        Debug.WriteLine("About to read resistance...")
        ' RawDataRes is read back after this call as the measured resistance.
        Dim executionStatusReadResistance = _MCERun.ReadResistancePlus(_dataQuality, RawDataRes, PIEOut, AssemblyLocation, IsPractice)
        _tickExecutionStatus = CType(executionStatusReadResistance, eCaptureStatus)
        timer2.Stop()
        Debug.WriteLine("Duration of ReadResistancePlus: " + String.Format("{0:00}.{1:00}s", timer2.Elapsed.Seconds, timer2.Elapsed.Milliseconds / 10))
        _testsCompleted += 1
        _megResult = RawDataRes ' Just so it doesn't have to be passed to the //HandleReadResistanceToGround// method.

        Debug.WriteLine("RawDataRes was: " & RawDataRes.ToString())

        ' The reading just taken still counts; reaching _megTime only stops further ticks.
        If _elapsedRTGTestTimeSeconds >= _megTime Then
          Debug.WriteLine("Elapsed test time has gone beyond " & _megTime & " seconds. Test complete!")
          GoTo_RTG_exit = True
        End If

        ' A failed read only hides the progress display here. The user is told about it in the
        ' finishing branch below, where the status is Fail.
        If _tickExecutionStatus <> eCaptureStatus.Complete AndAlso Not GoTo_RTG_exit Then ' UNEXPECTED ERROR, Test was telling me "Data Quality was = Error" but in reality it should have told me "MCE Not responding".
          Debug.WriteLine("Execution status was not complete, MCE No Response Error occurred")
          ProgressBar1.Visible = False
          lblIndvTests.Visible = False
          GoTo_RTG_exit = True
        ElseIf _dataQuality = eDataQuality.NO_REPLY_MCE AndAlso Not GoTo_RTG_exit Then
          ' On no reply the result fields receive the codes 3 and 1, whereas the Fail path below
          ' sets all four to 3.
          _resToGroundMegResults = 3
          _resDataStatus = 1
          _corrRes = 3
          StandardCorrResDataStatus = 1
          _PIMCENotRespond = True
          lblTestProgress.Visible = True
          lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", _elapsedRTGTestTimeSeconds)
          MsgBox(MultiLang.Translate("MCE Stopped Responding."),
                MsgBoxStyle.OkOnly,
                 MultiLang.Translate("Test Stopped"))
          ProgressBar1.Visible = False
          lblIndvTests.Visible = False
          'stop test due to no reply
          GoTo_RTG_exit = True
        End If

        ' A value outside the limits marks the row as tripped and sets _lowLimitError, which the
        ' finishing branch uses to show the low-limit message.
        If Not ResistanceLimitCheckPassed(RawDataRes) AndAlso Not GoTo_RTG_exit Then
          Debug.WriteLine("!!! Failed the ResistanceLimitCheckPassed()")
          SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
          _lowLimitError = True
          GoTo_RTG_exit = True
        End If


        ' The limit checker's first buffered entry is checked only after the first reading, so a
        ' below-range start trips the test even if ResistanceLimitCheckPassed accepted the value.
        If _testsCompleted = 1 AndAlso Not GoTo_RTG_exit Then '' Checks to see if the Low Limit error is triggered in the first 5 seconds.

          If _limitChecker.Buffer(0) = RtgLowLimitShutOffCheck.BelowRange Then
            SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
            _lowLimitError = True
            GoTo_RTG_exit = True
          End If
        End If

        If Not GoTo_RTG_exit Then
          ProgressBar1.Increment(1)
          ' ProgressBar2 moves only when elapsed time is a multiple of 10. Over 5, 10 and 15 s it
          ' therefore moves once, at 10.
          If _elapsedRTGTestTimeSeconds Mod 10 = 0 Then
            ProgressBar2.Increment(1)
          End If
        End If
      Else
        GoTo_RTG_exit = True
      End If

      '' < -END - The main code that is executed for each of the five 5 second intervals to read the resistance testing.

      Timer3.Stop()
      Debug.WriteLine("Total method running time: " + String.Format("{0:00}.{1:00}s", Timer3.Elapsed.Seconds, Timer3.Elapsed.Milliseconds / 10))
      If Not GoTo_RTG_exit Then                        ' <- Not ending, so take another reading
        ' The next tick is scheduled from this tick's own run time. A 1.2 s tick gives 5000 - 1200
        ' = 3800 ms, a run of 5 to 10 s gives 100 ms, and 10 s or more ends the test below.
        If Timer3.Elapsed.TotalSeconds < 10 Then
          If Timer3.Elapsed.TotalSeconds < 5 Then
            RTGTimer.Interval = CInt((5000) - Timer3.Elapsed.TotalMilliseconds) ' 5 seconds interval to allow for HFO to discharge before reading.
            Debug.WriteLine("Interval changed to: " & (RTGTimer.Interval / 1000) & " seconds")
            RTGTimer.Start()
          Else
            Const interval As Integer = 100  ' * Since we have gone over the 5 seconds in our Timer3, we want to try and make up for that.
            RTGTimer.Interval = interval
            Debug.WriteLine("Over run - Interval changed to: " & (interval / 1000) & " seconds")
            RTGTimer.Start()
          End If
        Else
          ' The overrun path ends the test itself. A _megResult of -9999 is handled as a low-limit
          ' trip, and any other value as a read failure.
          Discharge(_megTime)
          Debug.WriteLine("Meg Result: " & _megResult.ToString() & " --- exceeded the 5 second limit, but returned with the specified value")
          If _megResult = -9999 Then
            _lowLimitError = True
            If Not IsPractice Then
              Dim executionStatusCloseHV As eCaptureStatus = CType(_MCERun.CloseHVCommport(AssemblyLocation, IsPractice, True), eCaptureStatus)
            End If

            ' The reported time is _testsCompleted times five, so 3 readings give 15 seconds.
            LowLimitErrorMessage.Display(_selectedVoltage, (_testsCompleted * 5))
            SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
          Else
            Dim msg As String = MultiLang.Translate("Unable To Read Resistance")
            AddToTestText(msg)
            InformUser.Exception(msg, Nothing, MultiLang.Translate("Please Check MCE"))
          End If
          EnableMenus()
          EnableX(Me)
          If Not _testDone Then DisplayTestButton(True)

          _logTestCompleted = False
          ' A trip leaves _resToGroundMegResults unchanged. Otherwise the reading is stored, and
          ' corrected unless the user stopped the test.
          If Not _lowLimitError Then
            _resToGroundMegResults = _megResult
            If Not _userStopTest Then
              GetResCorrected(_rtgDisplayRowIndex, "")
            End If
          End If
          StandardTestCompleted()
        End If
      Else
        ' The finishing sequence, including the discharge and StandardTestCompleted, runs before
        ' the status handling below.
        ReadResistanceToGroundTestingFinished()
        If _tickExecutionStatus = eCaptureStatus.Fail Then
          InformUser.Exception(MultiLang.Translate("Unable To Read Resistance"), Nothing, MultiLang.Translate("Please Check MCE"))
          _resToGroundMegResults = 3
          _resDataStatus = 3
          _corrRes = 3
          StandardCorrResDataStatus = 3
        End If
        ' With a Complete status the last reading is stored even after a trip, and a trip sets the
        ' corrected-result codes to 2 and 1.
        If _tickExecutionStatus = eCaptureStatus.Complete Then
          If _lowLimitError Then
            SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
            If Not IsPractice Then
              Dim executionStatusCloseHV As eCaptureStatus = CType(_MCERun.CloseHVCommport(AssemblyLocation, IsPractice, True), eCaptureStatus)
            End If
            LowLimitErrorMessage.Display(_selectedVoltage, (_testsCompleted * 5))
          End If
          _resToGroundMegResults = _megResult
          If _lowLimitError Then
            _corrRes = 2
            StandardCorrResDataStatus = 1
          End If
        Else
          ' Every status other than Complete, Fail included, leads to the untested corrected
          ' values.
          GetUntestedResCorrected(_rtgDisplayRowIndex)
        End If

        EnableX(Me)
        _logTestCompleted = False
      End If
      ' Every path reaches this line except the two early returns. The user-stop return clears the
      ' flag itself, while the practice re-arm return leaves it set.
      _readingResistance = False
    End Sub

    ''' <summary>
    ''' Handles one finished reading, given its status and data quality. A limit failure, a failed
    ''' status or an MCE no-reply each end the test through NoDischarge. A good reading advances the
    ''' progress bars and, once _megTime is reached, runs the normal finish.
    ''' </summary>
    Private Sub HandleReadResistanceToGroundRead(executionStatus As eCaptureStatus, dataQuality As eDataQuality,
                                                 RawDataRes As Single,
                                                 outputVoltage As Single)

      _megResult = RawDataRes
      Dim hasReachedOneMinute As Boolean = False
      If _elapsedRTGTestTimeSeconds >= _megTime Then
        hasReachedOneMinute = True
        RTGTimer.Stop()
      End If
      ' The limit check comes before the status check, so an out-of-range value trips the test
      ' even when the read reported failure.
      If Not ResistanceLimitCheckPassed(RawDataRes) Then
        RTGTimer.Stop()
        hasReachedOneMinute = True
        NoDischarge()
        TestStartError(String.Empty, True, True, False)
        LowLimitErrorMessage.Display(_selectedVoltage)
        SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
      Else
        If executionStatus <> eCaptureStatus.Complete Then
          TestStartError(MultiLang.Translate("Unable To Read Resistance"), True, False, False)
          NoDischarge()
        Else
          'Handle MCE Stopped working
          If dataQuality = eDataQuality.NO_REPLY_MCE Then
            _PIMCENotRespond = True
            lblTestProgress.Visible = True
            lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", _elapsedRTGTestTimeSeconds)
            MsgBox(MultiLang.Translate("MCE Stopped Responding."),
                 MsgBoxStyle.OkOnly,
                 MultiLang.Translate("Test Stopped"))
            NoDischarge()
          Else

            ProgressBar1.Increment(1)
            If _elapsedRTGTestTimeSeconds Mod 10 = 0 Then
              ProgressBar2.Increment(1)
            End If

            If hasReachedOneMinute Then ReadResistanceToGroundTestingFinished()
          End If

        End If
      End If
    End Sub

    ''' <summary>
    ''' Has CheckValue produce the display text for _megResult at the selected voltage, logs that
    ''' text, then runs the final step.
    ''' </summary>
    Private Sub ReadResistanceToGroundTestingFinished()
      ProgressBar1.Visible = False
      lblIndvTests.Visible = False

      'End of test
      Dim displayText As String = String.Empty
      CheckValue(_resDataStatus, _belmemexMlocOverID_Res, _belmemexMlocTypeID_Res, _megResult, 0, False, _selectedVoltage, True, displayText, 0, GetBelmemexTechTypeId.ForPhaseToGround)
      AddToTestText(MultiLang.Translate("Measured Resistance = ") & displayText)
      ReadResistanceToGroundTestIsAbsolutelyFinished(displayText)
    End Sub

    ''' <summary>
    ''' Always discharges and calls StandardTestCompleted; the reading is stored and corrected
    ''' between them only when there is no low-limit error. With HVON_NO_RDGS, GetResCorrected
    ''' receives the display text; any other data quality uses GetUntestedResCorrected.
    ''' </summary>
    Private Sub ReadResistanceToGroundTestIsAbsolutelyFinished(Optional displayText As String = "")
      Discharge(_megTime)
      If Not _lowLimitError Then
        _resToGroundMegResults = _megResult

        If _dataQuality = eDataQuality.HVON_NO_RDGS Then
          'StandardCheck the low limit for all three readins as a group
          GetResCorrected(_rtgDisplayRowIndex, displayText)
        Else
          GetUntestedResCorrected(_rtgDisplayRowIndex) 'needed to display values
        End If
      End If

      StandardTestCompleted() 'moved from later so tags can be sent to MCE and display values can be stored based on inst lib tags
    End Sub

    ''' <summary>
    ''' Stops the timer, logs the switch-off and runs the de-energized check with twice MegTime, so
    ''' a 600 second test passes 1200.
    ''' </summary>
    Private Sub Discharge(MegTime As Integer)
      ProgressBar1.Visible = False
      lblIndvTests.Visible = False
      RTGTimer.Stop()
      AddToTestText(MultiLang.Translate("HV supply turned off - Monitoring voltage decay"))
      '************** Calling Delay after test  *****************
      Dim executionStatus As eCaptureStatus = CType(_MCERun.DeEnergizedCheck(1, AssemblyLocation, MegTime * 2, 0, "De-Energized Motor Check", IsPractice, True), eCaptureStatus)
    End Sub


    ''' <summary>
    ''' For non-practice runs this closes the HV comm port first. The final step it then calls still
    ''' runs Discharge.
    ''' </summary>
    Private Sub NoDischarge()
      ProgressBar1.Visible = False
      lblIndvTests.Visible = False
      RTGTimer.Stop()
      If Not IsPractice Then
        Dim executionStatus As eCaptureStatus = CType(_MCERun.CloseHVCommport(AssemblyLocation, IsPractice, True), eCaptureStatus)
      End If

      ReadResistanceToGroundTestIsAbsolutelyFinished("")

    End Sub
  End Class

End Namespace
