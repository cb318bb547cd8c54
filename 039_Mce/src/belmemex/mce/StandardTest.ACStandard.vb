' Runs the fixed AC test sequence on a three-lead winding and reports whether it finished. It
' first confirms the leads, then measures capacitance to ground, the three lead-to-lead
' resistances, their imbalance, the three lead-to-lead inductances, their imbalance and average,
' and finally four lead checks. Each measurement goes through the same cycle: highlight the grid
' row, call the `_MCERun` capture, stop on a non-1 error code, advance `ProgressBar2`, and grade
' the value with `CheckValue`. Results land in shared form fields (`_resisVals`, `_indVals`, the
' status arrays and flags) that later steps and `CalcResistance` read.
Imports ZenroLin.MCEDefaults
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class StandardTest
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Returns True only when every step completes. It returns False on the first capture or
    ''' lead-check failure, a user stop, or no AC detected. Exceptions are logged and rethrown.
    ''' </summary>
    Private Function ACStandard() As Boolean

        ' Output slot reused by every `_MCERun` call. After each `LeadCheck`, the lead-check cell
        ' and the status window take their value from it.
        Dim ock As Integer
        ' Filled by each `LeadCheck` call and range-checked against the impedance limits before
        ' the next lead is tried.
        Dim baseCurrent As Single

        Try
            Dim msg As String = ""

            Dim cancelTest As Boolean

            Dim errCode As Integer


            AddToTestText(MultiLang.Translate("Ambient Temperature = ") & getPreferredTemperatureValue)
            AddToTestText("")


            ' When the lead check fails, the port is closed and the Exit button enabled here,
            ' before returning. The later failure paths return through `TestStartError` or
            ' `LeadFailure` instead.
            If TestAllLeads(ePhases.LeadCheck) = False Then  '----- no AC detected
                errCode = _MCERun.CloseCommport(Me.UI.ActiveSelection.isPractice)
                DisplayExitButton(True)
                BtnExit.Enabled = True
                Return False

            End If

            AddToTestText("")
            AddToTestText(MultiLang.Translate("Capacitance Lead 1 to Ground"))
            ' Optional discharge before the first measurement; it uses a fixed value of 10, not
            ' the resistance discharge time.
            If _MCERun.MagneticDischargeOn Then

                cancelTest = MagneticDischarge(errCode, 10)

            End If
            HighLightRow(ePhases.CapacitanceLead1ToGround)
            ' Lead 1 is measured to ground. A return code of 1 means success, and every other code
            ' aborts the whole test with the message from the capture.
            errCode = _MCERun.CaptureCapToGND(_calibrationValue, 1, _
                                        _capToGroundVal, ock, AssemblyLocation, msg, Me.UI.ActiveSelection.isPractice)
            AddToTestText(msg)
            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If


            ProgressBar2.Increment(1)
            ' Grades the captured capacitance against its over/type IDs and sets the row status;
            ' the test continues regardless of the grade.
            Me.CheckValue(_capDataStatus, _
                         _belmemexMlocOverID_Cap, _belmemexMlocTypeID_Cap, _
                         _capToGroundVal, ePhases.CapacitanceLead1ToGround)


            ' A user stop is honoured between every measurement, so the test can end partway with
            ' some rows already graded.
            If UserRequestedStopTest() Then Return False
            HighLightRow(ePhases.Resistance1Lead1_2)

            ' This discharge runs twice in a row, each with a value of 10, before the first
            ' resistance reading.
            If _MCERun.MagneticDischargeOn Then

                cancelTest = MagneticDischarge(errCode, 10)
                cancelTest = MagneticDischarge(errCode, 10)
            End If

            ' Short pause after discharging, before the resistance capture starts.
            ClsUtil.pause(500)
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Resistance Test Lead 1 to 2"))


            ' Lead pair code 12. The 1-2 result goes to index 0 of `_resisVals`, 2-3 goes to index
            ' 2 and 3-1 to index 1; the inductance arrays use the same mapping.
            errCode = _MCERun.CaptureResPhToPh(_calibrationValue, 0, _
                                    12, _scaleFactor, _initialScale, _
                                    _actualScale, _resisVals(0), ock, AssemblyLocation, _
                                    msg, Me.UI.ActiveSelection.isPractice)

            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)
            DisplayOffsetCheck()
            Me.CheckValue(_resValsDataStatus(0), _
                         _belmemexMlocOverID_ResPHtoPH(0), _belmemexMlocTypeID_ResPHtoPH(0), _
                         _resisVals(0), ePhases.Resistance1Lead1_2)

            ' The capture message is shown only when `CheckValue` leaves this row's status True.
            If _resValsDataStatus(0) Then

                AddToTestText(msg)
            End If
            If UserRequestedStopTest() Then Return False

            ' Between resistance readings, the configurable `MagneticDischargeTime_R` is used
            ' instead of the fixed 10.
            If _MCERun.MagneticDischargeOn_R Then

                cancelTest = MagneticDischarge(errCode, _MCERun.MagneticDischargeTime_R)
            End If

            HighLightRow(ePhases.Resistance1Lead2_3)
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Resistance Test Lead 2 to 3"))

            errCode = _MCERun.CaptureResPhToPh(_calibrationValue, 0, _
                                    23, _scaleFactor, _initialScale, _
                                    _actualScale, _resisVals(2), ock, AssemblyLocation, _
                                    msg, Me.UI.ActiveSelection.isPractice)

            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)
            DisplayOffsetCheck()
            Me.CheckValue(_resValsDataStatus(2), _
                         _belmemexMlocOverID_ResPHtoPH(2), _belmemexMlocTypeID_ResPHtoPH(2), _
                         _resisVals(2), ePhases.Resistance1Lead2_3)

            If _resValsDataStatus(2) Then

                AddToTestText(msg)
            End If
            If UserRequestedStopTest() Then Return False

            If _MCERun.MagneticDischargeOn_R Then

                cancelTest = MagneticDischarge(errCode, _MCERun.MagneticDischargeTime_R)
            End If

            HighLightRow(ePhases.Resistance1Lead3_1)
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Resistance Test Lead 3 to 1"))

            ' The 3-1 pair code comes from `GetPhaseOrder3to1` rather than a literal, unlike the
            ' 12 and 23 pairs.
            errCode = _MCERun.CaptureResPhToPh(_calibrationValue, 0, _
                                      GetPhaseOrder3to1, _scaleFactor, _initialScale, _
                                     _actualScale, _resisVals(1), ock, AssemblyLocation, _
                                      msg, Me.UI.ActiveSelection.isPractice)

            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)
            DisplayOffsetCheck()
            Me.CheckValue(_resValsDataStatus(1), _
                         _belmemexMlocOverID_ResPHtoPH(1), _belmemexMlocTypeID_ResPHtoPH(1), _
                         _resisVals(1), ePhases.Resistance1Lead3_1)

            If _resValsDataStatus(1) Then

                AddToTestText(msg)
            End If
            If UserRequestedStopTest() Then Return False
            HighLightRow(ePhases.Resistance1ImblStatus)

            ' Derives the imbalance status from the three per-pair resistance statuses. Only a
            ' status of 0 lets the real imbalance be computed.
            UpdateLCStatus(_resImblLCStatus, _resValsDataStatus)

            If _resImblLCStatus = 0 Then

                ' Arguments are passed in index order 0, 1, 2, which is pairs 1-2, 3-1, 2-3.
                errCode = _MCERun.CalculateResImbal(_resisVals(0), _resisVals(1), _
                                                    _resisVals(2), _resImbl, _
                                                    ock)
            Else
                ' When any pair blocks the calculation, 2 is stored as the imbalance and the
                ' status is passed on to `CheckValue` as its last argument.
                _resImbl = 2
            End If


            ' Flags that the resistance imbalance step ran, for code that reads these fields
            ' later.
            _doResImb = True
            Me.CheckValue(_resImblDataStatus, _
                         _belmemexMlocOverID_ResImbl, _belmemexMlocTypeID_ResImbl, _
                         _resImbl, ePhases.Resistance1ImblStatus, , , , , _resImblLCStatus)

            ProgressBar2.Increment(1)
            AddToTestText("")

            If _MCERun.MagneticDischargeOn_R Then

                cancelTest = MagneticDischarge(errCode, 10)
            End If
            ' The discharge phase uses the secondary progress bar and label, and hides them again
            ' once the loop finishes.
            lblIndvTests.Text = MultiLang.Translate("Discharge Progress")
            ProgressBar1.Visible = True
            lblIndvTests.Visible = True

            errCode = _MCERun.SupplyShort(AssemblyLocation, Me.UI.ActiveSelection.isPractice)

            ' 20 increments of one each over 20 steps fill the bar exactly. Each step pauses 10
            ' and checks for a user stop, so a stop can interrupt the discharge wait.
            ProgressBar1.Maximum = 20

            For ldx As Integer = 1 To 20

                ClsUtil.pause(10)
                If UserRequestedStopTest() Then Return False
                ProgressBar1.Increment(1)

            Next

            ProgressBar1.Visible = False
            lblIndvTests.Visible = False


            If UserRequestedStopTest() Then Return False
            ' Inductance capture for each pair is given that pair's resistance; here that is index
            ' 0 for 1-2, so the resistance steps must run first.
            HighLightRow(ePhases.InductanceLead1_2)

            AddToTestText("")
            AddToTestText(MultiLang.Translate("Inductance Test Lead 1 to 2"))
            DisplayTestFrequency()
            '----- capture inductance for lead 1 to 2
            errCode = _MCERun.CaptureIndPhToPh(_calibrationValue, _resisVals(0), 12, _
                                   _testFreq, _indVals(0), ock, AssemblyLocation, _
                                   msg, Me.UI.ActiveSelection.isPractice)


            ' Same abort rule as for resistance: any code other than 1 stops the test.
            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)

            ' Unlike the other rows, the inductance rows pass the test frequency and True, so the
            ' graded value goes with `_testFreq`.
            Me.CheckValue(_indValsDataStatus(0), _
                         _belmemexMlocOverID_IndPHtoPH(0), _belmemexMlocTypeID_IndPHtoPH(0), _
                         _indVals(0), ePhases.InductanceLead1_2, , _testFreq, True)
            AddToTestText(msg)
            If UserRequestedStopTest() Then Return False
            HighLightRow(ePhases.InductanceLead2_3)

            AddToTestText("")
            AddToTestText(MultiLang.Translate("Inductance Test Lead 2 to 3"))
            DisplayTestFrequency()
            '----- capture inductance for lead 2 to 3

            errCode = _MCERun.CaptureIndPhToPh(_calibrationValue, _resisVals(2), 23, _
                                    _testFreq, _indVals(2), ock, AssemblyLocation, _
                                    msg, Me.UI.ActiveSelection.isPractice)


            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)

            Me.CheckValue(_indValsDataStatus(2), _
                                    _belmemexMlocOverID_IndPHtoPH(2), _belmemexMlocTypeID_IndPHtoPH(2), _
                                    _indVals(2), ePhases.InductanceLead2_3, , _testFreq, True)
            AddToTestText(msg)
            If UserRequestedStopTest() Then Return False
            HighLightRow(ePhases.InductanceLead3_1)

            AddToTestText("")
            AddToTestText(MultiLang.Translate("Inductance Test Lead 3 to 1"))
            DisplayTestFrequency()
            '-----capture inductance for lead 3 to 1
            errCode = _MCERun.CaptureIndPhToPh(_calibrationValue, _resisVals(1), GetPhaseOrder3to1, _
                                _testFreq, _indVals(1), ock, AssemblyLocation, _
                                msg, Me.UI.ActiveSelection.isPractice)


            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)


            Me.CheckValue(_indValsDataStatus(1), _
                                    _belmemexMlocOverID_IndPHtoPH(1), _belmemexMlocTypeID_IndPHtoPH(1), _
                                    _indVals(1), ePhases.InductanceLead3_1, , _testFreq, True)

            AddToTestText(msg)
            If UserRequestedStopTest() Then Return False
            HighLightRow(ePhases.InductanceLIndImblStatus)

            ' The imbalance is computed only when all three inductance statuses allow it;
            ' otherwise 2 is stored.
            UpdateLCStatus(_indImblLCStatus, _indValsDataStatus)

            If _indImblLCStatus = 0 Then

                ' Each inductance is formatted to the resolution used for display at `_testFreq`
                ' and parsed back, so the imbalance works on the rounded values and not the raw
                ' ones. A culture whose format `Single.Parse` cannot read would throw here.
                Dim cmp1 As Single = Single.Parse(ResolutionFormatter.FormatValueForResolution(_indVals(0), 38, 3, _testFreq))
                Dim cmp2 As Single = Single.Parse(ResolutionFormatter.FormatValueForResolution(_indVals(1), 119, 3, _testFreq))
                Dim cmp3 As Single = Single.Parse(ResolutionFormatter.FormatValueForResolution(_indVals(2), 120, 3, _testFreq))

                ' Inputs are ordered 1-2, 3-1, 2-3, the same order as the resistance imbalance.
                errCode = _MCERun.CalculateIndImbal(cmp1, cmp2, cmp3, _
                                                     _indImbl, ock)


            Else
                _indImbl = 2
            End If


            _doIndImb = True
            'round this guy to 2 places
            _indImbl = System.Math.Round(_indImbl, 2, MidpointRounding.AwayFromZero)
            ' The imbalance graded here has already been rounded to 2 decimals away from zero; for
            ' example 4.5678 becomes 4.57. This applies to the fallback value 2 as well.
            Me.CheckValue(_indImblDataStatus, _
         _belmemexMlocOverID_IndImbl, _belmemexMlocTypeID_IndImbl, _
         _indImbl, ePhases.InductanceLIndImblStatus, , , , , _indImblLCStatus)
            ' The average uses its own status, derived from the same inductance statuses as the
            ' imbalance.
            _doIndAve = True
            'calculate average inductance
            UpdateLCStatus(_aveIndLCStatus, _indValsDataStatus)


            If _aveIndLCStatus = 0 Then

                ' Plain mean of the raw, unrounded values. For example, 10, 12 and 14 give 12.
                _inductanceAverage = (_indVals(0) + _indVals(1) + _indVals(2)) / 3
            Else
                ' The same fallback value of 2 as the imbalances when any pair's status blocks the
                ' calculation.
                _inductanceAverage = 2
            End If


            'display average
          Me.CheckValue(_aveIndDataStatus, _
                       _belmemexMlocOverID_AveInd, _
                       _belmemexMlocTypeID_AveInd, _
                       _inductanceAverage, ePhases.AverageInductanceStatus, False, , , , _aveIndLCStatus)


            ProgressBar2.Increment(1)


            ' Leads 1 to 4 are checked in turn. Each one updates its grid cell and the status
            ' window from `ock` before the range test, so a failing lead is still shown.
            HighLightRow(ePhases.Phase1LeadCheck)
            AddToTestText("")

            errCode = _MCERun.LeadCheck(_calibrationValue, 1, baseCurrent, ock, AssemblyLocation, msg, Me.UI.ActiveSelection.isPractice)
            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)

            UpdateLeadCheckCell(ePhases.Phase1LeadCheck, ock)
            AddLeadCheckStatusToStatusWindow(1, ock)
            DeHighLightRow(ePhases.Phase1LeadCheck)


            ' Fails when the reading lies outside the limits. Values equal to either limit pass
            ' because the comparisons are strict.
            If baseCurrent > _MCERun.MaximumLeadCheckImpedance Or _
                baseCurrent < _MCERun.MinimumLeadCheckImpedance Then

                LeadFailure()
                Return False

            End If

            If UserRequestedStopTest() Then Return False
            HighLightRow(ePhases.Phase2LeadCheck)

            errCode = _MCERun.LeadCheck(_calibrationValue, 2, baseCurrent, ock, AssemblyLocation, msg, Me.UI.ActiveSelection.isPractice)

            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)

            UpdateLeadCheckCell(ePhases.Phase2LeadCheck, ock)
            AddLeadCheckStatusToStatusWindow(2, ock)
            DeHighLightRow(ePhases.Phase2LeadCheck)


            If baseCurrent > _MCERun.MaximumLeadCheckImpedance Or _
                baseCurrent < _MCERun.MinimumLeadCheckImpedance Then

                LeadFailure()
                Return False

            End If
            If UserRequestedStopTest() Then Return False
            HighLightRow(ePhases.Phase3LeadCheck)

            errCode = _MCERun.LeadCheck(_calibrationValue, 3, baseCurrent, ock, AssemblyLocation, msg, Me.UI.ActiveSelection.isPractice)

            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)
            UpdateLeadCheckCell(ePhases.Phase3LeadCheck, ock)
            AddLeadCheckStatusToStatusWindow(3, ock)
            DeHighLightRow(ePhases.Phase3LeadCheck)
            If baseCurrent > _MCERun.MaximumLeadCheckImpedance Or _
                baseCurrent < _MCERun.MinimumLeadCheckImpedance Then

                LeadFailure()
                Return False

            End If
            If UserRequestedStopTest() Then Return False
            HighLightRow(ePhases.LeadCheckLead4)
            ' Lead 4 follows the same pattern as leads 1 to 3.
            errCode = _MCERun.LeadCheck(_calibrationValue, 4, baseCurrent, ock, AssemblyLocation, msg, Me.UI.ActiveSelection.isPractice)

            If errCode <> 1 Then
                TestStartError(msg)
                Return False
            End If
            ProgressBar2.Increment(1)
            UpdateLeadCheckCell(ePhases.LeadCheckLead4, ock)
            AddLeadCheckStatusToStatusWindow(4, ock)
            DeHighLightRow(ePhases.LeadCheckLead4)
            If baseCurrent > _MCERun.MaximumLeadCheckImpedance Or _
                baseCurrent < _MCERun.MinimumLeadCheckImpedance Then

                LeadFailure()
                Return False

            End If
            If UserRequestedStopTest() Then Return False


            ' Called only after all four lead checks pass. It uses the resistances stored above.
            CalcResistance(ePhases.DCResistance)
            ' The extra progress step is taken only when no PI test follows, which suggests the
            ' bar's length depends on `_doPITest`.
            If Not _doPITest Then
                ProgressBar2.Increment(1)

            End If
            Return True


        Catch ex As Exception
            ' Logs the error with the method name, then passes the exception on to the caller.
            Debug.DisplayError(ex, "Error occurred in StandardTest.ACStandard")
            Throw ex

        End Try


    End Function


End Class
End Namespace
