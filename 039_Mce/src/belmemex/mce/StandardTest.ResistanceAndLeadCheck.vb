' Runs a timed insulation-resistance measurement and a lead-impedance check on a high-voltage
' tester through _MCERun, reporting progress in the status text, progress bars and data grid.
' GetResistance opens the HV port, ramps the supply to _selectedVoltage and holds it for MegTime
' seconds while polling resistance. It then saves the final reading through CheckValue, runs a
' de-energize check and closes the port. Setup and read failures report through TestStartError,
' which also de-energizes the motor and re-enables the UI. ResistanceLimitCheckPassed sets
' _lowLimitError, which GetUntestedResCorrected later reads to mark rows tripped, and
' GetResCorrected derives the corrected value from the stored reading.
Imports belmemex.util

Imports Util


Imports ZenroLin

Namespace belmemex.mce

Partial Public Class StandardTest
    Inherits BelmemexForm

#Region "Functions"

    ''' <summary>
    ''' Gets leakage current measurements
    ''' </summary>
    Private Function GetResistance(ByRef Rext As Single, ByVal MegTime As Integer) As Boolean

        ' Returns True when the measurement was aborted or failed, and False only when a valid
        ' reading was saved through CheckValue and its status was acceptable; Rext carries the
        ' reading back to the caller.
        Dim Status As Short
        Dim DisplayText As String = ""
        Dim MegSeconds As Integer ' the number of seconds that the meg is charging
        Dim AlarmDelay As String ' the number of minutes before the trip screen pops up
        Dim dtAlarmDelay As DateTime
        Dim intI As Integer
        Dim EndTime As Integer
        Dim Minutes As Integer
        Dim Seconds As Integer
        Dim mod60 As Boolean
        Dim minuteCount1 As Integer


        '~~> compare MegTime with 60 seconds
        mod60 = (MegTime Mod 60 = 0)
        ' Builds a time string counting back from midnight by MegTime; for example, 120 s gives
        ' minuteCount1 2 and "#11:58:00 PM#".
        If mod60 = True Then
            minuteCount1 = CInt(MegTime / 60)
            AlarmDelay = "#11:" & (60 - minuteCount1) & ":00 PM#"
        Else
            '~~> if it's higher than 60 seconds
            Dim minuteCount As Integer = CInt(MegTime / 60)
            ' CInt rounds half to even, so 90 s gives minuteCount 2 and flag 30, producing
            ' "#11:58:30 PM#"; 30 s takes the shorter branch and gives "#11:59:30 PM#".
            Dim flag = (MegTime Mod 60)
            If MegTime > 60 Then
                AlarmDelay = "#11:" & (60 - minuteCount) & ":" & (60 - flag) & " PM#"
            Else
                AlarmDelay = "#11:59:" & (60 - MegTime) & " PM#"
            End If
        End If


        dtAlarmDelay = CDate(AlarmDelay)

        AddToTestText("")
        AddToTestText(MultiLang.Translate("5KV Module - Resistance Lead 1 to Ground"))
        AddToTestText("")

        AddToTestText(MultiLang.Translate("Initializing HV Supply"))
        ' Practice runs skip all hardware setup and never open the port, which is why
        ' CloseHVCommportIfOpen also checks IsPractice.
        If Not IsPractice Then
            ' Any setup failure returns True after TestStartError; from the measuring-function
            ' step on, the open port is also closed before returning.
            Status = _MCERun.OpenHVCommport(1, AssemblyLocation, IsPractice)
            If Status <> ReturnStatus.OK Then
                GetResistance = True
                TestStartError(MultiLang.Translate("Unable To Initiate Tester, Check Battery"), True)
                Return True ' required
            End If
            If _pauseIsOn Then Call pause(1000) 'Wait a little longer

            '~~> Set HV Module to measure function
            Status = _MCERun.SetFunction("02", AssemblyLocation, IsPractice)
            If Status <> ReturnStatus.OK Then
                TestStartError(MultiLang.Translate("Unable To Set Measuring Function"), True)
                GetResistance = True
                CloseHVCommportIfOpen()
                Return True ' required
            End If
            If _pauseIsOn Then Call pause(1000) 'Wait a little longer


            'This sets supply to 0V.
            ' Replace set CB to use the new command
            Status = _MCERun.SetUISOWithRamping(0, AssemblyLocation, IsPractice)
            If Status <> ReturnStatus.OK Then
                TestStartError(MultiLang.Translate("Unable To Set Supply Voltage"), True)
                GetResistance = True
                CloseHVCommportIfOpen()
                Return True
            End If
            If _pauseIsOn Then Call pause(1000) 'Wait a little longer

            ' The supply is set to 0 V before it is switched on, and only after switching on is it
            ' ramped to _selectedVoltage.
            Status = _MCERun.SetHVPowerSupplyOn(AssemblyLocation, IsPractice)
            If Status <> ReturnStatus.OK Then
                TestStartError(MultiLang.Translate("Unable To Supply Voltage"), True)
                GetResistance = True
                CloseHVCommportIfOpen()
                Return True ' required
            End If
            AddToTestText(MultiLang.Translate("5KV Module Power Supply On"))
            If _pauseIsOn Then Call pause(1000) 'Wait a little longer

            Status = _MCERun.SetUISOWithRamping(CShort(_selectedVoltage), AssemblyLocation, IsPractice)
            If Status <> ReturnStatus.OK Then
                TestStartError(MultiLang.Translate("Unable To Set Supply Voltage"), True)
                GetResistance = True
                CloseHVCommportIfOpen()
                Return True ' required
            End If

            'Use HVPowerToleranceCheck to verify voltage output.
            ' Replace set CB to use the new command
            Status = _MCERun.HVPowerToleranceCheck(CShort(_selectedVoltage), _dataQuality, AssemblyLocation, UI.ActiveSelection.isPractice)

            ' The Status returned by the tolerance check is not examined here; the outcome is
            ' judged only by _dataQuality, which the check fills in and where 2 counts as passed.
            If _dataQuality <> 2 Then '2 = dataQualityPassed
                TestStartError("Unable To Set Supply Voltage", True)
                GetResistance = True
                CloseHVCommportIfOpen()
                Return True ' required
            End If
        End If

        AddToTestText(MultiLang.TranslateFormat("Testing at {0} volts", _selectedVoltage))
        AddToTestText(MultiLang.TranslateFormat("Charging circuit for {0} seconds", MegTime))

        ' There is one progress step per second of charging, so the bar's maximum equals MegTime.
        ProgressBar1.Maximum = MegTime
        ProgressBar1.Value = 0

        ' buffer counts elapsed seconds and is incremented once per pass in both branches, so at
        ' the top of each pass it equals intI.
        Dim buffer As Single = 0

        lblIndvTests.Text = MultiLang.Translate("Get Resistance Progress")
        ProgressBar1.Visible = True
        lblIndvTests.Visible = True

        ' Each pass takes about one second: Sleep, then DoEvents so the form stays responsive and
        ' a stop can set _userStopTest. A pass takes longer when _pauseIsOn.
        For intI = 0 To MegTime - 1
            If _userStopTest Then Exit For
            If Not IsPractice Then
                ' Readings are taken at 5, 10, 15 seconds and so on, never at 0; for MegTime 12,
                ' they happen on passes 5 and 10.
                If buffer Mod 5 = 0 And buffer > 0 Then  'only prints every 5 seconds
                    ' _dataQuality goes into ReadResistance carrying the pass index and is read
                    ' back afterwards as a quality code.
                    _dataQuality = intI
                    If intI = 0 Then intI = 1
                    Status = _MCERun.ReadResistance(_dataQuality, Rext, AssemblyLocation, UI.ActiveSelection.isPractice)
                    ' The low-limit check runs before the Status check, so a below-range reading
                    ' aborts even if the read also failed; the limit check has already reported
                    ' and de-energized through TestStartError.
                    If Not ResistanceLimitCheckPassed(Rext) Then
                        GetResistance = True
                        CloseHVCommportIfOpen()
                        Return True ' required
                    End If
                    If Status <> ReturnStatus.OK Then
                        TestStartError(MultiLang.Translate("Unable To Read Resistance"), True)
                        GetResistance = True
                        CloseHVCommportIfOpen()
                        Return True ' required
                    End If

                    ' Quality code 4 is treated as the tester not responding. This path sets
                    ' _PIMCENotRespond and shows a message box instead of calling TestStartError.
                    If _dataQuality = 4 Then
                        _PIMCENotRespond = True
                        Dim sSecs As Integer = CInt(buffer)
                        lblTestProgress.Visible = True
                        lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", sSecs)
                        MsgBox(MultiLang.Translate("MCE Stopped Responding."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Stopped"))
                        GetResistance = True
                        CloseHVCommportIfOpen()
                        Return True ' required
                    End If
                End If
                If _pauseIsOn Then Call pause(1000) 'Wait a little longer
                ProgressBar1.Increment(1)

                buffer = buffer + 1
                System.Threading.Thread.Sleep(1000)
                System.Windows.Forms.Application.DoEvents()
            Else
                If _pauseIsOn Then Call pause(1000) 'Wait a little longer
                ProgressBar1.Increment(1)

                buffer = buffer + 1
                System.Threading.Thread.Sleep(1000)
                System.Windows.Forms.Application.DoEvents()
            End If
            ' ProgressBar2 advances once every 10 seconds; for example, a 30 s charge gives 3
            ' steps.
            If buffer Mod 10 = 0 Then
                ProgressBar2.Increment(1)
            End If
        Next intI 'For intI = 1 To MegTime
        ProgressBar1.Visible = False
        lblIndvTests.Visible = False

        ' On a stop request no final reading is taken and GetResistance is not assigned here, so
        ' its default False stands unless the _resDataStatus check below changes it.
        If _userStopTest Then
            AddToTestText(MultiLang.Translate("Test Exit Requested"))
        Else
            ' Replace set CB to use the new command
            Status = _MCERun.HVPowerToleranceCheck(CShort(_selectedVoltage), _dataQuality, AssemblyLocation, IsPractice)

            ' Unlike the earlier tolerance check, this one is judged by its Status, and its error
            ' is reported with the message box bypassed.
            If Status <> ReturnStatus.OK Then
                TestStartError(MultiLang.Translate("Unable To Setup Tester"), True, True)
                GetResistance = True
                CloseHVCommportIfOpen()
                Return True ' required
            End If

            If Not IsPractice Then
                ' With continuous reading, a fresh reading is taken with _dataQuality reset to 0.
                ' Otherwise Rext keeps the last value read in the loop, and Status still holds the
                ' tolerance-check result.
                If _MCERun.UseContinuousRead Then
                    'Call the read resistance since HV reading based on that.
                    _dataQuality = 0
                    Status = _MCERun.ReadResistance(_dataQuality, Rext, AssemblyLocation, UI.ActiveSelection.isPractice)
                    If Not ResistanceLimitCheckPassed(Rext) Then
                        GetResistance = True
                        CloseHVCommportIfOpen()
                        Return True ' required
                    End If
                End If

                If Status <> ReturnStatus.OK Then
                    TestStartError(MultiLang.Translate("Unable To Read Resistance"), True)
                    GetResistance = True
                    CloseHVCommportIfOpen()
                    Return True ' required
                End If

                If _dataQuality = 4 Then
                    _PIMCENotRespond = True
                    lblTestProgress.Visible = True
                    lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", MegTime)
                    MsgBox(MultiLang.Translate("MCE Stopped Responding."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Stopped"))
                    GetResistance = True
                    CloseHVCommportIfOpen()
                    Return True ' required
                End If
            Else
                ' Practice mode stores a fixed reading so the rest of the flow can run without
                ' hardware.
                Rext = einvalidReadingNumber.PracticeModeResValue
            End If

            ' ReadResistance marks a failed read with the einvalidRead value; in that case nothing
            ' is saved and the result is True.
            If Rext = einvalidReadingNumber.einvalidRead Then ' invalid read set in readRes func
                '~~> If we are here that means that we couldn't communicate with the tester in-spite of our 3 retries. Stop the test.
                AddToTestText(MultiLang.Translate("Unable To Read Data"))
                GetResistance = True
            Else
                ' A stop arriving at this point still skips saving, but it goes on to the
                ' de-energize steps.
                If _userStopTest Then GoTo DeEnergized
                'Save the resistance that is read
                CheckValue(_resDataStatus, _belmemexMlocOverID_Res, _belmemexMlocTypeID_Res, Rext, 0, False, _selectedVoltage, , DisplayText, , GetBelmemexTechTypeId.ForPhaseToGround) ' Was ResistanceID
                ' CheckValue grades Rext, sets _resDataStatus and fills DisplayText, which is
                ' printed here.
                AddToTestText(MultiLang.Translate("Measured Resistance = ") & DisplayText)


                GetResistance = False
            End If
        End If

' Every path that has not returned early reaches this point, including the user-stop and
' invalid-read paths.
DeEnergized:
        AddToTestText(MultiLang.Translate("HV supply turned off - Monitoring voltage decay"))

        '~~> Condition to check bam test result 
        If _resDataStatus <> 0 And _resDataStatus <> 2 Then ' 0= dataqualitypassed
            GetResistance = True
        End If

        ' Decay is monitored for twice the charge time, e.g. 120 s for a 60 s charge; CShort
        ' throws if MegTime * 2 exceeds 32767.
        Status = _MCERun.DeEnergizedCheck(1, AssemblyLocation, CShort(MegTime * 2), TestType.StandardTest, _
                                          MultiLang.Translate("De-Energized Motor Check"), IsPractice)

        ' The Status from the close is not checked and does not affect the result.
        If Not IsPractice Then
            Status = _MCERun.CloseHVCommport(AssemblyLocation, IsPractice)
        End If
    End Function

    ''' <summary>
    ''' Practice runs never open the port, so the close is skipped for them.
    ''' </summary>
    Private Sub CloseHVCommportIfOpen()
        If Not IsPractice Then _MCERun.CloseHVCommport(AssemblyLocation, IsPractice)
    End Sub

    Private Sub GetResCorrected(ByVal CellRow As Integer, Optional ByVal displayText As String = "")

        Dim status As Integer

        ' Corrected resistance
        If _resDataStatus = 2 Then
            ' A status of 2 copies the raw reading unchanged; otherwise CalculateResToGNDCorrected
            ' derives _corrRes from it using _ambTemp.
            _corrRes = _resToGroundMegResults
        Else
            status = ResistanceCalculations.CalculateResToGNDCorrected(_resToGroundMegResults, _corrRes, _ambTemp, _
                                                        AssemblyLocation, UI.ActiveSelection.isPractice)
        End If

        ' CheckValue grades _corrRes and sets StandardCorrResDataStatus. displayText is ByVal
        ' here, so text CheckValue writes back stays local to this method and is printed below.
        Call CheckValue(StandardCorrResDataStatus, StandardBelmemexMlocOverIdCorrRes, _belmemexMlocTypeID_CorrRes, _
                        _corrRes, CellRow, , _selectedVoltage, , displayText, , GetBelmemexTechTypeId.ForPhaseToGround) ' BelmemexLocationIDStr 59 "Corrected Resistance Measurment", 

        ' When grading gives 2, the stored status and id fields are overwritten with the warning
        ' and tripped constants, and _corrRes is set to 2.
        If StandardCorrResDataStatus = 2 Then
            _corrResDataStatus = MACHINEWARNING
            StandardBelmemexMlocOverIdCorrRes = MACHINETRIPPED
            _corrRes = 2
            StandardCorrResDataStatus = MACHINEWARNING
        End If

        AddToTestText(MultiLang.Translate("Corrected Resistance = ") & displayText)

    End Sub

    Private Sub GetUntestedResCorrected(ByVal CellRow As Integer)
        Dim bkgcolor As Integer
        Dim DisplayText As String = ""
        Dim status As Integer

        ' A stopped test marks both raw and corrected values with DATAQUALITYSTOPPED, then paints
        ' column 1 and the row of CellRow from AddAlertAlarm's text and Win32 colour.
        If _userStopTest Then
            StandardCorrResDataStatus = DATAQUALITYSTOPPED
            _corrRes = DATAQUALITYSTOPPED
            _resDataStatus = DATAQUALITYSTOPPED
            _resToGroundMegResults = DATAQUALITYSTOPPED

            ' Corrected resistance
            AddAlertAlarm(_corrRes, StandardBelmemexMlocOverIdCorrRes, DisplayText, bkgcolor, DATAQUALITYSTOPPED, _belmemexMlocTypeID_CorrRes)

            DataGrid.ActiveSheet.Cells(CellRow, 1).Text = DisplayText
            DataGrid.ActiveSheet.Rows(CellRow).BackColor = System.Drawing.ColorTranslator.FromWin32(bkgcolor)

        ElseIf _lowLimitError Then
            SetMeasuredResistancesToTripped(CellRow)
        Else
            ' Rows are marked not done only when too few tests completed. With _testForHVReading
            ' 3, a _testsCompleted of 3 gives 2 < 3 and marks them, while 4 leaves them unchanged.
            If _testsCompleted - 1 < _testForHVReading Then
                ' Corrected resistance
                _corrRes = DATAQUALITYNOTDONE
                StandardCorrResDataStatus = DATAQUALITYNOTDONE
                _resDataStatus = MACHINEWARNING
                _resToGroundMegResults = DATAQUALITYNOTDONE

                AddAlertAlarm(_corrRes, StandardBelmemexMlocOverIdCorrRes, DisplayText, bkgcolor, StandardCorrResDataStatus, _belmemexMlocTypeID_CorrRes)

                DataGrid.ActiveSheet.Cells(CellRow, 1).Text = DisplayText
                DataGrid.ActiveSheet.Rows(CellRow).BackColor = System.Drawing.ColorTranslator.FromWin32(bkgcolor)
            End If
        End If
    End Sub

    ''' <summary>This was originally in Powercontrol in Hardinterface. A couple of ways it was different is
    ''' this func updates the dataquality and passes only the datquality value not the row value</summary>
    Private Sub UpdateLeadCheckCell(ByVal Row As Integer, ByVal DataQuality As Integer)
        ' Quality 2 shows PASSED in green, and any other code shows FAILED in red; DoEvents
        ' repaints the grid at once.
        Dim text As String = ""
        Dim textColor As Color

        If DataQuality = 2 Then
            text = MultiLang.Translate("PASSED")
            textColor = Color.Green
        Else
            text = MultiLang.Translate("FAILED")
            textColor = Color.Red
        End If

        DataGrid.ActiveSheet.Cells(Row, 1).Text = text
        DataGrid.ActiveSheet.Cells(Row, 1).ForeColor = textColor

        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Function TestAllLeads(ByVal NumOfLeads As Integer) As Boolean
        ' Checks leads 1 to NumOfLeads in order, retrying a lead whose impedance is out of range
        ' until it passes or the user cancels. Returns True after all leads pass, and also when
        ' NumOfLeads is 0 or less because the loop never runs.
        Dim leadImpedance As Single
        Dim Ldnum As Integer
        Dim Status As Short
        Dim sErrMsg As String = ""
        Dim msgText, msgTitle As String
        Dim msgResponse As DialogResult
        Dim dataQuality As Integer

        Try
            Ldnum = 1
            While Ldnum <= NumOfLeads
                HighLightRow(Ldnum - 1)
                If _userStopTest Then
                    Return False ' required
                End If
                ' The last lead is sent to LeadCheck as lead 4 and prompted as ground, so with
                ' NumOfLeads 3 the calls use 1, 2 and 4.
                If Ldnum = NumOfLeads Then
                    Status = _MCERun.LeadCheck(_calibrationValue, 4, leadImpedance, dataQuality, AssemblyLocation, _
                                               sErrMsg, UI.ActiveSelection.isPractice)
                    If Status <> ReturnStatus.OK Then
                        TestStartError(sErrMsg)
                        Return False ' required
                    End If
                Else
                    Status = _MCERun.LeadCheck(_calibrationValue, Ldnum, leadImpedance, dataQuality, AssemblyLocation, _
                                               sErrMsg, UI.ActiveSelection.isPractice)
                    If Status <> ReturnStatus.OK Then
                        TestStartError(sErrMsg)

                        Return False ' required
                    End If
                End If

                ' The grid cell reflects dataQuality, while moving on to the next lead depends
                ' only on the impedance range checked below.
                UpdateLeadCheckCell(Ldnum - 1, dataQuality)
                AddLeadCheckStatusToStatusWindow(Ldnum, dataQuality)
                Update()


                ' After OK, the loop repeats the same lead because Ldnum is not advanced and the
                ' row stays highlighted.
                If leadImpedance > _MCERun.MaximumLeadCheckImpedance Or leadImpedance < _MCERun.MinimumLeadCheckImpedance Then
                    If Ldnum = NumOfLeads Then
                        msgText = MultiLang.Translate("Please check lead Gnd then click ok.") & vbCrLf & MultiLang.Translate("Click cancel to end test.")
                    Else
                        msgText = MultiLang.TranslateFormat("Please check lead {0} then click ok.", Ldnum) & vbCrLf & MultiLang.Translate("Click cancel to end test.")
                    End If
                    msgTitle = MultiLang.TranslateFormat("Lead {0} Test", Ldnum)
                    msgResponse = MessageBox.Show(msgText, msgTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                    If msgResponse = DialogResult.Cancel Then
                        'End testing
                        TestAllLeads = False
                        ' Cancel presses the stop button programmatically and returns False.
                        ButtonStop.PerformClick()
                        Exit Function
                    End If
                Else
                    ProgressBar2.Increment(1)
                    DeHighLightRow(Ldnum - 1)
                    Ldnum = Ldnum + 1
                End If

            End While
            TestAllLeads = True
            Return True ' required
        Catch ex As Exception
            ' Errors are shown to the user and then rethrown to the caller.
            Debug.DisplayError(ex, "Error in StandardTest.TestAllLeads()")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Updates DB with trip status, tells MCE to stop checking configs, updates status window
    ''' </summary>
    Private Sub TestStartError(ByVal Message As String, Optional ByVal InHVResis As Boolean = False, _
                               Optional ByVal isByPassMsg As Boolean = False, Optional ByVal PowerOnCancelledByUser As Boolean = False)
        ' A Nothing message is replaced by a generic communication error.
        If Message Is Nothing Then
            Message = MultiLang.Translate("Could not communicate with the tester.")
        End If
        'Send message to tograph
        AddToTestText(Message)

        ' The motor is de-energized with a duration of 1 unless the user cancelled power-on, so an
        ' aborted HV step is wound down before returning.
        If Not PowerOnCancelledByUser Then
            Dim Status As Short
            Status = _MCERun.DeEnergizedCheck(1, AssemblyLocation, 1, TestType.StandardTest, _
                                              MultiLang.Translate("De-Energized Motor Check"), UI.ActiveSelection.isPractice, True)
        End If
        If Not isByPassMsg Then
            ' The NO_RESPONSE text shows a generic stopped message, and any other message is shown
            ' as a warning; isByPassMsg suppresses both.
            If Message = "NO_RESPONSE" Then
                MessageBox.Show(MultiLang.Translate("Test has been stopped."), MultiLang.Translate("Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                InformUser.Warning(Message, MultiLang.Translate("Test Cancelled"))
            End If
        End If

        'End testing!
        Call EnableMenus()
        Call EnableX(Me)

        ' The start button is shown again only when the test is not done and the caller did not
        ' pass InHVResis True.
        If Not _testDone And Not InHVResis Then
            DisplayTestButton(True)
        End If

        _logTestCompleted = False

    End Sub

    ''' <returns>True if test went through properly. False if limit check shutoff suspected</returns>
    ''' <remarks>Show error on low limit</remarks>
    Private Function ResistanceLimitCheckPassed(ByVal resistance As Single) As Boolean
        ' The -1 starting value is overwritten by either branch; with the low limit enabled,
        ' _defLowLimResis is passed as the extra limit.
        Dim status As RtgLowLimitShutOffCheck = CType(-1, RtgLowLimitShutOffCheck)
        If _lowLimitEnabled Then
            status = _limitChecker.CheckBufferedLowLimitShutOff(_selectedVoltage, resistance, _defLowLimResis)
        Else
            status = _limitChecker.CheckBufferedLowLimitShutOff(_selectedVoltage, resistance)
        End If

        ' Only BelowRange fails. TestStartError de-energizes without a message box, and
        ' _lowLimitError is set for GetUntestedResCorrected.
        If status = RtgLowLimitShutOffCheck.BelowRange Then
            TestStartError("", True, True)
            _lowLimitError = True
            Return False
        End If

        Return True
    End Function
#End Region

End Class

End Namespace
