' Runs a polarization index insulation test on the tester reached through the late-bound MCERun
' object and turns its readings into DA and PI alarms. RunTest brings the supply up through
' StartHighVoltage. TimerRun then blocks, pausing 5 s before each ReadResistance call until
' continueTest is cleared. Each reading goes into row 0 of _data.TestResults, and PiDaAveraging
' writes a smoothed copy into row 1 at the same index. EndTest then takes ratios of row-1 cells
' for the DA ratio and polarization index and passes them to their alarm classes. All run state
' lives in the shared MceTestDataStore, so RunTest resets it before every run.
Option Explicit On
Imports System.Reflection
Imports C1.Win.C1Chart
Imports belmemex.util
Namespace belmemex.mce
Partial Public Class PolarizationIndexTest
    Inherits MceTestType

    Private WithEvents tmrTestTime As New Timer()
    ''' <summary>
    ''' Pause between readings in TimerRun, in milliseconds. The elapsed-time messages multiply the
    ''' reading count by a literal 5, which matches the 5000 set in the constructor.
    ''' </summary>
    Private _timerInterval As Integer
    ''' <summary>
    ''' Set only by RunTest. PiTestChart, SaveTest and the run steps read it, so they need RunTest
    ''' to have been called first.
    ''' </summary>
    Private _data As MceTestDataStore
    Private _refs As ReferenceObjects
    Private _teststatus As TestStatusUpdater
    Private chgroup_prm As Byte = 0
    ''' <summary>
    ''' Loop flag for TimerRun. RunTest sets it from MaxTests, and ReadResistance clears it on
    ''' completion, on a user stop or on a failed reading.
    ''' </summary>
    Private continueTest As Boolean = True
    Private _limitChecker As New MceBufferedLowLimitChecker
    ''' <summary>
    ''' Late-bound tester object handed in through RunTest. The supply, reading and de-energize
    ''' calls all go through it.
    ''' </summary>
    Private MCERun
    Private charting
    Private _alertAlarm

    ''' <summary>
    ''' Reads the chart straight from the data store, so it is only usable after RunTest has set
    ''' _data.
    ''' </summary>
    ReadOnly Property PiTestChart() As C1Chart
        Get
            Return _data.PiTestChart
        End Get
    End Property

    ''' <summary>
    ''' Fetches the "Charting" and "Alert Alarm" components by name once, for later use. The tester
    ''' and data store are not touched here; they arrive through RunTest.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects, ByRef testStatus As TestStatusUpdater)
        _refs = references
        _teststatus = testStatus
        charting = _refs.UI.getComponentRef("Charting")
        _alertAlarm = _refs.UI.getComponentRef("Alert Alarm")
        _timerInterval = 5000 'note: in milliseconds
        AddHandler tmrTestTime.Tick, AddressOf tmrTestTime_Tick
    End Sub

    ''' <summary>
    ''' Runs once after TimerRun returns. It reports why the run ended, adds the DA and PI alarms,
    ''' calls the tester's de-energize check and sets PIAllowSave last.
    ''' </summary>
    Private Sub EndTest()
        _limitChecker.ClearBuffer()
        Dim retval As Integer
        Dim msg1 As String
        Dim msg2 As String
        ' When fewer readings were taken than TestForHVReading, the corrected resistance is marked
        ' untested. Example: TestForHVReading 11 and a stop after 10 readings gives 9 < 11, so it
        ' is marked.
        If _data.TestsCompleted - 1 < _data.TestForHVReading Then
            Dim rcalc As New ResistanceCalculator(_data, _refs, MCERun, _teststatus)
            rcalc.GetUntestedResCorrected(_data.ResCorrLoc)
        End If

        If _data.UserStopTest Then
            ' Readings are 5 s apart, so the count times 5 gives elapsed seconds; 24 readings
            ' report 120 seconds.
            _teststatus.TestStatusUpdate(MultiLang.TranslateFormat("User Stopped at {0} seconds", _data.TestsCompleted * 5))
            msg1 = MultiLang.Translate("User Stopped")
            msg2 = MultiLang.TranslateFormat("User stopped test at {0} seconds", _data.TestsCompleted * 5)
        ElseIf _data.LowLimitError Then
        ElseIf _data.TestsCompleted >= _data.MaxTests Then
            _teststatus.TestStatusUpdate(MultiLang.Translate("Test Completed"))
            msg1 = MultiLang.Translate("Test Completed")
            msg2 = MultiLang.Translate("Test Completed")
        ElseIf _data.PIMCENotRespond Then
            msg1 = MultiLang.Translate("Test Stopped")
            msg2 = MultiLang.Translate("MCE Stopped Responding.")
            _teststatus.TestStatusUpdate(MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", _data.TestsCompleted * 5))
        Else
            msg1 = MultiLang.Translate("Test Stopped")
            msg2 = MultiLang.TranslateFormat("Test stopped early at {0} seconds", _data.TestsCompleted * 5)
        End If

        ' The DA ratio is only added when its status is 1 or the run stopped before 12 readings,
        ' the count that fills index 11, which is its numerator.
        If _data.DADataStatus = 1 Or _data.TestsCompleted < 12 Then
            CalcDARatio()
        End If
        ' The PI alarm is added on every path through EndTest, carrying either the ratio or the
        ' status code.
        CalcPIIndex()
        _teststatus.TestStatusUpdate(MultiLang.Translate("HV supply turned off - Monitoring voltage decay"))
        ' The ratios were already taken from stored readings, so they do not depend on this tester
        ' call.
        retval = MCERun.DeEnergizedCheck(1, _refs.Location, 1, 0, Missing.Value, _data.isPractice, False)

        If _data.TestsCompleted >= _data.MaxTests And _data.doAutoTest Then
            _teststatus.TestStatusUpdate(MultiLang.Translate("Test Completed"))
        End If
        If _data.LowLimitError Then
            LowLimitErrorMessage.Display(_data.DefVolt1, _data.TestsCompleted * 5)
        Else
        End If

        ' Lets pending window messages, such as the status updates above, be processed before
        ' PIAllowSave is set.
        Application.DoEvents()

        _data.PIAllowSave = True

    End Sub

    ''' <summary>
    ''' Blocks the caller. Each pass pauses first, so index k is read roughly (k + 1) * 5 s after
    ''' the supply is up. Because the pause comes before ReadResistance checks for a user stop, a
    ''' stop is noticed up to one interval late.
    ''' </summary>
    Private Sub TimerRun()
        While continueTest
            ClsUtil.pause(_timerInterval)
            If _data.TestsCompleted < _data.MaxTests And continueTest Then
                ReadResistance()
                ' Integer percentage of MaxTests done; 30 of 120 readings gives 25.
                Dim subTestProgress As Integer = CInt(_data.TestsCompleted / _data.MaxTests * 100)
                TestEvents.UpdateSubTestProgressChanged(subTestProgress)
                TestEvents.SubTestStatusUpdate(MultiLang.TranslateFormat("Reading Resistance: {0}% complete", subTestProgress))
            End If
        End While
        _teststatus.TestStatusUpdate(MultiLang.TranslateFormat("Read Resistance For {0} seconds", 5 + _data.TestsCompleted * 5))
    End Sub

    ''' <summary>
    ''' Reads one resistance per tick while the run is still going, with the same bookkeeping as
    ''' TimerRun.
    ''' </summary>
    Private Sub tmrTestTime_Tick(sender As Object, e As EventArgs) Handles tmrTestTime.Tick
        If continueTest Then
            ReadResistance()
        End If
    End Sub

    ''' <summary>
    ''' Warns about the connection, then calls DeEnergizedCheck, so a supply partly brought up by
    ''' StartHighVoltage goes through the same end call as a normal run.
    ''' </summary>
    Private Sub TestStartError()
        MsgBox(MultiLang.Translate("Please Check MCE Connection"), MsgBoxStyle.Exclamation, MultiLang.Translate("Unable To Set Supply Voltage"))
        MCERun.DeEnergizedCheck(1, _refs.Location, 1, 0, Missing.Value, _data.isPractice)
    End Sub

    Private Sub SetMeasuredResistancesToTripped()

        Dim lookup
        Dim alarmDispStr As String
        Dim alarmDispColor As Integer

        lookup = _alertAlarm.lookupException(DataStatus.Tripped, alarmDispColor)
        alarmDispStr = CStr(lookup)

        ' Both resistances are set to 5, and that number is copied into their status fields so
        ' value and status agree. The alarm text and colour come from the Tripped lookup above.
        _data.CorrRes = 5
        _data.Res = 5
        _data.CorrResDataStatus = CInt(_data.CorrRes)
        _data.ResDataStatus = CInt(_data.Res)
        AddAlertAlarm(_data.CorrRes, _data.belmemex_mloc_over_id_CorrRes, alarmDispStr, alarmDispColor, _data.CorrResDataStatus, _data.belmemex_mloc_type_id_CorrRes, 1)
    End Sub

    ''' <summary>
    ''' A failure in the late-bound lookup is shown through Debug.DisplayError and replaced by the
    ''' translated "Error", so callers get text rather than an exception. The colour it fills is
    ''' dropped.
    ''' </summary>
    Private Function LookupExceptionString(dataStatus As Integer) As String
        Try
            Dim colorStr As String = ""
            Return _alertAlarm.lookupException(dataStatus, colorStr)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return MultiLang.Translate("Error")
        End Try
    End Function

    ''' <summary>
    ''' With PIDataStatus 0, the index is smoothed row 1 at index 119 over index 11, about 600 s
    ''' over 60 s. Otherwise the status code itself is passed as text. Example: 2000 over 500 gives
    ''' "4". Cells the run never reached keep the value ReDim gave them.
    ''' </summary>
    Private Sub CalcPIIndex()
        Dim piStr As String
        If _data.PIDataStatus = 0 Then
            piStr = CStr(_data.TestResults(1, 119) / _data.TestResults(1, 11))
        Else
            piStr = CStr(_data.PIDataStatus)
        End If

        Dim alert As PolarizationIndexAlertAlarm = New PolarizationIndexAlertAlarm(_refs)
        alert.AddAlarm(_data, piStr)
    End Sub

    ''' <summary>
    ''' Same scheme as CalcPIIndex: with DADataStatus 0, the ratio is row 1 at index 11 over index
    ''' 5, about 60 s over 30 s; otherwise the status code is passed as text.
    ''' </summary>
    Private Sub CalcDARatio()
        Dim daStr As String
        If _data.DADataStatus = 0 Then
            daStr = CStr(_data.TestResults(1, 11) / _data.TestResults(1, 5))
        Else
            daStr = CStr(_data.DADataStatus)
        End If

        Dim alert As DAAlertAlarm = New DAAlertAlarm(_refs)
        alert.AddAlarm(_data, daStr)
    End Sub

    ''' <summary>
    ''' Writes row 1 at the current index from row 0: the raw value unless smoothing is on, else a
    ''' weighted average of the latest readings. Smoothing starts once a raw reading reaches 20000
    ''' and persists across readings, because PIAvgStarted lives in the data store.
    ''' </summary>
    Private Sub PiDaAveraging()
        Try
            'this performs a running average of the 0.1 minutes data - i.e. #120

            Dim Counter As Integer
            Dim Recent As Double
            Dim NextCounter As Integer
            Dim NextOldest As Integer
            Dim sum As Double
            Dim multiplier As Double
            Dim temp As Double
            Dim total As Double
            Dim ResInt As Double
            Dim ResStr As String
            Dim MaxRunAverageRecs As Double = 15
            Dim MinResAverage As Double = 20000
            Dim HighResValue As Double = 100
            sum = 0
            temp = _data.TestResults(0, _data.TestsCompleted)
            ResStr = CStr(_data.TestResults(0, _data.TestsCompleted))

            If CDbl(ResStr) >= MinResAverage Then
                _data.PIAvgStarted = True
            End If

            If _data.PIAvgStarted = True Then
                ' A raw reading of 100 or less clears the flag and count, but this pass continues:
                ' the count becomes 1 and row 1 gets that raw value. Later readings stay raw until
                ' one reaches 20000 again.
                If temp <= 100 Then
                    _data.PIAvgCount = 0
                    _data.PIAvgStarted = False
                End If
                ' Grows by one per reading while smoothing is on, up to 15. It never reaches back
                ' past the reading that started smoothing, so NextCounter stays at 0 or above.
                If _data.PIAvgCount < MaxRunAverageRecs Then _data.PIAvgCount += 1
                total = 0
                ' Integer used as a condition: at index 0 no average is taken and row 1 gets the
                ' raw value.
                If _data.TestsCompleted Then
                    NextOldest = _data.TestsCompleted - (_data.PIAvgCount - 1)
                    NextCounter = _data.TestsCompleted

                    Dim Tempint As Integer = 0
                    ' Walks back from the newest reading. The five newest get weight 1, the next
                    ' ones 0.9 down to 0.1 and the fifteenth 0.05, then the sum is divided by the
                    ' total weight. Example: seven readings give weights 1,1,1,1,1,0.9,0.8, total
                    ' 6.7.
                    For Counter = 1 To _data.PIAvgCount
                        Select Case Tempint
                            Case Is = 5
                                temp = 0.9 * _data.TestResults(0, NextCounter)
                                multiplier = 0.9
                            Case Is = 6
                                temp = 0.8 * _data.TestResults(0, NextCounter)
                                multiplier = 0.8
                            Case Is = 7
                                temp = 0.7 * _data.TestResults(0, NextCounter)
                                multiplier = 0.7
                            Case Is = 8
                                temp = 0.6 * _data.TestResults(0, NextCounter)
                                multiplier = 0.6
                            Case Is = 9
                                temp = 0.5 * _data.TestResults(0, NextCounter)
                                multiplier = 0.5
                            Case Is = 10
                                temp = 0.4 * _data.TestResults(0, NextCounter)
                                multiplier = 0.4
                            Case Is = 11
                                temp = 0.3 * _data.TestResults(0, NextCounter)
                                multiplier = 0.3
                            Case Is = 12
                                temp = 0.2 * _data.TestResults(0, NextCounter)
                                multiplier = 0.2
                            Case Is = 13
                                temp = 0.1 * _data.TestResults(0, NextCounter)
                                multiplier = 0.1
                            Case Is = 14
                                temp = 0.05 * _data.TestResults(0, NextCounter)
                                multiplier = 0.05
                            Case Else
                                temp = 1 * _data.TestResults(0, NextCounter)
                                multiplier = 1
                        End Select
                        sum = sum + temp
                        total = total + multiplier
                        NextCounter = NextCounter - 1
                        Tempint = Tempint + 1
                    Next

                    sum = sum / total
                    temp = sum
                    ResStr = CStr(temp)

                End If
            End If
            ' The smoothed and raw cases both end here, converted to Single.
            _data.TestResults(1, _data.TestsCompleted) = CSng(ResStr)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The PI run: the supply at data.DefVolt1, then a reading every 5 s (TimerRun) until
    ''' data.MaxTests readings are in, the user stops or the tester stops answering; EndTest works
    ''' out DA and PI. The result carries the polarization index.
    ''' </summary>
    Public Overrides Function RunTest(ByRef data As MceTestDataStore, ByRef mceRun As Object) As TestResult
        _data = data
        MCERun = mceRun
        ' At least 120 columns, so indexes 119, 11 and 5 used by the ratio methods exist even with
        ' a smaller MaxTests; MaxTests 60 still gives columns 0 to 119.
        ReDim _data.TestResults(1, Math.Max(_data.MaxTests, 120) - 1)
        ' These counters and flags live in the shared data store, so without this reset a second
        ' run would inherit the smoothing state and failure flag of the last one.
        _data.TestsCompleted = 0
        _data.PIAvgCount = 0
        _data.PIAvgStarted = False
        _data.PIMCENotRespond = False
        _data.PIDataStatus = DataStatus.CompletedTest
        _data.DADataStatus = DataStatus.CompletedTest
        Dim result As New TestResult(Me, MultiLang.Translate("Polarization Index"), "PI", 1, 4, Nothing, "", "", _data.BelmemexAssetSectionId)
        If Not StartHighVoltage() Then
            TestStartError()
            result.TestSuccess = False
            Return result
        End If
        ' With MaxTests 0 the loop in TimerRun never runs, and EndTest follows at once.
        continueTest = _data.MaxTests > 0
        TimerRun()
        EndTest()
        ' Read from the data store after EndTest has passed the PI string to
        ' PolarizationIndexAlertAlarm.
        result.n = _data.FinalPolarIndex
        ' Completion or a low-limit error counts as success here. Only a user stop or a tester
        ' that stopped answering fails the run.
        result.TestSuccess = Not _data.UserStopTest AndAlso Not _data.PIMCENotRespond
        Return result
    End Function

    ''' <summary>Opens the high-voltage port, sets the measuring function and ramps the supply to data.DefVolt1 within tolerance.</summary>
    Private Function StartHighVoltage() As Boolean
        ' Practice runs skip every hardware call and count as started.
        If _data.isPractice Then Return True
        Dim quality As Short = 0
        Dim status As Integer = MCERun.OpenHVCommport(CShort(1), _data.Location, _data.isPractice)
        ' Each step runs only if the one before returned STATUS_NOERROR, so the first failing
        ' status carries through. The supply is set to 0 before being switched on, and only then
        ' ramped to DefVolt1.
        If status = MCEExecutionStatus.STATUS_NOERROR Then status = MCERun.SetFunction("02", _data.Location, _data.isPractice)
        If status = MCEExecutionStatus.STATUS_NOERROR Then status = MCERun.SetUISOWithRamping(CShort(0), _data.Location, _data.isPractice)
        If status = MCEExecutionStatus.STATUS_NOERROR Then status = MCERun.SetHVPowerSupplyOn(_data.Location, _data.isPractice)
        If status = MCEExecutionStatus.STATUS_NOERROR Then status = MCERun.SetUISOWithRamping(CShort(_data.DefVolt1), _data.Location, _data.isPractice)
        If status = MCEExecutionStatus.STATUS_NOERROR Then status = MCERun.HVPowerToleranceCheck(CShort(_data.DefVolt1), quality, _data.Location, _data.isPractice)
        ' quality is filled by reference in the tolerance check and must also be HVON_NO_RDGS.
        Return status = MCEExecutionStatus.STATUS_NOERROR AndAlso quality = eDataQuality.HVON_NO_RDGS
    End Function

    ''' <summary>One PI reading: kept raw (row 0) and smoothed (row 1); the run stops when all are in or on a stop or no answer.</summary>
    Private Sub ReadResistance()
        ' Checked before reading, so a stopped pass stores and counts nothing.
        If _data.UserStopTest Then
            continueTest = False
            Exit Sub
        End If
        Dim reading As Single
        If _data.isPractice Then
            ' Practice mode stores a fixed value instead of asking the tester.
            reading = einvalidReadingNumber.PracticeModeResValue
        Else
            Dim quality As Short = 0
            Dim status As Integer = MCERun.ReadResistance(quality, reading, _data.Location, _data.isPractice)
            ' A failed call or the invalid-read marker ends the run without counting a reading. It
            ' sets PI and DA to NotTested, the statuses EndTest's ratio methods check.
            If status <> MCEExecutionStatus.STATUS_NOERROR OrElse reading = einvalidReadingNumber.einvalidRead Then
                _data.PIMCENotRespond = True
                _data.PIDataStatus = DataStatus.NotTested
                _data.DADataStatus = DataStatus.NotTested
                continueTest = False
                Exit Sub
            End If
        End If
        ' The raw value goes in before PiDaAveraging, which reads this same cell at the not yet
        ' advanced index; the count moves on only afterwards.
        _data.TestResults(0, _data.TestsCompleted) = reading
        PiDaAveraging()
        _data.TestsCompleted += 1
        If _data.TestsCompleted >= _data.MaxTests Then continueTest = False
    End Sub

    ''' <summary>
    ''' Builds a new AlarmDetection per call and passes every argument through, including the
    ''' by-reference text, colour and status.
    ''' </summary>
    Private Sub AddAlertAlarm(ByVal RawData As Single, ByRef belmemex_mloc_over_id As Integer, ByRef DisplayText As String, ByRef DisplayColor As Integer,
                              ByVal DataStatus As Integer, ByVal BelmeMexMlocTypeID As Integer, Optional ByRef LCStatus As Integer = 0)
        Dim detection As New AlarmDetection(_refs)
        detection.AddAlertAlarm(_data, RawData, belmemex_mloc_over_id, DisplayText, DisplayColor, DataStatus, BelmeMexMlocTypeID, LCStatus)
    End Sub

    ''' <summary>
    ''' Saves both rows of TestResults with the reading count, using the references captured by the
    ''' constructor.
    ''' </summary>
    Public Overrides Function SaveTest(ByRef references As ReferenceObjects) As Boolean
        Dim savemce As New ClsSaveMCEData(_refs)
        savemce.setParentForm = _data
        Return savemce.SavePIDATest(_data.TestResults, _data.TestsCompleted, Nothing)
    End Function

    ''' <summary>
    ''' Backs the same _teststatus field that EndTest writes to directly, so setting it redirects
    ''' both the sub-test progress from TimerRun and the main status lines.
    ''' </summary>
    Public Overrides Property TestEvents As TestStatusUpdater
        Get
            Return _teststatus
        End Get
        Set(value As TestStatusUpdater)
            _teststatus = value
        End Set
    End Property


End Class
End Namespace
