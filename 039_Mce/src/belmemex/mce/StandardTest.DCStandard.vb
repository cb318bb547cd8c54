' Runs the standard DC test sequence on the form. The order is an initial lead check, capacitance
' from lead 1 to ground, resistance from lead 1 to 2 with an optional corrected value, a magnetic
' discharge and supply-short wait, inductance from lead 1 to 2, three lead checks, and a final
' resistance calculation. Each hardware step calls an _MCERun method that returns 1 on success and
' fills a shared message. Any other result goes to TestStartError and the method returns False. A
' user stop request is checked between steps, and form fields carry measured values forward, so
' the step order matters.
Imports System.Math
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Data.OleDb
Imports ZenroLin

Namespace belmemex.mce
    Partial Public Class StandardTest
        Inherits Global.belmemex.util.BelmemexForm

        ''' <summary>
        ''' Returns True only when every step passes and CalcResistance succeeds. Each failure or
        ''' stop request leaves early with False, so the grid row highlighted at that moment shows
        ''' where the sequence ended.
        ''' </summary>
        Private Function DCStandard() As Boolean

            Dim i As Integer
            Dim ret As Integer
            ' Takes its value first from MagneticDischarge calls. Only the final CalcResistance
            ' branch decides what is returned at the end of the method.
            Dim retVal As Boolean
            ' Passed to each LeadCheck call and compared against _MCERun.MaximumLeadCheckImpedance
            ' after it, so it is reused for all three lead checks.
            Dim leadtoLeadCheckImpedance As Single
            ' Passed to every capture call. UpdateLeadCheckCell and
            ' AddLeadCheckStatusToStatusWindow read it after each lead check to place the result.
            Dim colIndex As Integer
            ' One message string is shared by all steps. On failure it goes to TestStartError, and
            ' on success it is added to the test text.
            Dim testErrMsg As String = ""

            ' The ambient temperature heads the test text so it appears in the log before any
            ' measurement.
            AddToTestText(Global.belmemex.util.MultiLang.Translate("Ambient Temperature = ") & getPreferredTemperatureValue())
            AddToTestText("")

            ' This discharge is optional and follows the test configuration flag, unlike the fixed
            ' ten-second discharge later in the sequence.
            If _MCERun.MagneticDischargeOn Then
                retVal = MagneticDischarge(ret, 10)            'Short timed discharge between tests. Test configuration specifies whether ot not this is to be performed.
            End If

            'Test Lead 1 to Ground. If Pass highlight row, capture capacitance lead 1 to ground. Add to status window.
            If Not TestAllLeads(3) Then 'Continue with standard test only if the user has passed a lead check.

                ' When the initial lead check fails, the comm port is closed and the exit button
                ' is shown and enabled so the user can leave the form.
                ret = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)

                retVal = False
                DisplayExitButton(True)
                BtnExit.Enabled = True

                Return retVal 'Lead check failed so terminate test.
            End If

            ' Rows 3 to 8 of the grid follow the sequence. Each step highlights its row before or
            ' after measuring, and the lead-check rows are dehighlighted once their cells are
            ' updated.
            HighLightRow(3)
            AddToTestText("")

            'Standard test begins
            AddToTestText(Global.belmemex.util.MultiLang.Translate("Capacitance Lead 1 to Ground"))
            ' On success, the capacitance lands in _capToGroundVal and ret is 1. Any other value
            ' is treated as a failed start.
            ret = _MCERun.CaptureCapToGND(_calibrationValue, 1, _capToGroundVal, colIndex, AssemblyLocation, testErrMsg, UI.ActiveSelection.isPractice)

            If ret <> 1 Then
                TestStartError(testErrMsg)
                retVal = False
                Return retVal
            Else
                ' ProgressBar2 advances by one for each completed measurement or lead check.
                ProgressBar2.Increment(1)
                AddToTestText(testErrMsg)

                'Decide if the cap to gnd value can be saved to the database.
                CheckValue(_capDataStatus, _belmemexMlocOverID_Cap, _belmemexMlocTypeID_Cap, _capToGroundVal, 3)

                If UserRequestedStopTest() Then 'user pressed stop in a form that was started by this form.
                    Return False
                End If

                HighLightRow(4)

                ' The extra pause happens only when pause mode is on.
                If _pauseIsOn Then
                    ClsUtil.pause(500)
                End If

                If _MCERun.MagneticDischargeOn Then
                    retVal = MagneticDischarge(ret, 10)
                    retVal = MagneticDischarge(ret, 10)
                End If

                'Test Resistance Lead 1 to Lead 2. Capture resistance lead 1 to 2.
                AddToTestText("")
                AddToTestText(Global.belmemex.util.MultiLang.Translate("Resistance Test Lead 1 to 2"))
                ' The resistance is stored in _resisVals(0), and the inductance capture later
                ' reads this same element. The resistance step must therefore run before the
                ' inductance step.
                ret = _MCERun.CaptureResPhToPh(_calibrationValue, 0, 12, _scaleFactor, _initialScale, _actualScale, _resisVals(0), colIndex, AssemblyLocation, testErrMsg, UI.ActiveSelection.isPractice)

                If ret <> 1 Then
                    TestStartError(testErrMsg)
                    retVal = False
                    Return retVal
                Else
                    ProgressBar2.Increment(1)
                    DisplayOffsetCheck()
                    CheckValue(_resValsDataStatus(0), _belmemexMlocOverID_ResPHtoPH(0), _belmemexMlocTypeID_ResPHtoPH(0), _resisVals(0), 4)

                    ' The resistance message is added to the test text only when CheckValue left
                    ' _resValsDataStatus(0) true.
                    If (_resValsDataStatus(0)) Then
                        AddToTestText(testErrMsg)
                    End If

                    ' A corrected resistance is computed only when the test data template's
                    ' mevent_num_data table has at least one row whose belmemex_mloc_type_id
                    ' matches the corrected-resistance type id. If the count is 0, the step is
                    ' skipped and _doCorrPhToPh is not set here.
                    If (_testDataTemplateDataSet.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & _belmemexMlocTypeID_CorrRes12 & "'")).Length > 0 Then
                        ' Inputs are the measured resistance, the ambient temperature and the
                        ' asset section id, and the result goes into _corrRes12. ret is
                        ' overwritten by the next hardware call, so this return value does not
                        ' stop the test.
                        ret = ResistanceCalculations.CalculateResPhToPhCorrected(_resisVals(0), _corrRes12, _ambTemp, _belmemexAssetSectionId)
                        _doCorrPhToPh = True
                        ' Passing row 0 and False makes this CheckValue call differ from the
                        ' measured-value calls, which pass the real grid row.
                        CheckValue(_corrRes12DataStatus, _belmemexMlocOverID_CorrRes12, _belmemexMlocTypeID_CorrRes12, _corrRes12, 0, False)
                    End If

                    If UserRequestedStopTest() Then 'End the test started by this MCE test procedure
                        Return False
                    Else
                        'Discharge magnet for ten seconds between standard tests.
                        AddToTestText("")
                        AddToTestText(Global.belmemex.util.MultiLang.Translate("Magnetic Field Discharge - 10 Seconds"))
                        ' This discharge runs every time at this point, whatever the
                        ' MagneticDischargeOn setting.
                        retVal = MagneticDischarge(ret, 10)

                        If UserRequestedStopTest() Then 'End the test started by this MCE test procedure
                            Return False
                        Else
                            lblIndvTests.Text = Global.belmemex.util.MultiLang.Translate("Discharge Progress")
                            ProgressBar1.Visible = True
                            lblIndvTests.Visible = True

                            ' After the supply short, the loop waits through 20 pauses of 500
                            ' before the inductance test. A stop request is checked on every pass,
                            ' so the user can quit part way through the wait.
                            ret = _MCERun.SupplyShort(AssemblyLocation, UI.ActiveSelection.isPractice)

                            ' The maximum matches the loop count of 20, so the bar is full exactly
                            ' when the wait ends.
                            ProgressBar1.Maximum = 20
                            For i = 1 To 20
                                ClsUtil.pause(500)

                                If UserRequestedStopTest() Then 'End the test started by this MCE test procedure
                                    Return False
                                Else
                                    ProgressBar1.Increment(1)
                                End If
                            Next

                            ' The discharge bar and label are hidden again so they do not stay on
                            ' screen during later tests.
                            ProgressBar1.Visible = False
                            lblIndvTests.Visible = False

                            If UserRequestedStopTest() Then 'End the test started by this MCE test procedure
                                Return False
                            Else
                                HighLightRow(5)
                                AddToTestText("")
                                'Test Inductance Lead 1 to Lead 2.

                                AddToTestText(Global.belmemex.util.MultiLang.Translate("Inductance Test Lead 1 to 2"))
                                ' The test frequency is shown first, and _testFreq is passed into
                                ' the capture call.
                                DisplayTestFrequency()
                                ' Capture takes the lead 1 to 2 resistance measured earlier, and
                                ' the inductance goes into _indVals(0).
                                ret = _MCERun.CaptureIndPhToPh(_calibrationValue, _resisVals(0), 12, _testFreq, _indVals(0), colIndex, AssemblyLocation, testErrMsg, UI.ActiveSelection.isPractice)

                                If ret <> 1 Then
                                    TestStartError(testErrMsg)
                                    retVal = False
                                    Return retVal
                                Else
                                    ProgressBar2.Increment(1)
                                    ' Besides row 5, this CheckValue call passes the test
                                    ' frequency and two True flags, unlike the resistance and
                                    ' capacitance calls.
                                    CheckValue(_indValsDataStatus(0), _belmemexMlocOverID_IndPHtoPH(0), _belmemexMlocTypeID_IndPHtoPH(0), _indVals(0), 5, True, _testFreq, True)
                                    AddToTestText(testErrMsg)

                                    If UserRequestedStopTest() Then 'End the test started by this MCE test procedure
                                        Return False
                                    Else
                                        HighLightRow(6)
                                        AddToTestText("")
                                        'Start Lead Checks.
                                        ret = _MCERun.LeadCheck(_calibrationValue, 1, leadtoLeadCheckImpedance, colIndex, AssemblyLocation, testErrMsg, UI.ActiveSelection.isPractice)

                                        ' The three lead checks pass 1, 2 and 4 as their second
                                        ' argument and map to grid rows 6, 7 and 8. Each one
                                        ' updates its cell and the status window before the
                                        ' impedance is judged.
                                        If ret <> 1 Then
                                            TestStartError(testErrMsg)
                                            retVal = False
                                            Return retVal
                                        Else
                                            ProgressBar2.Increment(1)
                                            UpdateLeadCheckCell(6, colIndex)
                                            AddLeadCheckStatusToStatusWindow(1, colIndex)
                                            DeHighLightRow(6)

                                            ' The comparison is strictly greater than, so an
                                            ' impedance equal to the maximum passes. Going over it
                                            ' calls LeadFailure and ends the test with False.
                                            If leadtoLeadCheckImpedance > _MCERun.MaximumLeadCheckImpedance Then
                                                LeadFailure()
                                                retVal = False
                                                Return retVal
                                            Else
                                                If UserRequestedStopTest() Then 'End the test started by this MCE test procedure
                                                    Return False
                                                Else
                                                    HighLightRow(7)

                                                    ' The second lead check follows the same pattern as
                                                    ' the first: error on ret <> 1, then the cell
                                                    ' update, then the impedance limit.
                                                    ret = _MCERun.LeadCheck(_calibrationValue, 2, leadtoLeadCheckImpedance, colIndex, AssemblyLocation, testErrMsg, UI.ActiveSelection.isPractice)

                                                    If ret <> 1 Then
                                                        TestStartError(testErrMsg)
                                                        retVal = False
                                                        Return retVal
                                                    Else
                                                        ProgressBar2.Increment(1)
                                                        UpdateLeadCheckCell(7, colIndex)
                                                        AddLeadCheckStatusToStatusWindow(2, colIndex)
                                                        DeHighLightRow(7)

                                                        If leadtoLeadCheckImpedance > _MCERun.MaximumLeadCheckImpedance Then
                                                            LeadFailure()
                                                            retVal = False
                                                            Return retVal
                                                        Else
                                                            If UserRequestedStopTest() Then 'End the test started by this MCE test procedure
                                                                Return False
                                                            Else
                                                                HighLightRow(8)

                                                                ' The third lead check repeats that pattern for row
                                                                ' 8.
                                                                ret = _MCERun.LeadCheck(_calibrationValue, 4, leadtoLeadCheckImpedance, colIndex, AssemblyLocation, testErrMsg, UI.ActiveSelection.isPractice)

                                                                If ret <> 1 Then
                                                                    TestStartError(testErrMsg)
                                                                    retVal = False
                                                                    Return retVal
                                                                Else
                                                                    ProgressBar2.Increment(1)
                                                                    UpdateLeadCheckCell(8, colIndex)
                                                                    AddLeadCheckStatusToStatusWindow(4, colIndex)
                                                                    DeHighLightRow(8)

                                                                    If leadtoLeadCheckImpedance > _MCERun.MaximumLeadCheckImpedance Then
                                                                        LeadFailure()
                                                                        retVal = False
                                                                        Return retVal
                                                                    Else
                                                                        If UserRequestedStopTest() Then 'End the test started by this MCE test procedure
                                                                            Return False
                                                                        Else

                                                                            ' The final step has no _MCERun call and no
                                                                            ' TestStartError. A False from CalcResistance(9)
                                                                            ' simply becomes the method's result.
                                                                            If Not CalcResistance(9) Then
                                                                                retVal = False
                                                                            Else
                                                                                ' ProgressBar2 gets one more increment only when
                                                                                ' _doPITest is off.
                                                                                If Not _doPITest Then
                                                                                    ProgressBar2.Increment(1)
                                                                                End If

                                                                                retVal = True 'Test completed. Return normal (True) condition.
                                                                            End If

                                                                        End If  'UserStopRequested
                                                                    End If  'Lead failure
                                                                End If  'ret 

                                                            End If  'UserStopRequested
                                                        End If  'Lead failure
                                                    End If  'ret 

                                                End If 'UserStopRequested
                                            End If  'Lead failure
                                        End If  'ret 

                                    End If  'UserStopRequested
                                End If  'ret 

                            End If  'UserStopRequested
                        End If  'UserStopRequested

                    End If  'UserStopRequested
                End If  'ret 

            End If  'ret

            ' Reached only through the CalcResistance branch, because every other path has already
            ' returned False.
            Return retVal

        End Function

    End Class

End Namespace
