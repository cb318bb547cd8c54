Imports System.Threading
Imports ZenroLin
Imports belmemex.interfaces
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class StandardTestForm
	Inherits System.Windows.Forms.Form
	Implements ZenroLin.Simplified.IFormStackable

#Region "Declarations"




	' data status flags

	' Temperature variables

	' STC Values

	' Test Options
#End Region

	''' <summary>
	''' 	this function checks to see if the user has clicked the stop button. 
	''' 	it doesn't do anything else.	 the button click sets a flag, called 
	''' 	userStopTest, that's the only thing UserRequestedStopTest() does is to
	''' 	check to see if the flag has been set
	''' </summary>
	''' <remarks>
	''' originally the code here was included in TestStartError, but it really
	''' isn't part of that routine.	 this function should be called after every
	''' step of a test. if the user wants to stop testing in the middle of a test
	''' then the code here does nothing until the current step
	''' is completed. when the current step is complete it calls this function and at this point 
	''' we can stop the current test even though the user may have wanted to stop the entire program.
	''' </remarks>
	Private Function UserRequestedStopTest() As Boolean
		' A stop is honoured only between steps. When the flag is clear, the function falls
		' through and returns the default False.
		If _userStopTest Then
			' kill the tester just in case it's still running a test.	 
			_MCERun.CloseCommport(UI.ActiveSelection.isPractice)
			BtnExit.Enabled = False
			BtnExit.Visible = False
			Return True
		End If
	End Function

	Private Function GetPhaseOrder3to1() As Short
		If UI.isMSeries Then Return 13
		Return 13
	End Function

	''' <summary>
	''' Run the tests synchronously in this thread.
	''' </summary>
	Private Function Synchronous() As Boolean

		Dim strCriticalString As String = ""
		Dim iRtnCode, I, iSegNumBer As Integer
		Dim MLImpedance As Single
		AddToTestText(MultiLang.Translate("Ambient Temperature = ") & getPreferredTemperatureValue())
		AddToTestText("")

		' All three leads must pass before anything is measured. On failure the port is closed and
		' nothing else runs.
		If Not TestAllLeads(3) Then  ' Lead Check
			Dim port = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
			Return False
		End If

		Dim bValid As Boolean

		HighLightRow(3)

		AddToTestText("")
		AddToTestText(MultiLang.Translate("Capacitance Lead 1 to Ground"))


		' Discharge before capacitance happens only when MagneticDischargeOn is set.
		If _MCERun.MagneticDischargeOn = True Then
			Synchronous = MagneticDischarge(iRtnCode, 10)
		End If

		iRtnCode = _MCERun.CaptureCapToGND(_calValue, 1, _Cap, iSegNumBer, AssemblyLocation, strCriticalString, UI.ActiveSelection.isPractice)

		If iRtnCode <> eReturnValues.noErrors Then
			TestStartError(strCriticalString, False, False, False)
			Return False
		End If

		' Each finished step advances the overall bar by one: capacitance, resistance, inductance
		' and three lead checks make six, or seven without the PI test.
		ProgressBar2.Increment(1)

		AddToTestText(strCriticalString)

		' The row number 3 matches the row highlighted for this step.
		CheckValue(_CapDataStatus, _belmemexMlocOverID_Cap, _belmemexMlocTypeID_Cap, _Cap, 3, True, 0, False, "", 0, -1)
		If UserRequestedStopTest() Then
			Return False
		End If

		HighLightRow(4)

		' This adds a 500 ms delay only while pause is toggled on.
		If PauseIsOn Then ClsUtil.pause(500)

		If _MCERun.MagneticDischargeOn = True Then
			Synchronous = MagneticDischarge(iRtnCode, 10)
		End If

		AddToTestText("")
		AddToTestText(MultiLang.Translate("Resistance Test Lead 1 to 2"))

		' The resistance written into _ResisVals(0) here is passed back in to the inductance
		' capture, so this step must stay ahead of it.
		iRtnCode = _MCERun.CaptureResPhToPh(_calValue, 0, 12, _scaleFactor, _initialScale, _actualScale, _ResisVals(0), iSegNumBer, AssemblyLocation, strCriticalString, UI.ActiveSelection.isPractice)

		If iRtnCode <> eReturnValues.noErrors Then
			TestStartError(strCriticalString, False, False, False)
			Return False
		End If
		ProgressBar2.Increment(1)

		DisplayOffsetCheck()

		CheckValue(_ResValsDataStatus(0), _belmemexMlocOverID_ResPHtoPH(0), _belmemexMlocTypeID_ResPHtoPH(0), _ResisVals(0), 4, True, 0.0, False, "", 0, -1)

		' Any nonzero status counts as true here, so the instrument text is printed only for a
		' flagged reading.
		If _ResValsDataStatus(0) Then AddToTestText(strCriticalString)

		' Correct resistance for temperature.
		iRtnCode = ResistanceCalculations.CalculateResPhToPhCorrected(_ResisVals(0), _CorrRes12, _ambTemp, _belmemexAssetSectionId)
		_doCorrPhToPh = True


		CheckValue(_CorrRes12DataStatus, _belmemexMlocOverID_CorrRes12, _belmemexMlocTypeID_CorrRes12, _CorrRes12, 0, False, 0, False, "", 0, -1)
		If UserRequestedStopTest() Then
			Return False
		End If

		AddToTestText("")
		' Unlike the earlier discharges, this one runs whether or not MagneticDischargeOn is set,
		' and it is followed by a supply short before inductance.
		Synchronous = MagneticDischarge(iRtnCode, 10)

		lblIndvTests.Text = MultiLang.Translate("Discharge Progress")
		ProgressBar1.Visible = True

		lblIndvTests.Visible = True
		iRtnCode = _MCERun.SupplyShort(AssemblyLocation, UI.ActiveSelection.isPractice)

		' Keep this maximum equal to the loop count: 20 ticks of 500 ms make a wait of about 10
		' seconds.
		ProgressBar1.Maximum = 20

		For I = 1 To 20
			ClsUtil.pause(500)
			' Checking on every tick means a stop request is answered within about half a second
			' instead of after the whole wait.
			If UserRequestedStopTest() Then
				Return False
			End If

			ProgressBar1.Increment(1)

		Next I

		ProgressBar1.Visible = False
		lblIndvTests.Visible = False
		If UserRequestedStopTest() Then
			Return False
		End If

		HighLightRow(5)
		AddToTestText("")

		AddToTestText(MultiLang.Translate("Inductance Test Lead 1 to 2"))

		DisplayTestFrequency()

		iRtnCode = _MCERun.CaptureIndPhToPh(_calValue, _ResisVals(0), 12, _testFreq, _IndVals(0), iSegNumBer, AssemblyLocation, strCriticalString, UI.ActiveSelection.isPractice)

		If iRtnCode <> eReturnValues.noErrors Then
			TestStartError(strCriticalString, False, False, False)
			Return False

		End If

		ProgressBar2.Increment(1)

		CheckValue(_IndValsDataStatus(0), _belmemexMlocOverID_IndPHtoPH(0), _belmemexMlocTypeID_IndPHtoPH(0), _IndVals(0), 5, True, _testFreq, True, "", 0, -1)
		AddToTestText(strCriticalString)

		If UserRequestedStopTest() Then
			Return False
		End If

		HighLightRow(6)

		AddToTestText("")

		' Lead 1 is checked with both RTDs, while leads 2 and 4 that follow use one RTD each. They
		' show in rows 6, 7 and 8.
		iRtnCode = _MCERun.LeadCheck(_calValue, 1, MLImpedance, iSegNumBer, AssemblyLocation, strCriticalString, UI.ActiveSelection.isPractice, eLeadCheckMode.BothRTDs)

		If iRtnCode <> eReturnValues.noErrors Then
			TestStartError(strCriticalString, False, False, False)
			Return False
		End If

		ProgressBar2.Increment(1)

		UpdateLeadCheckCell(6, iSegNumBer)
		AddLeadCheckStatusToStatusWindow(1, iSegNumBer)
		DeHighLightRow(6)

		' The comparison is strictly greater, so an impedance equal to the maximum passes. Any
		' failure ends the run even though the measurements are already taken.
		If MLImpedance > _MCERun.MaximumLeadCheckImpedance Then
			LeadFailure()
			Return False
		End If

		If UserRequestedStopTest() Then
			Return False
		End If

		HighLightRow(7)

		iRtnCode = _MCERun.LeadCheck(_calValue, 2, MLImpedance, iSegNumBer, AssemblyLocation, strCriticalString, UI.ActiveSelection.isPractice, eLeadCheckMode.OneRTD)

		If iRtnCode <> eReturnValues.noErrors Then
			TestStartError(strCriticalString, False, False, False)
			Return False
		End If

		ProgressBar2.Increment(1)

		UpdateLeadCheckCell(7, iSegNumBer)
		AddLeadCheckStatusToStatusWindow(2, iSegNumBer)
		DeHighLightRow(7)

		If MLImpedance > _MCERun.MaximumLeadCheckImpedance Then
			LeadFailure()
			Return False
		End If

		If UserRequestedStopTest() Then
			Return False
		End If

		HighLightRow(8)
		iRtnCode = _MCERun.LeadCheck(_calValue, 4, MLImpedance, iSegNumBer, AssemblyLocation, strCriticalString, UI.ActiveSelection.isPractice, eLeadCheckMode.OneRTD)

		If iRtnCode <> eReturnValues.noErrors Then
			TestStartError(strCriticalString, False, False, False)
			Return False
		End If

		ProgressBar2.Increment(1)

		UpdateLeadCheckCell(8, iSegNumBer)
		AddLeadCheckStatusToStatusWindow(4, iSegNumBer)
		DeHighLightRow(8)

		If MLImpedance > _MCERun.MaximumLeadCheckImpedance Then
			LeadFailure()
			Return False
		End If

		If UserRequestedStopTest() Then
			Return False
		End If

		bValid = CalcResistance(9)

		' Without the PI test the bar still moves one more step.
		If Not _doPITest Then
			ProgressBar2.Increment(1)
		End If

		Return True

	End Function

	Private Sub DisplayOffsetCheck()
		AddToTestText(MultiLang.Translate("Offset Check"))
		AddToTestText(MultiLang.TranslateFormat("{0} Scale", _initialScale))

		' actual scale, Omega or KOmega
		If Not _initialScale.Equals(_actualScale) Then AddToTestText(MultiLang.TranslateFormat("{0} Scale", _actualScale))
	End Sub

	Private Sub DisplayTestFrequency()
		' Only exactly 1200 Hz is labelled Low Range. Every other frequency shows as High Range.
		If _testFreq = 1200 Then
			AddToTestText(MultiLang.Translate("Low Range - ") & _testFreq & MultiLang.Translate(" Hz"))
		Else
			AddToTestText(MultiLang.Translate("High Range - ") & _testFreq & MultiLang.Translate(" Hz"))
		End If
	End Sub
End Class
End Namespace
