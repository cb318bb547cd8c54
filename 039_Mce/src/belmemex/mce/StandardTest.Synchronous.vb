' Runs the synchronous-motor test sequence for the StandardTest form. It checks all leads,
' measures capacitance to ground, then phase-to-phase resistance with a temperature-corrected
' copy, then a timed discharge. It continues with phase-to-phase inductance and three lead checks
' before accumulating leg values. Each capture goes through _MCERun, aborts via TestStartError
' when its status isn't 1, advances ProgressBar2, and passes the reading to CheckValue with its
' grid row. Resistance must run before inductance, because _resisVals(0) feeds CaptureIndPhToPh.
Option Strict Off
Option Explicit On

Imports belmemex.util
Imports belmemex.util.ClsUtil
Imports ZenroLin

Namespace belmemex.mce
Partial Public Class StandardTest
	Inherits Global.belmemex.util.BelmemexForm

	''' <summary>
	''' Returns True only when _userStopTest is set, after closing the comm port and showing BtnExit
	''' so the form can be left; otherwise it returns the Function's default of False.
	''' </summary>
	Private Function UserRequestedStopTest() As Boolean

		If _userStopTest Then
			Dim status2 As Integer = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
			BtnExit.Enabled = True
			BtnExit.Visible = True
			Return True
		Else

		End If
	End Function

    ''' <summary>
    ''' Both branches give 13, whatever isMSeries holds.
    ''' </summary>
    Private Function GetPhaseOrder3to1() As Short
        If UI.isMSeries Then
            Return 13
        Else
            Return 13
        End If
    End Function

	''' <summary>
	''' Returns True only when every step completes. A failed lead test, a capture status other than
	''' 1, a lead-check impedance above MaximumLeadCheckImpedance, or a user stop each end the
	''' sequence with False.
	''' </summary>
	Private Function Synchronous() As Boolean
		Dim status As Integer
		Dim status2 As Integer
		Dim leadCheckVal As Single
		Dim errMsg As String = ""

		Dim TestRet As Boolean

		AddToTestText(MultiLang.Translate("Ambient Temperature = ") & getPreferredTemperatureValue())
		AddToTestText("")

		'  TestAllLeads and return if not good.
		TestRet = TestAllLeads(3)
		' The comm port is closed here because no later step runs after a failed lead test.
		If Not TestRet Then
			status = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
			Return False
		End If
		'Step 5
		HighLightRow(3)

		AddToTestText("")
		AddToTestText(MultiLang.Translate("Capacitance Lead 1 to Ground"))

		' The discharge result is stored in TestRet but never checked before the capture.
		If _MCERun.MagneticDischargeOn Then
			TestRet = MagneticDischarge(status, 10)
		End If

		' A status of 1 means success; errMsg is either handed to TestStartError on failure or
		' written to the log afterwards.
		status = _MCERun.CaptureCapToGND(_calibrationValue, 1, _capToGroundVal, status2, AssemblyLocation, errMsg, UI.ActiveSelection.isPractice)

		If status <> 1 Then
			TestStartError(errMsg, False, False, False)
			Return False
		End If
		ProgressBar2.Increment(1)
		AddToTestText(errMsg)

		' Row 3 matches the row highlighted for this step.
		CheckValue(_capDataStatus, _belmemexMlocOverID_Cap, _belmemexMlocTypeID_Cap, _capToGroundVal, 3, True, 0, False, "", 0, -1)

		If UserRequestedStopTest() Then
			Return False
		End If

		'- STEP 6  Measure Resistance Phase to Phase


		HighLightRow(4)
		If _pauseIsOn Then
			pause(500)
		End If

		' When enabled, the discharge runs twice before the resistance measurement.
		If _MCERun.MagneticDischargeOn Then
			TestRet = MagneticDischarge(status, 10)
			TestRet = MagneticDischarge(status, 10)
		End If
		AddToTestText("")
		AddToTestText(MultiLang.Translate("Resistance Test Lead 1 to 2"))
		' Besides _resisVals(0), this fills _initialScale and _actualScale, which
		' DisplayOffsetCheck reports next.
		status = _MCERun.CaptureResPhToPh(_calibrationValue, 0, 12, _scaleFactor, _initialScale, _actualScale, _resisVals(0), status2, AssemblyLocation, errMsg, UI.ActiveSelection.isPractice)

		If status <> 1 Then
			TestStartError(errMsg, False, False, False)
			Return False
		End If
		ProgressBar2.Increment(1)

		DisplayOffsetCheck()

		CheckValue(_resValsDataStatus(0), _belmemexMlocOverID_ResPHtoPH(0), _belmemexMlocTypeID_ResPHtoPH(0), _resisVals(0), 4, True, 0, False, "", 0, -1)

		' errMsg is logged only when CheckValue leaves a nonzero data status for the reading.
		If _resValsDataStatus(0) <> 0 Then
			AddToTestText(errMsg)
		End If

		' The corrected value comes from the raw lead 1 to 2 reading, _ambTemp and the asset
		' section; the returned status is overwritten without being checked.
		status = ResistanceCalculations.CalculateResPhToPhCorrected(_resisVals(0), _corrRes12, _ambTemp, _belmemexAssetSectionId)
		_doCorrPhToPh = True
		CheckValue(_corrRes12DataStatus, _belmemexMlocOverID_CorrRes12, _belmemexMlocTypeID_CorrRes12, _corrRes12, 0, False, 0, False, "", 0, -1)

		If UserRequestedStopTest() Then
			Return False
		End If

		'Step 7
		AddToTestText("")

		' Unlike the earlier discharges, this one runs regardless of MagneticDischargeOn.
		TestRet = MagneticDischarge(status, 10)

		lblIndvTests.Text = MultiLang.Translate("Discharge Progress")
		ProgressBar1.Visible = True
		lblIndvTests.Visible = True

		status = _mcerun.SupplyShort(AssemblyLocation, UI.ActiveSelection.isPractice)

		ProgressBar1.Maximum = 20

		' Twenty ticks of 500 ms give roughly a 10 second wait after SupplyShort, polling for a
		' stop on each tick so the wait can be cut short.
		For i As Integer = 1 To 20
			pause(500)

			If UserRequestedStopTest() Then
				Return False
			End If
			ProgressBar1.Increment(1)
		Next i
		ProgressBar1.Visible = False
		lblIndvTests.Visible = False

		If UserRequestedStopTest() Then
			Return False
		End If

		'STEP 8  Measure Inductance Phase to Phase
		HighLightRow(5)

		AddToTestText("")
		AddToTestText(MultiLang.Translate("Inductance Test Lead 1 to 2"))
        DisplayTestFrequency()

        ' Uses the step 6 resistance and _testFreq, so _resisVals(0) must already hold the lead 1
        ' to 2 reading.
        status = _MCERun.CaptureIndPhToPh(_calibrationValue, _resisVals(0), 12, _testFreq, _indVals(0), status2, AssemblyLocation, errMsg, UI.ActiveSelection.isPractice)

        If status <> 1 Then
            TestStartError(errMsg, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)

        CheckValue(_indValsDataStatus(0), _belmemexMlocOverID_IndPHtoPH(0), _belmemexMlocTypeID_IndPHtoPH(0), _indVals(0), 5, True, _testFreq, True, "", 0, -1)
        AddToTestText(errMsg)

        If UserRequestedStopTest() Then
            Return False
        End If


        '- STEP 9  Lead Check Phase 1

		HighLightRow(6)

		AddToTestText("")

		' Only this first lead check uses LC_NO_CAL; the checks for phases 2 and 3 use
		' LC_WITH_CAL, and phase 3 is requested with 4, not 3.
		status = _MCERun.LeadCheck(_calibrationValue, 1, leadCheckVal, status2, AssemblyLocation, errMsg, UI.ActiveSelection.isPractice, eLeadCheckMode.LC_NO_CAL)
		If status <> 1 Then
			TestStartError(errMsg, False, False, False)
			Return False
		End If
		ProgressBar2.Increment(1)

		UpdateLeadCheckCell(6, status2)
        AddLeadCheckStatusToStatusWindow(1, status2)

        DeHighLightRow(6)
        ' The cell and status window are updated before this comparison, so a failing lead still
        ' shows its result.
        If leadCheckVal > _MCERun.MaximumLeadCheckImpedance Then
            LeadFailure()
            Return False
        End If

        If UserRequestedStopTest() Then
            Return False
        End If

        '- STEP 10  Lead Check Phase 2
        HighLightRow(7)

        status = _MCERun.LeadCheck(_calibrationValue, 2, leadCheckVal, status2, AssemblyLocation, errMsg, UI.ActiveSelection.isPractice, eLeadCheckMode.LC_WITH_CAL)
        If status <> 1 Then
            TestStartError(errMsg, False, False, False)
            Return False
        End If
        ProgressBar2.Increment(1)

        UpdateLeadCheckCell(7, status2)
        AddLeadCheckStatusToStatusWindow(2, status2)
        DeHighLightRow(7)
		If leadCheckVal > _MCERun.MaximumLeadCheckImpedance Then
			LeadFailure()
			Return False
		End If

		If UserRequestedStopTest() Then
			Return False
		End If

		'- STEP 11  Lead Check Phase 3
		HighLightRow(8)

		status = _MCERun.LeadCheck(_calibrationValue, 4, leadCheckVal, status2, AssemblyLocation, errMsg, UI.ActiveSelection.isPractice, eLeadCheckMode.LC_WITH_CAL)
		If status <> 1 Then
			TestStartError(errMsg, False, False, False)
			Return False
		End If
        ProgressBar2.Increment(1)

        UpdateLeadCheckCell(8, status2)
        AddLeadCheckStatusToStatusWindow(4, status2)
        DeHighLightRow(8)
        If leadCheckVal > _MCERun.MaximumLeadCheckImpedance Then
			LeadFailure()
			Return False
		End If

		If UserRequestedStopTest() Then
			Return False
		End If

		'STEP 12  Accumulate the Leg (Phase) values
		TestRet = CalcResistance(9)
		' The final progress tick happens here only when no PI test is to follow.
		If _doPITest = False Then
			ProgressBar2.Increment(1)
		End If

		Return True

	End Function

	''' <summary>
	''' Logs the initial scale, and the actual scale only when the two differ.
	''' </summary>
	Private Sub DisplayOffsetCheck()
		' Translate Offset Check
		AddToTestText(MultiLang.Translate("Offset Check"))

		' 1st SCANSTAT String
		AddToTestText(MultiLang.TranslateFormat("{0} Scale", _initialScale))

		' 2nd SCANSTAT String
		If _initialScale.Equals(_actualScale) = False Then
			AddToTestText(MultiLang.TranslateFormat("{0} Scale", _actualScale))
		End If
	End Sub

	Private Sub DisplayTestFrequency()
		' Exactly 1200 Hz is labelled low range; any other value, such as 120, is labelled high
		' range.
		If _testFreq = 1200 Then
			AddToTestText(MultiLang.Translate("Low Range - ") & _testFreq & MultiLang.Translate(" Hz"))
		Else
			AddToTestText(MultiLang.Translate("High Range - ") & _testFreq & MultiLang.Translate(" Hz"))
		End If
	End Sub

End Class
End Namespace
