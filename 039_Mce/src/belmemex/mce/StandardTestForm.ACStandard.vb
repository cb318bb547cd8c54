' Runs the AC part of a standard test on the form by driving `_MCERun` through a fixed sequence: a
' lead test, capacitance to ground, three lead-pair resistances and their imbalance, a timed
' supply short, three lead-pair inductances with their imbalance and average, four AC-only lead
' checks and a closing resistance calculation. Each step highlights its grid row, writes
' translated text to the test log, advances ProgressBar2 and records the reading through
' CheckValue with the same row number. Readings are kept in form fields such as `_ResisVals`,
' `_IndVals` and their status arrays, and later steps read them. The order therefore matters:
' inductance captures and both imbalance figures depend on values stored earlier.
Option Explicit On
Option Infer Off

Imports belmemex.util
Imports ZenroLin.Simplified

Namespace belmemex.mce




Partial Public Class StandardTestForm
    Inherits System.Windows.Forms.Form
    Implements IFormStackable
#Region "Interface implementation"


#End Region

#Region "Private vars"

#End Region

#Region "Declarations"

#End Region

#Region "Interface methods"
#End Region

#Region "Private methods"

    ''' <summary>
    ''' Runs every AC step in a fixed order and returns True only when all of them finish. Any
    ''' capture that does not return 1 reports through TestStartError and returns False, and so does
    ''' an operator stop. If an exception is caught, the function shows it and returns False.
    ''' </summary>
    Private Function ACStandard() As Boolean
        Dim cont_test As Boolean
        Dim ret As Integer
        Dim runNumber As Integer
        Dim statusStr As String = ""
        ' Filled by each LeadCheck call and compared against the instrument's minimum and maximum
        ' lead-check impedance.
        Dim Z As Single
        Try

            ' The log opens with the ambient temperature, shown in the preferred unit.
            AddToTestText(MultiLang.Translate("Ambient Temperature = ") & getPreferredTemperatureValue())

            AddToTestText("")
            ' A failed lead test closes the comm port and shows the exit button here instead of
            ' going through TestStartError.
            If TestAllLeads(4) = False Then
                ret = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                DisplayExitButton(True)
                Return False
            End If

            AddToTestText("")
            AddToTestText(MultiLang.Translate("Capacitance Lead 1 to Ground"))
            ' When magnetic discharge is enabled, the discharge runs before the capacitance
            ' capture.
            If _MCERun.MagneticDischargeOn = True Then ACStandard = MagneticDischarge(ret, 10)
            ' Grid rows follow the test order: capacitance 4, resistances 5–7, resistance
            ' imbalance 8, inductances 9–11, inductance imbalance 12, lead checks 13–16, and the
            ' resistance calculation 17.
            HighLightRow(4)
            ' The capture fills `_Cap`, runNumber and statusStr, which the following lines log and
            ' check.
            ret = _MCERun.CaptureCapToGND(_calValue, 1, _
                                          _Cap, runNumber, AssemblyLocation, statusStr, _
                                          UI.ActiveSelection.isPractice)

            AddToTestText(statusStr)

            ' A return code of 1 means the capture succeeded. Any other code ends the whole AC
            ' sequence.
            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If

            ' ProgressBar2 advances by one after each completed step.
            ProgressBar2.Increment(1)
            CheckValue(_CapDataStatus, _
                       _belmemexMlocOverID_Cap, _
                       _belmemexMlocTypeID_Cap, _
                       _Cap, 4, True, 0.0, False, "", 0, -1)

            ' The operator's stop request is checked between steps, so a stop takes effect only
            ' after the current capture finishes.
            If UserRequestedStopTest() Then
                Return False
            End If

            'Start the second test
            HighLightRow(5)
            If _MCERun.MagneticDischargeOn = True Then ACStandard = MagneticDischarge(ret, 10)
            ' A short pause follows the discharge, before the first resistance capture.
            ClsUtil.pause(500)
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Resistance Test Lead 1 to 2"))
            ' The pair code selects the leads, and the result slot does not follow run order: 1–2
            ' goes to index 0, 2–3 to index 2 and 3–1 to index 1. The same mapping is used for the
            ' inductance arrays.
            ret = _MCERun.CaptureResPhToPh(_calValue, 0, 12,
                                           _scaleFactor, _initialScale, _actualScale, _ResisVals(0), runNumber, AssemblyLocation, statusStr, UI.ActiveSelection.isPractice)

            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If
            ProgressBar2.Increment(1)
            ' The offset check is shown before each resistance reading is judged.
            DisplayOffsetCheck()
            CheckValue(_ResValsDataStatus(0),
                       _belmemexMlocOverID_ResPHtoPH(0),
                       _belmemexMlocTypeID_ResPHtoPH(0),
                       _ResisVals(0),
                       5,
                       True,
                       0.0,
                       False,
                       "",
                       0,
                       -1)
            ' Resistance status text is logged only when CheckValue marks the reading with a
            ' non-zero status. Capacitance and inductance status is always logged.
            If _ResValsDataStatus(0) <> 0 Then AddToTestText(statusStr)
            If UserRequestedStopTest() Then
                Return False
            End If
            ' Between resistance captures, the discharge uses the instrument's resistance-specific
            ' discharge time.
            If _MCERun.MagneticDischargeOn_R Then ACStandard = MagneticDischarge(ret, _MCERun.MagneticDischargeTime_R)
            HighLightRow(6)
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Resistance Test Lead 2 to 3"))
            ret = _MCERun.CaptureResPhToPh(_calValue, 0, 23, _scaleFactor, _initialScale, _actualScale, _ResisVals(2), runNumber, AssemblyLocation, statusStr, Me.UI.ActiveSelection.isPractice)

            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If
            ProgressBar2.Increment(1)

            DisplayOffsetCheck()
            CheckValue(_ResValsDataStatus(2), _
                       _belmemexMlocOverID_ResPHtoPH(2), _
                       _belmemexMlocTypeID_ResPHtoPH(2), _
                       _ResisVals(2), 6, True, 0.0, False, "", 0, -1)
            If _ResValsDataStatus(2) <> 0 Then AddToTestText(statusStr)
            If UserRequestedStopTest() Then
                Return False
            End If
            If _MCERun.MagneticDischargeOn_R Then ACStandard = MagneticDischarge(ret, _MCERun.MagneticDischargeTime_R)
            'Start the third test
            HighLightRow(7)
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Resistance Test Lead 3 to 1"))
            ' The 3–1 pair code comes from GetPhaseOrder3to1 instead of a fixed number like the
            ' other two pairs.
            ret = _MCERun.CaptureResPhToPh(_calValue, 0, GetPhaseOrder3to1(), _scaleFactor, _initialScale, _actualScale, _ResisVals(1), runNumber, AssemblyLocation, statusStr, UI.ActiveSelection.isPractice)

            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If

            ProgressBar2.Increment(1)

            DisplayOffsetCheck()
            CheckValue(_ResValsDataStatus(1), _
                       _belmemexMlocOverID_ResPHtoPH(1), _
                       _belmemexMlocTypeID_ResPHtoPH(1), _
                       _ResisVals(1), 7, True, 0.0, False, "", 0, -1)
            If _ResValsDataStatus(1) <> 0 Then AddToTestText(statusStr)

            If UserRequestedStopTest() Then
                Return False
            End If
            'Start the fourth test
            HighLightRow(8)

            ' The three resistance statuses are combined into one. Imbalance is calculated only
            ' when that combined status is Pass.
            UpdateLCStatus(_ResImblLCStatus, _ResValsDataStatus)
            If _ResImblLCStatus = LeadCheckStatus.Pass Then
                ' The arguments are passed in slot order, so the pairs go in as 1–2, 3–1, 2–3.
                ret = _MCERun.CalculateResImbal(_ResisVals(0), _ResisVals(1), _ResisVals(2),
                                                _ResImbl, runNumber)
            Else
                ' With any non-passing resistance, the fixed value 2 is stored and the non-passing
                ' status goes to CheckValue.
                _ResImbl = 2
            End If
            _doResImb = True

            ' Unlike the single readings, the lead-check status is passed as the tenth argument
            ' here.
            CheckValue(_ResImblDataStatus,
                       _belmemexMlocOverID_ResImbl,
                       _belmemexMlocTypeID_ResImbl,
                       _ResImbl, 8, True, 0.0, False, "", _ResImblLCStatus, -1)
            ProgressBar2.Increment(1)
            AddToTestText("")
            ' The discharge before the supply short is gated by the resistance discharge flag but
            ' uses the value 10.
            If _MCERun.MagneticDischargeOn_R Then ACStandard = MagneticDischarge(ret, 10)
            lblIndvTests.Text = MultiLang.Translate("Discharge Progress")
            ProgressBar1.Visible = True
            lblIndvTests.Visible = True
            ' After the supply short, the loop waits 20 pauses and advances ProgressBar1 one step
            ' per pause. The stop request is checked on every pass, so the operator can abort
            ' during the wait.
            ret = _MCERun.SupplyShort(AssemblyLocation, UI.ActiveSelection.isPractice)

            ProgressBar1.Maximum = 20
            For ndx As Integer = 1 To 20
                ClsUtil.pause(500)
                If UserRequestedStopTest() Then
                    Return False
                End If
                ProgressBar1.Increment(1)
            Next
            ProgressBar1.Visible = False
            lblIndvTests.Visible = False

            If UserRequestedStopTest() Then
                Return False
            End If
            'Start the fifth test
            HighLightRow(9)
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Inductance Test Lead 1 to 2"))
            ' The test frequency is shown before each inductance capture, and `_testFreq` is also
            ' passed to CheckValue with its flag set to True.
            DisplayTestFrequency()
            ' Each inductance capture takes the resistance of the same lead pair, so the
            ' resistance steps must run first: 1–2 uses `_ResisVals(0)`, 2–3 uses index 2 and 3–1
            ' uses index 1.
            ret = _MCERun.CaptureIndPhToPh(_calValue, _ResisVals(0), 12,
                                           _testFreq,
                                           _IndVals(0),
                                           runNumber, AssemblyLocation, statusStr, UI.ActiveSelection.isPractice)

            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If
            ProgressBar2.Increment(1)
            CheckValue(_IndValsDataStatus(0), _
                       _belmemexMlocOverID_IndPHtoPH(0), _
                       _belmemexMlocTypeID_IndPHtoPH(0), _
                       _IndVals(0), 9, True, _testFreq, True, "", 0, -1)
            AddToTestText(statusStr)
            If UserRequestedStopTest() Then
                Return False
            End If
            HighLightRow(10)
            AddToTestText("")

            AddToTestText(MultiLang.Translate("Inductance Test Lead 2 to 3"))
            DisplayTestFrequency()
            ret = _MCERun.CaptureIndPhToPh(_calValue, _ResisVals(2),
                                           23, _testFreq,
                                           _IndVals(2), runNumber, AssemblyLocation, statusStr, Me.UI.ActiveSelection.isPractice)
            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If
            ProgressBar2.Increment(1)
            CheckValue(_IndValsDataStatus(2), _
                       _belmemexMlocOverID_IndPHtoPH(2), _
                       _belmemexMlocTypeID_IndPHtoPH(2), _
                       _IndVals(2), 10, True, _testFreq, True, "", 0, -1)
            AddToTestText(statusStr)
            If UserRequestedStopTest() Then
                Return False
            End If

            HighLightRow(11)
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Inductance Test Lead 3 to 1"))
            DisplayTestFrequency()
            ret = _MCERun.CaptureIndPhToPh(_calValue, _ResisVals(1),
                                           GetPhaseOrder3to1(), _testFreq,
                                           _IndVals(1), runNumber, AssemblyLocation, statusStr, UI.ActiveSelection.isPractice)

            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If

            ProgressBar2.Increment(1)
            CheckValue(_IndValsDataStatus(1), _
                       _belmemexMlocOverID_IndPHtoPH(1), _
                       _belmemexMlocTypeID_IndPHtoPH(1), _
                       _IndVals(1), 11, True, _testFreq, True, "", 0, -1)

            AddToTestText(statusStr)
            If UserRequestedStopTest() Then
                Return False
            End If
            'Start the seventh test
            HighLightRow(12)

            ' Inductance statuses are combined in the same way. The imbalance and the average are
            ' computed only on Pass.
            UpdateLCStatus(_IndImblLCStatus, _IndValsDataStatus)
            If _IndImblLCStatus = LeadCheckStatus.Pass Then

                Dim l12ind As Single
                Dim l13ind As Single
                Dim l23ind As Single

                ' Each inductance is formatted through ResolutionFormatter and parsed back to
                ' Single. The imbalance is therefore computed from the formatted figures rather
                ' than the raw readings.
                l12ind = Single.Parse(ResolutionFormatter.FormatValueForResolution(_IndVals(0), 38, 3, _testFreq, 3))
                l13ind = Single.Parse(ResolutionFormatter.FormatValueForResolution(_IndVals(1), 119, 3, _testFreq, 3))
                l23ind = Single.Parse(ResolutionFormatter.FormatValueForResolution(_IndVals(2), 120, 3, _testFreq, 3))

                ' l13ind comes from slot 1 (pair 3–1) and l23ind from slot 2 (pair 2–3).
                ret = _MCERun.CalculateIndImbal(l12ind, l13ind, l23ind, _IndImbl, runNumber)
            Else
                _IndImbl = 2
            End If

            _doIndImb = True
            ' Rounds to two decimals with midpoints rounded away from zero. For example, 3.125
            ' becomes 3.13, not the 3.12 that banker's rounding would give. The fixed value 2
            ' passes through unchanged.
            _IndImbl = CType _
                (Math.Round(_IndImbl, 2, MidpointRounding.AwayFromZero),  _
                Single)
            CheckValue(_IndImblDataStatus, _
                       _belmemexMlocOverID_IndImbl, _
                       _belmemexMlocTypeID_IndImbl, _
                       _IndImbl, 12, True, 0.0, False, "", _IndImblLCStatus, -1)
            _doIndAve = True
            UpdateLCStatus(_AveIndLCStatus, _IndValsDataStatus)

            If _AveIndLCStatus = LeadCheckStatus.Pass Then
                ' Plain mean of the three inductances. For example, 10, 12 and 14 give 12.
                _AveInd = (_IndVals(0) + _IndVals(1) + _IndVals(2)) / 3
            Else
                _AveInd = 2
            End If


            ' Row 0 and False are passed, unlike the other CheckValue calls, which pass their
            ' highlighted row and True. Imbalance and average then share a single ProgressBar2
            ' increment.
            CheckValue(_AveIndDataStatus,
                       _belmemexMlocOverID_AveInd,
                       _belmemexMlocTypeID_AveInd, _AveInd, 0, False, 0, False, "", _AveIndLCStatus, -1)
            ProgressBar2.Increment(1)

            HighLightRow(13)
            AddToTestText("")
            ' The four AC-only lead checks run in lead order 1–4 on rows 13–16, and each one
            ' refreshes Z.
            ret = _MCERun.LeadCheck(_calValue, 1, Z, runNumber,
                                    AssemblyLocation, statusStr, Me.UI.ActiveSelection.isPractice, eLeadCheckMode.ACOnly)
            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If
            ProgressBar2.Increment(1)
            UpdateLeadCheckCell(13, runNumber)
            AddLeadCheckStatusToStatusWindow(1, runNumber)
            DeHighLightRow(13)
            ' The cell and status window are updated before the range check, so a failing
            ' impedance is displayed before LeadFailure ends the sequence. A reading exactly at a
            ' limit passes.
            If Z > _MCERun.MaximumLeadCheckImpedance Or Z < _MCERun.MinimumLeadCheckImpedance Then
                LeadFailure()
                Return False
            End If
            If UserRequestedStopTest() Then
                Return False
            End If
            HighLightRow(14)
            ret = _MCERun.LeadCheck(_calValue, 2, Z, runNumber,
                                    AssemblyLocation, statusStr, UI.ActiveSelection.isPractice, eLeadCheckMode.ACOnly)
            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If
            ProgressBar2.Increment(1)

            UpdateLeadCheckCell(14, runNumber)

            AddLeadCheckStatusToStatusWindow(2, runNumber)

            DeHighLightRow(14)

            If Z > _MCERun.MaximumLeadCheckImpedance Or Z < _MCERun.MinimumLeadCheckImpedance Then
                LeadFailure()
                Return False
            End If
            If UserRequestedStopTest() Then
                Return False
            End If

            HighLightRow(15)
            ret = _MCERun.LeadCheck(_calValue, 3, Z, runNumber,
                                    AssemblyLocation, statusStr, UI.ActiveSelection.isPractice, eLeadCheckMode.ACOnly)
            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If

            ProgressBar2.Increment(1)
            UpdateLeadCheckCell(15, runNumber)
            AddLeadCheckStatusToStatusWindow(3, runNumber)

            DeHighLightRow(15)

            If Z > _MCERun.MaximumLeadCheckImpedance Or Z < _MCERun.MinimumLeadCheckImpedance Then
                LeadFailure()
                Return False
            End If

            If UserRequestedStopTest() Then
                Return False
            End If

            HighLightRow(16)
            ret = _MCERun.LeadCheck(_calValue, 4, Z, runNumber,
                                    AssemblyLocation, statusStr, UI.ActiveSelection.isPractice, eLeadCheckMode.ACOnly)
            If ret <> 1 Then
                TestStartError(statusStr, False, False, False)
                Return False
            End If

            ProgressBar2.Increment(1)
            UpdateLeadCheckCell(16, runNumber)
            AddLeadCheckStatusToStatusWindow(4, runNumber)
            DeHighLightRow(16)

            If Z > _MCERun.MaximumLeadCheckImpedance Or Z < _MCERun.MinimumLeadCheckImpedance Then
                LeadFailure()
                Return False
            End If

            If UserRequestedStopTest() Then
                Return False
            End If
            ' The resistance calculation is tied to row 17.
            cont_test = CalcResistance(17)
            ' When `_doPITest` is set, the final ProgressBar2 step is not taken here.
            If Not _doPITest Then
                ProgressBar2.Increment(1)
            End If
            Return True
        Catch ex As Exception
            ' Any exception in the sequence is shown with this context text, and the test reports
            ' failure.
            Debug.DisplayError(ex, "Error occurred in StandardTest.ACStandard")
            Return False
        End Try
    End Function

#End Region

#Region "Properties"
#End Region


#Region " Windows Form Designer generated code "
#End Region

End Class
End Namespace
