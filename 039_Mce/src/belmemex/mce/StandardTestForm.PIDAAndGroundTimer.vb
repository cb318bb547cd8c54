' Runs a timed resistance-to-ground test on this form and derives polarization index and
' dielectric-absorption results from its stored readings. The form's timer handler stops its
' timer, takes one reading through _MCERun, checks for stop, time-limit, no-response and low-limit
' conditions, then restarts the timer or finalizes the result. Readings accumulate in
' _TestResults, indexed by _TestsCompleted. PiDaAveraging fills an averaged row, and CalcDARatio
' and CalcPIIndex divide fixed columns of that row. The read-only PIDA properties expose the
' resulting state, and the grid helpers toggle retest controls and row highlighting on the active
' sheet.
Imports Mce.belmemex.util.FastColoredTextBoxNS
Imports ZenroLin
Imports ZenroLin.Simplified
Imports belmemex.BelmemexData
Imports belmemex.util
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread

Namespace belmemex.mce
Partial Public Class StandardTestForm
    Inherits Form
    Implements IFormStackable

#Region "Data Fields"
    'Properties used by the belmemexForm

#End Region

    'Added for BelmemexForm Interface
#Region "BelmemexForm Interface"
    ''' <summary>
    ''' Each PIDA property returns a form field as it stands, so callers see whatever the last test
    ''' step left there.
    ''' </summary>
    Public ReadOnly Property PIDAAssetSiteId As String
        Get
            Return _assetOrgSite
        End Get
    End Property

    Public ReadOnly Property PIDAAssetUUID As String
        Get
            Return _assetUUID
        End Get
    End Property

    Public ReadOnly Property PIDAGMTDateTime As String
        Get
            Return _piGMTDateTime
        End Get
    End Property

    Public ReadOnly Property PIDADisplayDateTime As String
        Get
            Return _piDisplayDateTime
        End Get
    End Property

    Public ReadOnly Property PIDABelmemexAssetSectionID As Integer
        Get
            Return _belmemexAssetSectionId
        End Get
    End Property

    Public ReadOnly Property PIDABelmemexTechClassName As String
        Get
            Return _belmemexTechClassName
        End Get
    End Property

    ''' <summary>
    ''' Returns a constant rather than a stored field, so it does not change with the selected
    ''' asset.
    ''' </summary>
    Public ReadOnly Property PIDABelmemexTechClassID As Integer
        Get
            Return 1
        End Get
    End Property

    ''' <summary>
    ''' Also a constant, independent of any test state.
    ''' </summary>
    Public ReadOnly Property PIDATestTypeID As Integer
        Get
            Return 2
        End Get
    End Property

    Public ReadOnly Property PIDAUnitID As String
        Get
            Return _UnitID
        End Get
    End Property

    Public ReadOnly Property PIDAIsBaseline As Boolean
        Get
            Return _PIIsBaseline
        End Get
    End Property

    Public ReadOnly Property PIDAAgentName As String
        Get
            Return _agentName
        End Get
    End Property

    Public ReadOnly Property PIDA_PIDataStatus As Integer
        Get
            Return _PIDataStatus
        End Get
    End Property

    Public ReadOnly Property PIDA_DADataStatus As Integer
        Get
            Return _DADataStatus
        End Get
    End Property

    Public ReadOnly Property PIDATestVoltage As Integer
        Get
            Return _selectedVoltage
        End Get
    End Property

    Public ReadOnly Property PIDA_DALCStatus As Integer
        Get
            Return _DALCStatus
        End Get
    End Property

    Public ReadOnly Property PIDA_PILCStatus As Integer
        Get
            Return _PILCStatus
        End Get
    End Property

    Public ReadOnly Property PIDAFinalPolarIndex As String
        Get
            Return _FinalPolarIndex
        End Get
    End Property

    Public ReadOnly Property PIDAFinalDARatio As String
        Get
            Return _FinalDARatio
        End Get
    End Property

    Public ReadOnly Property PIDABaselineExists As Boolean
        Get
            Return _PIBaseLineExists
        End Get
    End Property

    Public ReadOnly Property PIDABaslineGMTDateTime As String
        Get
            Return _PIBaselineDateTime
        End Get
    End Property
#End Region

#Region "RTG Test"
#End Region

#Region "RTG Test Timer"
    ''' <summary>
    ''' Each tick hands the work to ReadResistance; this handler does no timing of its own.
    ''' </summary>
    Private Sub tmrTestTime_Tick(sender As Object, e As EventArgs) Handles tmrTestTime.Tick
        ReadResistance()
    End Sub

