' Runs the resistance-to-ground and lead-check parts of a standard test on this form, driving a
' high-voltage tester through _MCERun and writing results to the status text and the data grid.
' GetResistance opens the HV port, steps the supply through standby, power on and the selected
' voltage, charges for MegTime seconds with periodic readings, takes a final reading and always
' leaves through the CloseCommport label. ResistanceLimitCheckPassed and TestStartError handle
' low-limit shutoff and hardware errors along that path. GetResCorrected or
' GetUntestedResCorrected then records the corrected value for a finished or unfinished test.
' Fields such as _userStopTest, _lowLimitError, _ResDataStatus and DataQuality carry state between
' these steps.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports belmemex.util
Imports belmemex.util.DecisionTable
Imports ZenroLin
Imports ZenroLin.Simplified

Namespace belmemex.mce
	Partial Public Class StandardTestForm
		Inherits System.Windows.Forms.Form
		Implements IFormStackable

#Region "Standard Test"

		''' <summary>
		''' Called if test is not run
		''' </summary>
		''' <remarks></remarks>
		Private Sub NoDischarge()
			ProgressBar1.Visible = False
			lblIndvTests.Visible = False
			RTGTimer.Stop()

			' GetResistance opens the HV port only outside practice mode, so the close is skipped
			' in practice as well.
			If (Not IsPractice) Then
				_MCERun.CloseHVCommport(AssemblyLocation, IsPractice, True)
			End If

			ReadResistanceToGroundTestIsAbsolutelyFinished()
		End Sub


		Private Function GetResistance(ByRef Rext As Single, MegTime As Integer) As Boolean
			'***********************************************************************************************************
			'Purpose:
			'  This function measures the resistance to ground at the selected test voltage
			'  for the given charging time.
			'Parameters: 
			'Rext: Holds the measured resistance.
			'MegTime: Time in seconds.
			'Returns:
			'  True if an error occurred, otherwise False.
			'***********************************************************************************************************
			Dim I, j, Rint, Minutes, Seconds As Integer
			Dim CTime As Single
			Dim rc As Integer
			Dim current As Single
			Dim startTime As New DateTime
			Dim Res As Single
			Dim testStatus As Integer
			Dim startTimeString As String
			Dim testString As String = ""
			Dim titleString As String

			' Builds a time literal counting MegTime back from midnight, e.g. 120 gives "#11:58:00
			' PM#" and 30 gives "#11:59:30 PM#".
			If (MegTime Mod 60 = 0) Then
				I = CInt(MegTime / 60)
				startTimeString = "#11:" & 60 - I & ":00 PM#"
			ElseIf (MegTime > 60) Then
				I = CInt(MegTime / 60)
				j = MegTime Mod 60
				startTimeString = "#11:" & 60 - I & ":" & 60 - j & " PM#"
			Else
				startTimeString = "#11:59:" & 60 - MegTime & " PM#"
			End If
			startTime = CType(startTimeString, Date)


			AddToTestText("")
			AddToTestText(MultiLang.Translate("5KV Module - Resistance Lead 1 to Ground"))
			AddToTestText("")
			AddToTestText(MultiLang.Translate("Initializing HV Supply"))


			' In practice mode the whole hardware setup is skipped. Each tester call returns 1 on
			' success; any other value is reported, marks the result True (error) and jumps to the
			' port close.
			If (Not IsPractice) Then
				testStatus = _MCERun.OpenHVCommport(CShort(1), AssemblyLocation, IsPractice) ' 1 = Rug tests

				If (testStatus <> 1) Then
					GetResistance = True
					TestStartError(MultiLang.Translate("Unable To Initiate Tester, Check Battery"), True)
					GetResistance = True
					GoTo CloseCommport
				End If

				If (PauseIsOn) Then ClsUtil.pause(1000) '1 seconds


				testStatus = _MCERun.SetFunction("02", AssemblyLocation, IsPractice) 'set unit to standby mode

				If (testStatus <> 1) Then
					TestStartError(MultiLang.Translate("Unable To Set Measuring Function"), True)
					GetResistance = True
					GoTo CloseCommport
				End If

				If (PauseIsOn) Then ClsUtil.pause(1000) '1 seconds


				' The supply is first ramped to 0 while powered off, switched on, then ramped to
				' _selectedVoltage, so voltage is never applied before the set point is known.
				testStatus = _MCERun.SetUISOWithRamping(0, AssemblyLocation, IsPractice) 'set unit to standby mode

				If (testStatus <> 1) Then
					TestStartError(MultiLang.Translate("Unable To Set Supply Voltage"), True)
					GetResistance = True
					GoTo CloseCommport
				End If

				If (PauseIsOn) Then ClsUtil.pause(1000) '1 seconds

				testStatus = _MCERun.SetHVPowerSupplyOn(AssemblyLocation, IsPractice)

				If (testStatus <> 1) Then
					TestStartError(MultiLang.Translate("Unable To Supply Voltage"), True)
					GetResistance = True
					GoTo CloseCommport
				End If

				AddToTestText(MultiLang.Translate("5KV Module Power Supply On"))

				If (PauseIsOn) Then ClsUtil.pause(1000) '1 seconds

				testStatus = _MCERun.SetUISOWithRamping(_selectedVoltage, AssemblyLocation, IsPractice)

				If (testStatus <> 1) Then
					TestStartError(MultiLang.Translate("Unable To Set Supply Voltage"), True)
					GetResistance = True
					GoTo CloseCommport
				End If

				' Success here is judged by DataQuality being 2, not by the returned status.
				testStatus = _MCERun.HVPowerToleranceCheck(_selectedVoltage, DataQuality, AssemblyLocation, UI.ActiveSelection.isPractice)
				If (DataQuality <> 2) Then
					TestStartError("Unable To Set Supply Voltage", True)
					GetResistance = True
					GoTo CloseCommport
				End If
			End If

			AddToTestText(MultiLang.TranslateFormat("Testing at {0} volts", _selectedVoltage))
			AddToTestText(MultiLang.TranslateFormat("Charging circuit for {0} seconds", MegTime))
			' One progress step per loop pass, so the bar fills after MegTime passes.
			ProgressBar1.Maximum = MegTime
			ProgressBar1.Value = 0
			CTime = 0
			lblIndvTests.Text = MultiLang.Translate("Get Resistance Progress")

			ProgressBar1.Visible = True
			lblIndvTests.Visible = True

			' Rint makes the first periodic read pass DataQuality 0 and later reads pass 1; with
			' MegTime 60, reads happen at CTime 5, 10 … 55, eleven in all.
			Rint = 0  'set flag for reading resistance
			Do While (CTime < MegTime)
				If (_userStopTest) Then Exit Do

				If (Not IsPractice) Then
					If (((CTime Mod 5) = 0) And (CTime > 0)) Then
						DataQuality = Rint 'set flag

						If (Rint = 0) Then Rint = 1

						rc = _MCERun.ReadResistance(DataQuality, Rext, AssemblyLocation, UI.ActiveSelection.isPractice)
						' The low-limit check runs before rc is tested, so a below-range reading
						' ends the test even if the read status is also bad;
						' ResistanceLimitCheckPassed has already reported it.
						If (Not ResistanceLimitCheckPassed(Rext)) Then
							GetResistance = True
							GoTo CloseCommport
						End If
						If (rc <> 1) Then
							TestStartError(MultiLang.Translate("Unable To Read Resistance"), True)
							GetResistance = True
							GoTo CloseCommport
						End If


						' A DataQuality of 4 after a read means the tester stopped responding; the
						' elapsed seconds are shown before aborting.
						If (DataQuality = 4) Then
							_PIMCENotRespond = True
							Seconds = CInt(CTime)
							lblTestProgress.Visible = True
							lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", Seconds)
							MsgBox(MultiLang.Translate("MCE Stopped Responding."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Stopped"))
							GetResistance = True
							GoTo CloseCommport
						End If
					End If

					' A pass lasts about one second only when PauseIsOn; otherwise the loop counts
					' through MegTime without waiting.
					If (PauseIsOn) Then ClsUtil.pause(1000) '1 seconds
					ProgressBar1.Increment(1)
					CTime = CTime + 1
				Else
					If (PauseIsOn) Then ClsUtil.pause(1000) '1 seconds
					ProgressBar1.Increment(1)
					CTime = CTime + 1
				End If

				' CTime is already incremented, so ProgressBar2 advances at 10, 20, 30 … seconds.
				If (CTime Mod 10 = 0) Then
					ProgressBar2.Increment(1)
				End If
			Loop

			ProgressBar1.Visible = False
			lblIndvTests.Visible = False
			' Make final resistance read

			If (_userStopTest) Then
				AddToTestText(MultiLang.Translate("Test Exit Requested"))
			Else
				rc = _MCERun.HVPowerToleranceCheck(_selectedVoltage, DataQuality, AssemblyLocation, IsPractice)
				If (rc <> 1) Then
					TestStartError(MultiLang.Translate("Unable To Setup Tester"), True, True)
					GetResistance = True
					GoTo CloseCommport
				End If

				If (Not IsPractice) Then
					' Without continuous read no final read is made: rc keeps the tolerance-check
					' result and Rext keeps the last periodic reading.
					If (_MCERun.UseContinuousRead) Then
						DataQuality = 0  'set flag
						rc = _MCERun.ReadResistance(DataQuality, Rext, AssemblyLocation, UI.ActiveSelection.isPractice)
						If (Not ResistanceLimitCheckPassed(Rext)) Then
							GetResistance = True
							GoTo CloseCommport
						End If
					End If
					If (rc <> 1) Then
						TestStartError(MultiLang.Translate("Unable To Read Resistance"), True)
						GetResistance = True
						GoTo CloseCommport
					End If

					If (DataQuality = 4) Then
						_PIMCENotRespond = True
						lblTestProgress.Visible = True
						lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", MegTime)
						MsgBox(MultiLang.Translate("MCE Stopped Responding."), MsgBoxStyle.OkOnly, MultiLang.Translate("Test Stopped"))
						GetResistance = True
						GoTo CloseCommport
					End If
				Else
					' Practice mode uses a fixed reading so the grading below still runs.
					Rext = 36500.0#
				End If

				' -9999 marks a reading that never arrived.
				If (Rext = -9999) Then 'if not read data
					AddToTestText(MultiLang.Translate("Unable To Read Data"))
					GetResistance = True
				ElseIf (_userStopTest) Then

				Else
					' CheckValue grades Rext against the limits for the phase-to-ground type and
					' supplies the display text in testString.
					CheckValue(_ResDataStatus, _belmemexMlocOverID_Res, _belmemexMlocTypeID_Res, Rext, 0, False, _selectedVoltage, True, testString, 0, GetBelmemexTechTypeId.ForPhaseToGround()) 'check impedance level
					AddToTestText(MultiLang.Translate("Measured Resistance = ") & testString)

					GetResistance = False
				End If
			End If

			AddToTestText(MultiLang.Translate("HV supply turned off - Monitoring voltage decay"))

			' This runs even after a user stop, so a leftover status other than 0 or 2 still makes
			' the result an error.
			If (_ResDataStatus <> 0 And _ResDataStatus <> 2) Then
				GetResistance = True
			End If

			' The decay wait is twice the charge time, e.g. 60 s gives 120; the Short conversion
			' overflows once MegTime exceeds 16383. Error paths skip this, relying on
			' TestStartError's own de-energize check.
			testStatus = _MCERun.DeEnergizedCheck(1, AssemblyLocation, CType(MegTime * 2, Short), 0, "De-Energized Motor Check", IsPractice, False)

' Every exit path of GetResistance ends here. A result that was never set is returned as False.
CloseCommport:
			If (Not IsPractice) Then
				testStatus = _MCERun.CloseHVCommport(AssemblyLocation, IsPractice, True)
			End If

		End Function

		Private Sub GetResCorrected(CellRow As Integer)
			'************************************************************************************************************************
			'Purpose:
			'   This sub routine gets the corrected resistance to ground.
			'Arguments:
			'   CellRow, Integer, holds the worksheet row for this phase.
			'Parameters:
			'   _CorrRes, single, holds the CORRECTED RESISTANCE in M ohms.
			'   StandardCorrResDataStatus, Integer, Holds the status of collected data
			'   StandardBelmemexMlocOverIdCorrRes, Integer, over limit id of the corrected resistance
			'   _belmemexMlocTypeID_CorrRes, Integer, type id of the corrected resistance.
			'   _selectedVoltage, Integer, holds the selcted test voltage.
			'************************************************************************************************************************
			Dim Value As String = ""
			Dim rc As Integer

			Dim retVal As Integer

			' Status 2 copies the raw value unchanged; otherwise the resistance is temperature
			' corrected using _ambTemp.
			If (_ResDataStatus = 2) Then
				_CorrRes = _Res
			Else
				retVal = ResistanceCalculations.CalculateResToGNDCorrected(_Res, _CorrRes, _ambTemp, AssemblyLocation, UI.ActiveSelection.isPractice)
				rc = retVal
			End If
			CheckValue(StandardCorrResDataStatus, StandardBelmemexMlocOverIdCorrRes, _
				  _belmemexMlocTypeID_CorrRes, _CorrRes, _
				  CellRow, True, _selectedVoltage, True, Value, 0, GetBelmemexTechTypeId.ForPhaseToGround())
			AddToTestText(MultiLang.Translate("Corrected Resistance = ") & Value)
		End Sub

		''' <summary>
		'''    This sub routine sets the corrected resistance to ground and its status
		'''   when the test did not complete.
		''' </summary>
		''' <param name="CellRow">Integer, holds the worksheet row for this phase.</param>
		''' <remarks></remarks>
		Private Sub GetUntestedResCorrected(ByVal CellRow As Integer)
			Const SystemError As Integer = 1
			Const OperatorError As Integer = 2
			Const NoData As Integer = 3

			Dim value As String = ""
			Dim newColor As Integer
			Dim rc As Integer

			' On a user stop both the raw and corrected values and statuses are set to the NoData
			' code 3, and the grid row shows the matching alarm text and colour.
			If (_userStopTest) Then  'If user wants to halt early, change condiition codes to no data
				StandardCorrResDataStatus = NoData
				_CorrRes = NoData
				_ResDataStatus = NoData
				_Res = NoData

				AddAlertAlarm(_CorrRes, StandardBelmemexMlocOverIdCorrRes, value, newColor, NoData, _belmemexMlocTypeID_CorrRes, 1)

				DataGrid.ActiveSheet.Cells(CellRow, 1).Text = value
				DataGrid.ActiveSheet.Rows(CellRow).BackColor = ColorTranslator.FromWin32(newColor)
			Else  'test was not stopped by user
				' A low-limit shutoff counts as operator error. Otherwise, too few completed tests
				' (e.g. _TestsCompleted 3 with _TestForHVReading 3, since 2 < 3) mark the
				' corrected value NoData and the raw status system error; if neither holds, the
				' fields keep their earlier values.
				If (_lowLimitError) Then  'the low limit was triggered
					_CorrRes = OperatorError
					StandardCorrResDataStatus = OperatorError
				ElseIf (_TestsCompleted - 1) < _TestForHVReading Then  'set data status to system error
					_CorrRes = NoData
					StandardCorrResDataStatus = NoData

					_ResDataStatus = SystemError
					_Res = NoData
				End If

				AddAlertAlarm(_CorrRes, StandardBelmemexMlocOverIdCorrRes, value, newColor, StandardCorrResDataStatus, _belmemexMlocTypeID_CorrRes, 1)

				DataGrid.ActiveSheet.Cells(CellRow, 1).Text = value
				DataGrid.ActiveSheet.Rows(CellRow).BackColor = ColorTranslator.FromWin32(newColor)
			End If
		End Sub

		Private Sub UpdateLeadCheckCell(Row As Integer, DataQuality As Integer)
			Dim leadCheckValue As String = ""
			Dim leadCheckColor As Color

			' DataQuality 2 is the only passing lead-check result.
			If DataQuality = 2 Then
				leadCheckValue = MultiLang.Translate("PASSED")
				leadCheckColor = Color.Green
			Else
				leadCheckValue = MultiLang.Translate("FAILED")
				leadCheckColor = Color.Red
			End If

			DataGrid.ActiveSheet.Cells(Row, 1).Text = leadCheckValue
			DataGrid.ActiveSheet.Cells(Row, 1).ForeColor = leadCheckColor

			' Lets the grid repaint while TestAllLeads' blocking loop runs.
			Application.DoEvents()
		End Sub

		Private Function TestAllLeads(NumOfLeads As Integer) As Boolean
			Dim rc As Integer
			Dim DataQuality As Integer

			Dim Impedance As Single
			Dim retorna As String = ""

			Dim MsgDisp As String
			Dim MsgTitle As String
			Dim Msg As DialogResult
			Dim lead As Integer

			Try
				' Leads run from 1 to NumOfLeads; the last is ground, checked on channel 4 without
				' IncludeAllLeads. Grid rows are zero-based, hence lead - 1.
				lead = 1
				While lead < (NumOfLeads + 1)
					HighLightRow(lead - 1)
					If _userStopTest Then
						Return False
					End If
					If lead = NumOfLeads Then ' Ground
						rc = _MCERun.LeadCheck(_calValue, CShort(4), Impedance, DataQuality, AssemblyLocation, retorna, UI.ActiveSelection.isPractice)
						' Exiting here leaves the result at its default False.
						If rc <> 1 Then
							TestStartError(retorna)
							Exit Function
						End If
					Else
						rc = _MCERun.LeadCheck(_calValue, lead, Impedance, DataQuality, AssemblyLocation, retorna, UI.ActiveSelection.isPractice, eLeadCheckMode.IncludeAllLeads)
						If rc <> 1 Then
							TestStartError(retorna)
							Exit Function
						End If
					End If

					UpdateLeadCheckCell(lead - 1, DataQuality)
					AddLeadCheckStatusToStatusWindow(lead, DataQuality)
					Me.Update()
					' Retry depends on impedance range, not on DataQuality. Clicking OK loops on
					' the same lead because lead is not incremented; Cancel stops the test and
					' returns False.
					If Impedance > _MCERun.MaximumLeadCheckImpedance Or Impedance < _MCERun.MinimumLeadCheckImpedance Then
						If (lead = NumOfLeads) Then
							MsgDisp = MultiLang.Translate("Please check lead Gnd then click ok.") & vbCrLf & MultiLang.Translate("Click cancel to end test.")
						Else
							MsgDisp = MultiLang.TranslateFormat("Please check lead {0} then click ok.", lead) & vbCrLf & MultiLang.Translate("Click cancel to end test.")
						End If
						MsgTitle = MultiLang.TranslateFormat("Lead {0} Test", lead)

						Msg = MessageBox.Show(MsgDisp, MsgTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)

						If Msg = DialogResult.Cancel Then
							TestAllLeads = False
							ButtonStop.PerformClick()
							Exit Function
						End If
					Else
						ProgressBar2.Increment(1)
						DeHighLightRow(lead - 1)
						lead = lead + 1
					End If
				End While

				TestAllLeads = True

			Catch e As Exception
				' The error is shown, then rethrown to the caller.
				Debug.DisplayError(e, "Error in StandardTest.TestAllLeads()")
				Throw e
			End Try

		End Function

		Private Sub TestStartError(Message As String, Optional InHVResis As Boolean = False, Optional isByPassMsg As Boolean = False, _
	   Optional PowerOnCancelledByUser As Boolean = False)
			' A Nothing message falls back to a generic communication error.
			If Message Is Nothing Then
				Message = MultiLang.Translate("Could not communicate with the tester.")
			End If

			AddToTestText(Message)
			' The tester is de-energized unless the user cancelled power-on.
			If PowerOnCancelledByUser = False Then
				_MCERun.DeEnergizedCheck(1, AssemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, True)
			End If

			If (Not isByPassMsg) Then
				' "NO_RESPONSE" gets a fixed stopped message instead of the exception dialog.
				If Message = "NO_RESPONSE" Then
					MessageBox.Show(MultiLang.Translate("Test has been stopped."), MultiLang.Translate("Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
				Else
					InformUser.Exception(Message, Nothing, "Test Cancelled")
				End If
			End If

			ClsUtil.EnableX(Me)
			' The test button is restored only when the test is not done and the error did not
			' come from the HV resistance step.
			If (Not _testDone And Not InHVResis) Then DisplayTestButton(True)

			_logTestCompleted = False

		End Sub

		Private Function ResistanceLimitCheckPassed(resistance As Single) As Boolean
			Dim lowLimitCheck As RtgLowLimitShutOffCheck = -1
			' The stored low limit is passed only when enabled; otherwise the checker's default is
			' used.
			If _lowLimitEnabled Then
				lowLimitCheck = _limitChecker.CheckBufferedLowLimitShutOff(_selectedVoltage, resistance, _defLowLimResis)
			Else
				lowLimitCheck = _limitChecker.CheckBufferedLowLimitShutOff(_selectedVoltage, resistance,)
			End If

			' A below-range reading reports an empty message without a dialog, and sets
			' _lowLimitError, which GetUntestedResCorrected reads as operator error.
			If lowLimitCheck = RtgLowLimitShutOffCheck.BelowRange Then
				TestStartError("", True, True)
				_lowLimitError = True
				Return False
			End If

			Return True
		End Function
#End Region

	End Class
End Namespace