#Region "Timer Contributed Test Methods"
    ''' <summary>
    ''' Called when the supply voltage could not be set. It warns the user, then runs the
    ''' de-energized check and restores the idle UI so a retest can start.
    ''' </summary>
    Private Sub TestStartError()
        MsgBox(MultiLang.Translate("Please Check MCE Connection"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MultiLang.Translate("Unable To Set Supply Voltage"))
        ' Passes the practice flag from the active selection, so practice sessions go through the
        ' same check call.
        _MCERun.DeEnergizedCheck(1,
                                 AssemblyLocation,
                                 1,
                                 0,
                                     "De-Energized Motor Check",
                                 UI.ActiveSelection.isPractice,
                                 True)
        Cursor = Cursors.Default
        DisplayStopTestButton(False)
        EnableRetestButtons()
        _logTestCompleted = False
    End Sub

    ''' <summary>
    ''' Returns True only when the user has asked to stop, after it has already discharged and
    ''' completed the test, so callers must not take further readings.
    ''' </summary>
    Private Function UserStoppedTest() As Boolean
        If _userStopTest Then
            AddToTestText(MultiLang.Translate("Test Exit Requested"))
            Debug.WriteLine("Test Exit Requested")
            Discharge(_megTime)

            If Not _lowLimitError Then
                ' _Res takes the last raw reading. Correction is skipped on this path because the
                ' stop flag is already set.
                _Res = _megResult
                If Not _userStopTest Then
                    GetResCorrected(_rtgDisplayRowIndex)
                End If
            End If
            StandardTestCompleted()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Timer-driven step of the resistance-to-ground test. Each call takes at most one reading and
    ''' then either re-arms RTGTimer or finishes the test, so readings never overlap.
    ''' </summary>
    Private Sub ReadResistanceToGround2(sender As Object, e As EventArgs)
        ' The timer is stopped first so a slow hardware call cannot trigger another tick while
        ' this one is still running.
        RTGTimer.Stop()
        Dim iterationStopwatch As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()
        Debug.WriteLine("==================================================> Tick Count: " & _tickCount.ToString())
        Debug.WriteLine("Timer Stopped at: " & DateTime.Now)
        Dim stopCurrentTest = False
        '----------------------------close HV Power comport and leave ------------------
        Dim testSvMeasured As Single
        Dim testCcMeasured As Single
        Dim tickExecutionStatus As eCaptureStatus
        ' Only the first tick raises and verifies the high voltage. Any DataQuality other than 2
        ' afterwards stops the test before any reading is taken.
        If _tickCount = 0 Then
            Dim tickSetVoltageWatch As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew()

            Debug.Info("Starting High Voltage Tolerance Check")
            tickExecutionStatus = _MCERun.HVPowerToleranceCheck(_selectedVoltage, DataQuality, AssemblyLocation, UI.ActiveSelection.isPractice)

            tickSetVoltageWatch.Stop()
            Debug.WriteLine("Duration of HVPowerToleranceCheck: " & String.Format("{0:00}.{1:00}s", tickSetVoltageWatch.Elapsed.Seconds, tickSetVoltageWatch.Elapsed.Milliseconds / 10))

            If DataQuality <> 2 Then
                Debug.WriteLine("--- UNABLE TO SET SUPPLY VOLTAGE ---")
                stopCurrentTest = True
            End If
        End If
        ' Elapsed time grows by the interval that preceded this tick. With the five-second cadence
        ' set below, each tick adds about 5 seconds.
        _tickCount += 1
        testSvMeasured = 0
        testCcMeasured = 0
        '----------------------------
        '---make first read-------------
        _elapsedRTGTestTimeSeconds += (RTGTimer.Interval / 1000)  'RTGTimer.Interval is expressed in milliseconds

        ' A stop request is finalized inside UserStoppedTest. The flag set here only keeps the
        ' rest of this tick from reading or re-arming.
        If UserStoppedTest() Then
            stopCurrentTest = True
        End If
        ' In practice mode no reading is taken. Ticks only advance the clock until _megTime is
        ' reached or the test is stopped.
        If IsPractice Then
            If (_elapsedRTGTestTimeSeconds >= _megTime) OrElse stopCurrentTest Then
                stopCurrentTest = True
            Else
                RTGTimer.Start()
                Exit Sub
            End If
        End If
        ' A reading is attempted only if the previous read completed. Any other stored status
        ' falls to the Else branch and ends the test.
        If _tickExecutionStatus = eCaptureStatus.Capture_Completed AndAlso Not stopCurrentTest Then
            Debug.WriteLine($"Tick ExecutionStatus: {_tickExecutionStatus}")

            ' The first read uses the initialize mode. The mode is then coerced to terminal, so
            ' every later tick reads in terminal mode.
            DataQuality = _readMode
            'Coerce the ReadMode states if not equal to the set terminal
            If (_readMode = eContinuousReadMode.ContinuousReadInitialize) Then _readMode = eContinuousReadMode.ContinuousReadTerminal

            ' Marked running before the call so the status never shows completed while a read is
            ' in progress.
            _tickExecutionStatus = eCaptureStatus.MCERunning

            Dim tickReadResistanceWatch As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew
            Debug.WriteLine("About to read resistance...")
            ' Each successful call increments _TestsCompleted, which is the column index that
            ' later averaging and ratio steps use.
            _tickExecutionStatus = _MCERun.ReadResistancePlus(DataQuality, testSvMeasured, testCcMeasured, AssemblyLocation, IsPractice)

            tickReadResistanceWatch.Stop()
            Debug.WriteLine("Duration of ReadResistancePlus: " & String.Format("{0:00}.{1:00}s", tickReadResistanceWatch.Elapsed.Seconds, tickReadResistanceWatch.Elapsed.Milliseconds / 10))

            '-----------------finished first read------------------
            _TestsCompleted += 1
            _megResult = testSvMeasured
            Debug.WriteLine("RawDataRes was: " & testSvMeasured.ToString())

            ' Reaching _megTime ends the test after this reading. The checks below are skipped
            ' because they all require stopCurrentTest to be False.
            If _elapsedRTGTestTimeSeconds >= _megTime Then
                Debug.WriteLine("Elapsed test time has gone beyond " & _megTime & " seconds. Test complete!")
                stopCurrentTest = True
            End If
            ' A read that did not complete ends the test, and no failure values are written here.
            ' A DataQuality of 4 instead writes failure values and warns the user.
            If _tickExecutionStatus <> eCaptureStatus.Capture_Completed AndAlso Not stopCurrentTest Then
                Debug.WriteLine("Execution status was not complete, MCE No Response Error occurred")
                ProgressBar1.Visible = False 'hides progress bar & label
                lblIndvTests.Visible = False
                stopCurrentTest = True 'created to end timer that updates progressbar & raises HV
            ElseIf (DataQuality = 4) AndAlso Not stopCurrentTest Then
                _Res = 3
                _ResDataStatus = 1
                _CorrRes = 3 'Set to failure
                StandardCorrResDataStatus = 1
                _PIMCENotRespond = True 'Sets to True for final display of failed
                lblTestProgress.Visible = True
                lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", _elapsedRTGTestTimeSeconds)
                MsgBox(MultiLang.Translate("MCE Stopped Responding."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Stopped"))
                ProgressBar1.Visible = False 'hides progress bar & label
                lblIndvTests.Visible = False
                stopCurrentTest = True 'created to end timer that updates progressbar & raises HV
            End If

            ' A failed limit check marks the row tripped and sets _lowLimitError, which later
            ' skips correction and forces the tripped corrected status.
            If Not ResistanceLimitCheckPassed(testSvMeasured) AndAlso Not stopCurrentTest Then
                Debug.WriteLine("!!! Failed the ResistanceLimitCheckPassed()")
                SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
                _lowLimitError = True
                stopCurrentTest = True
            End If

            '''check filter--> filter here needed no averaging
            '''end check filter
            If _TestsCompleted = 1 AndAlso Not stopCurrentTest Then
                ' Only the first completed reading is checked against the buffered below-range
                ' classification from _limitChecker.
                If _limitChecker.Buffer(0) = RtgLowLimitShutOffCheck.BelowRange Then
                    SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
                    _lowLimitError = True
                    stopCurrentTest = True
                End If
            End If

            If Not stopCurrentTest Then
                ProgressBar1.Increment(1)
                ' ProgressBar2 steps only when elapsed seconds are an exact multiple of 10. For
                ' example, it steps at 10 and 20 but not at 15.
                If _elapsedRTGTestTimeSeconds Mod 10 = 0 Then 'individual progressbar--only visible for every 10 seconds of test time
                    ProgressBar2.Increment(1)
                End If
            End If
        Else
            stopCurrentTest = True
            '''call trip here for a nonresponsive MCE
        End If

        iterationStopwatch.Stop()
        Debug.WriteLine("Total method running time: " & String.Format("{0:00}.{1:00}s", iterationStopwatch.Elapsed.Seconds, iterationStopwatch.Elapsed.Milliseconds / 10))

        ' To keep a five-second cadence, the next interval is 5000 ms minus this call's running
        ' time. For example, a 1.2 s iteration gives an interval of 3800 ms.
        If Not stopCurrentTest Then
            If iterationStopwatch.Elapsed.TotalSeconds < 5 Then
                RTGTimer.Interval = 5000 - iterationStopwatch.Elapsed.TotalMilliseconds
                Debug.WriteLine("Interval changed to: " & (RTGTimer.Interval / 1000) & " seconds")
                RTGTimer.Start()
            Else
                ' When an iteration took 5 s or more, the test is ended here instead of re-arming,
                ' and this branch finalizes on its own.
                Discharge(_megTime)
                Debug.WriteLine("Meg Result: " & _megResult & " --- exceeded the 5 second limit, but returned with the specified value")
                ' A result of -9999 is handled as a low-limit trip. Any other value is reported as
                ' an unreadable resistance.
                If _megResult = -9999 Then
                    _lowLimitError = True

                    If Not IsPractice Then
                        _MCERun.CloseHVCommport(AssemblyLocation, IsPractice, True)
                    End If
                    ' The duration passed is five times the completed reads, matching the
                    ' five-second cadence.
                    LowLimitErrorMessage.Display(_selectedVoltage, _TestsCompleted * 5)
                    SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
                Else
                    Dim message = MultiLang.Translate("Unable To Read Resistance")
                    AddToTestText(message)
                    InformUser.Exception(message, Nothing, MultiLang.Translate("Please Check MCE"))
                End If

                ' Controls are re-enabled before the result is finalized, and the Exit below skips
                ' the normal finishing path.
                Call ClsUtil.EnableX(Me)

                If Not _testDone Then
                    DisplayTestButton(True)
                End If

                _logTestCompleted = False
                If Not _lowLimitError Then
                    _Res = _megResult
                    If Not _userStopTest Then
                        GetResCorrected(_rtgDisplayRowIndex)
                    End If
                End If
                StandardTestCompleted()
            End If
            Exit Sub
        End If

        ' Normal finish: the status left by the last read decides which result values and
        ' correction path are used.
        ReadResistanceToGroundTestingFinished()

        If _tickExecutionStatus = eCaptureStatus.MCENotResponding Then
            InformUser.Exception(MultiLang.Translate("Unable To Read Resistance"), Nothing, MultiLang.Translate("Please Check MCE"))
            _Res = 3
            _ResDataStatus = 3
            _CorrRes = 3
            StandardCorrResDataStatus = 3
        End If
        ' When DataQuality is 2, the measured correction is used. Otherwise the untested
        ' correction is used. A low-limit error then overrides the corrected status to tripped.
        If _tickExecutionStatus = eCaptureStatus.Capture_Completed Then
            If _lowLimitError Then
                SetMeasuredResistancesToTripped(_rtgDisplayRowIndex)
                If Not IsPractice Then
                    _MCERun.CloseHVCommport(AssemblyLocation, IsPractice, True)
                End If
                LowLimitErrorMessage.Display(_selectedVoltage, _TestsCompleted * 5)
            End If
            _Res = _megResult

            If Not _userStopTest Then
                If DataQuality = 2 Then
                    GetResCorrected(_rtgDisplayRowIndex)
                Else
                    GetUntestedResCorrected(_rtgDisplayRowIndex)
                End If
            End If
            If _lowLimitError Then
                _CorrRes = 2
                StandardCorrResDataStatus = 1
            End If
        Else
            ' Any status other than completed, including not responding, goes through the untested
            ' correction.
            GetUntestedResCorrected(_rtgDisplayRowIndex)
        End If

        Call ClsUtil.EnableX(Me)
        _logTestCompleted = False
    End Sub
#End Region

#End Region

#Region "PI Functions"
    ''' <summary>
    ''' Writes the current _Res into grid column 1 of the given row and records a tripped alert with
    ''' the looked-up exception text. Callers set _Res before calling when they want a specific
    ''' value shown.
    ''' </summary>
    Private Sub SetMeasuredResistancesToTripped(ByVal cellRow As Integer)
        Dim lookupStatus As Integer
        ' lookupStatus is filled by the lookup and passed on unchanged to AddAlertAlarm.
        Dim exception As String = _AA.lookupException(DataStatus.Tripped, lookupStatus)
        _CorrRes = 2
        StandardCorrResDataStatus = 1
        StandardBelmemexMlocOverIdCorrRes = 2
        _ResDataStatus = 0
        DataGrid.ActiveSheet.Cells(cellRow, 1).Text = _Res
        AddAlertAlarm(_Res, _belmemexMlocOverID_Res, exception, lookupStatus, _ResDataStatus, _belmemexMlocTypeID_Res, 1)
    End Sub

    ''' <summary>
    ''' Any exception during the lookup is reported and turned into the translated "Error" text, so
    ''' callers always get a string back.
    ''' </summary>
    Private Function LookupExceptionString(dataStatus As Integer) As String
        Try
            Dim value As String = ""
            Return _AA.lookupException(dataStatus, value)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return MultiLang.Translate("Error")
        End Try
    End Function

    ''' <summary>
    ''' The ratio uses columns 11 and 5 of the averaged row 1. It is formatted to three decimals, so
    ''' 1.5 becomes "1.500".
    ''' </summary>
    Private Sub CalcDARatio()
        Const n As Integer = 1
        If _DADataStatus = DataStatus.CompletedTest Then
            Dim temp As Single = _TestResults(n, 11) / _TestResults(n, 5)
            _FinalDARatio = temp.ToString("###0.000")
            _MCERun.LogDA(_FinalDARatio, -1, -1, _FinalDARatio, AssemblyLocation, UI.ActiveSelection.isPractice)
        Else
            ' When the DA status is not completed, the status number itself becomes the result
            ' text passed to the alert.
            _FinalDARatio = _DADataStatus
        End If
        AddDAAlertAlarm(_FinalDARatio)
    End Sub

    ''' <summary>
    ''' The PI ratio uses columns 119 and 11 of averaged row 1. It is logged only when the PI status
    ''' is completed.
    ''' </summary>
    Private Sub CalcPIIndex()
        'Get X1000 value of final PI
        Const n As Integer = 1

        'Start the calculation
        If _PIDataStatus = DataStatus.CompletedTest Then
            Dim temp As Single = _TestResults(n, 119) / _TestResults(n, 11)
            _FinalPolarIndex = ResolutionFormatter.FormatValueForResolution(temp, 56, 3, -1, 3)
            _MCERun.LogPI(_FinalPolarIndex, -1, -1, _FinalPolarIndex, AssemblyLocation, UI.ActiveSelection.isPractice)
        Else
            _FinalPolarIndex = _PIDataStatus
        End If
        ' These status changes come after _FinalPolarIndex is set, so they affect _PIDataStatus
        ' but not the text passed to AddPIAlertAlarm.
        If _TestsCompleted < _MaxTests And _DADataStatus = DataStatus.Overranged Then
            _PIDataStatus = DataStatus.Overranged
        End If
        If _TestsCompleted >= _MaxTests And _DADataStatus = DataStatus.Overranged Then
            If _lowLimitError Then
                _PIDataStatus = DataStatus.Overranged
            End If
        End If
        AddPIAlertAlarm(_FinalPolarIndex)
    End Sub

    ''' <summary>
    ''' Writes the averaged value for the current reading into _TestResults row 1, taken from raw
    ''' row 0. Averaging starts once a reading reaches dblStart and stops when one drops to
    ''' dblThreshold or below.
    ''' </summary>
    Private Sub PiDaAveraging()
        On Error GoTo ErrHandler
        Dim dblAvgRes As Double
        Dim dblMedianRes As Double
        Dim dblStart As Double
        Dim dblThreshold As Double
        Dim strAvg As String

        Dim n As Integer
        Dim last As Integer
        Dim [Type] As Integer
        Dim i As Integer
        Dim iSetCount As Double
        ' Both limits are in the same units as the raw readings in row 0.
        dblStart = 20000
        dblThreshold = 100

        'Must reset to zero each call
        dblAvgRes = 0
        ' The raw latest reading is the default, so row 1 copies row 0 until averaging starts.
        dblMedianRes = _TestResults(0, _TestsCompleted)
        strAvg = _TestResults(0, _TestsCompleted)

        If strAvg >= dblStart Then
            _PIAvgStarted = True
        End If

        If _PIAvgStarted Then
            ' Determine Number of Samples
            If dblMedianRes <= dblThreshold Then
                _PIAvgCount = 0
                _PIAvgStarted = False
            End If
            ' The sample window grows by one per call, up to 15 readings, counted back from the
            ' newest.
            If _PIAvgCount < 15 Then
                _PIAvgCount += 1
            End If
            iSetCount = 0
            If _TestsCompleted <> 0 Then
                last = _TestsCompleted - (_PIAvgCount - 1)
                n = _TestsCompleted
                [Type] = 0
                ' The newest five readings weigh 1. Older ones weigh 0.9 down to 0.1, then 0.05.
                ' For example, with a count of 7 the weights sum to 6.7, so readings of 100 each
                ' average to 670/6.7 = 100.
                For i = 1 To _PIAvgCount
                    Select Case [Type]
                        Case 5
                            dblMedianRes = 0.9 * _TestResults(0, n)
                            iSetCount += 0.9
                        Case 6
                            dblMedianRes = 0.8 * _TestResults(0, n)
                            iSetCount += 0.8
                        Case 7
                            dblMedianRes = 0.7 * _TestResults(0, n)
                            iSetCount += 0.7
                        Case 8
                            dblMedianRes = 0.6 * _TestResults(0, n)
                            iSetCount += 0.6
                        Case 9
                            dblMedianRes = 0.5 * _TestResults(0, n)
                            iSetCount += 0.5
                        Case 10
                            dblMedianRes = 0.4 * _TestResults(0, n)
                            iSetCount += 0.4
                        Case 11
                            dblMedianRes = 0.3 * _TestResults(0, n)
                            iSetCount += 0.3
                        Case 12
                            dblMedianRes = 0.2 * _TestResults(0, n)
                            iSetCount += 0.2
                        Case 13
                            dblMedianRes = 0.1 * _TestResults(0, n)
                            iSetCount += 0.1
                        Case 14
                            dblMedianRes = 0.05 * _TestResults(0, n)
                            iSetCount += 0.05
                        Case Else
                            dblMedianRes = 1 * _TestResults(0, n)
                            iSetCount += 1
                    End Select
                    dblAvgRes = dblAvgRes + dblMedianRes
                    n = n - 1
                    [Type] += 1
                Next
                ' Dividing by the weight sum, not by the count, keeps the result on the readings'
                ' scale.
                dblAvgRes = dblAvgRes / iSetCount
                dblMedianRes = dblAvgRes
                strAvg = dblMedianRes
            End If
        End If
        ' When _TestsCompleted is 0, or averaging has not started, the raw value is stored
        ' unchanged.
        _TestResults(1, _TestsCompleted) = strAvg

        Exit Sub
' Any runtime error exits without writing row 1, so that column keeps its previous value.
ErrHandler:
        Dim temp = Err.Number

        Exit Sub
        Resume
    End Sub
#End Region

#Region "MCE Timer Meg Test"
    ''' <summary>
    ''' Hides grid column 3 and marks the form as in test. Controls are disabled only after the form
    ''' has loaded.
    ''' </summary>
    Public Sub DissableRetestButtons()
        'This procedure disables retest buttons for BOTH sessions.
        _inTest = True 'added 7-13-15 for issue 8688
        Me.DataGrid.ActiveSheet.Columns(3).Visible = False
        If _isLoaded Then Call ClsUtil.DisableX(Me)
    End Sub

    ''' <summary>
    ''' The reverse of DissableRetestButtons, but controls are re-enabled unconditionally.
    ''' </summary>
    Public Sub EnableRetestButtons()
        'This procedure enables retest buttons for BOTH sessions.
        _inTest = False 'added 7-13-15 for issue 8688
        Me.DataGrid.ActiveSheet.Columns(3).Visible = True
        Call ClsUtil.EnableX(Me)
    End Sub

    ''' <summary>
    ''' Setting ActiveRowIndex moves the sheet's active row as a side effect of highlighting.
    ''' </summary>
    Private Sub HighLightRow(ByVal row As Integer)
        With Me.DataGrid.ActiveSheet
            .ActiveRowIndex = row
            .ActiveRow.BackColor = Color.LightSteelBlue
        End With
    End Sub

    Private Sub DeHighLightRow(ByVal row As Integer)
        With Me.DataGrid.ActiveSheet
            .ActiveRowIndex = row
            ' Only the hue is compared, so any color with LightSteelBlue's hue is reset to white.
            ' This also moves the active row.
            If .ActiveRow.BackColor.GetHue = Color.LightSteelBlue.GetHue Then
                .ActiveRow.BackColor = Color.White
            End If
        End With
    End Sub

    ''' <summary>
    ''' Leaves the last row active because each call makes its row the active one.
    ''' </summary>
    Private Sub DeHighLightAllRows()
        With Me.DataGrid.ActiveSheet
            For i As Integer = 0 To .RowCount - 1
                Call DeHighLightRow(i)
            Next i
        End With
    End Sub

#End Region

End Class
End Namespace
