' Runs the individual measurements of a motor circuit test and records each result on the form: a
' lead check, resistance to ground, lead-to-lead resistance and inductance, and capacitance to
' ground. Each lead-to-lead, lead check and capacitance test shares the _lowVoltOn flag, so the
' tester is powered on by whichever of them runs first while the flag is clear. Each of those
' tests honours _userStopTest by closing the port. Each capture's status code decides success, and
' values then pass through CheckValue, which range-checks them, raises alerts and paints the grid
' row. Lead-to-lead results land in three-slot arrays that the imbalance, average and
' corrected-resistance steps read back.
Option Explicit On

Imports C1.Win.C1Chart
Imports C1.Win.C1Chart.Util
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class StandardTestForm
    Inherits Form
    Implements ZenroLin.Simplified.IFormStackable 'This needs to be on every UI form to enable going back to previous forms
#Region " Test Procedures "
    ''' <summary>
    ''' Returns True on success and also on the early exits (power-on result 2, user stop). It
    ''' returns False on a power-on failure, a lead check status other than 1, or any exception.
    ''' Multi, after the LeadCheck call, drives both the grid cell and the status window text.
    ''' </summary>
    Private Function TestLead(ByVal Lead1 As Integer, ByVal Row As Integer) As Boolean
        Dim Multi As Integer
        Dim MCETestLead As Single
        Dim LeadCheck As Integer
        Dim Msg As String = ""

        Try
            ' Power-on runs only while _lowVoltOn is False. Result 1 sets the flag and pauses 500
            ' ms if pausing is enabled, result 2 ends the test as a success without measuring, and
            ' any other result reports a communication error.
            If Not _lowVoltOn Then
                Dim results As Short = _MCERun.MCEPowerOn(1, _UnitID, AssemblyLocation, UI.ActiveSelection.isPractice)
                If results = 1 Then
                    _lowVoltOn = True
                    If PauseIsOn Then ClsUtil.pause(500)
                ElseIf results = 2 Then
                    Return True
                Else
                    TestStartError(MultiLang.Translate("Unable To Communicate With MCE Tester"), False, False, False)
                    Return False
                End If
            End If
            ' The stop request is checked after power-on. Clearing _lowVoltOn after closing the
            ' port makes the next test power the tester on again, and returning True keeps a user
            ' stop from counting as a failure.
            If _userStopTest Then
                Dim results As Short = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                LeadCheck = results
                _lowVoltOn = False
                Return True
            End If
            Dim res As Short = _MCERun.LeadCheck(_calValue, Lead1, MCETestLead, Multi, AssemblyLocation, Msg, UI.ActiveSelection.isPractice, eLeadCheckMode.Normal)
            LeadCheck = res
            If Not LeadCheck = 1 Then
                TestStartError(Msg, False, False, False)
                Return False
            End If
            UpdateLeadCheckCell(Row, Multi)
            AddToTestText("")
            AddLeadCheckStatusToStatusWindow(Lead1, Multi)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Lead1 is not used here. The row's result comes from CalcResistance, and _lowVoltOn is
    ''' cleared whatever that returns, so the next lead test repeats power-on.
    ''' </summary>
    Private Function TestResisToGnd(ByVal Lead1 As Integer, ByVal Row As Integer) As Boolean
        GetUntestedResCorrected(_resCorrLoc)
        Dim res As Boolean = CalcResistance(Row)
        _lowVoltOn = False
        Return res
    End Function

    ''' <summary>
    ''' Follows the same power-on and stop sequence as TestLead. The lead pair selects both the
    ''' tester measurement number and the slot in the per-pair arrays: (1,2) gives 12 and slot 0,
    ''' (3,1) gives 13 and slot 1, and (2,3) gives 23 and slot 2. Only these ordered pairs are
    ''' mapped; any other pair only shows an error.
    ''' </summary>
    Private Function TestResisLeadToLead(ByVal Lead1 As Integer, ByVal Lead2 As Integer, ByVal Row As Integer) As Boolean
        Dim Mcermeasno, ID, Multi As Integer
        Dim ResisLeadToLead As Boolean
        Dim ErrorMsg As Integer
        Dim Msg As String = ""

        Try
            If Not _lowVoltOn Then
                Dim results As Short = _MCERun.MCEPowerOn(1I, _UnitID, AssemblyLocation, UI.ActiveSelection.isPractice)
                If results = 1 Then
                    _lowVoltOn = True
                    If PauseIsOn Then ClsUtil.pause(500)
                ElseIf results = 2 Then
                    Return True
                Else
                    TestStartError(MultiLang.Translate("Unable To Communicate With MCE Tester"), False, False, False)
                    Return False
                End If
            End If
            If Lead1 = 1 And Lead2 = 2 Then
                Mcermeasno = 12
                ID = 0
            ElseIf Lead1 = 3 And Lead2 = 1 Then
                Mcermeasno = 13
                ID = 1
            ElseIf Lead1 = 2 And Lead2 = 3 Then
                Mcermeasno = 23
                ID = 2
            Else
                Dim errMsg As String = String.Format("The leads being tested were incorrect. Lead1: {0}  Lead2: {1}", Lead1, Lead2)
                Debug.DisplayError(New InvalidOperationException, errMsg)
            End If
            If _userStopTest Then
                Dim results As Short = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                ErrorMsg = results
                _lowVoltOn = False
                Return True
            End If
            AddToTestText("")
            AddToTestText(MultiLang.TranslateFormat("Resistance Test Lead {0} to {1} ", Lead1, Lead2))
            ' The reading for this pair is kept in _ResisVals(ID), which CheckValue, the imbalance
            ' step and the inductance test read later. A status other than 1 stops the test with
            ' the tester's message.
            Dim res As Short = _MCERun.CaptureResPhToPh(_calValue, 0I, Mcermeasno, _scaleFactor, _initialScale, _actualScale, _ResisVals(ID), Multi, AssemblyLocation, Msg, UI.ActiveSelection.isPractice)
            ErrorMsg = res
            If Not ErrorMsg = 1 Then
                TestStartError(Msg, False, False, False)
                Return False
            End If

            ' Discharge runs after the resistance capture, and only when the tester's resistance
            ' discharge setting is on, using its configured time.
            If _MCERun.MagneticDischargeOn_R Then
                MagneticDischarge(ErrorMsg, _MCERun.MagneticDischargeTime_R)
            End If
            AddToTestText(MultiLang.Translate("Offset Check"))
            AddToTestText(_initialScale & MultiLang.Translate(" Scale"))
            ' A second scale line is written only when the tester ended on a different scale than
            ' it started with.
            If Not (_initialScale.Equals(_actualScale)) Then
                AddToTestText(_actualScale & MultiLang.Translate(" Scale"))
            End If

            CheckValue(_ResValsDataStatus(ID), _belmemexMlocOverID_ResPHtoPH(ID), _belmemexMlocTypeID_ResPHtoPH(ID), _ResisVals(ID), Row, True, 0.0!, False, "", Nothing, -1)

            If _ResValsDataStatus(ID) Then
                AddToTestText(Msg)
            End If

            ' UpdateLCStatus folds the three slot statuses into one. Only when that combined
            ' status is 0 is the imbalance computed from all three slots. Otherwise 2 is stored,
            ' and because the LCStatus passed to CheckValue is then non-zero, that value is marked
            ' status 2 instead of being range-checked.
            If _doResImb Then
                UpdateLCStatus(_ResImblLCStatus, _ResValsDataStatus)
                If _ResImblLCStatus = 0 Then
                    Dim result As Integer = _MCERun.CalculateResImbal(_ResisVals(0), _ResisVals(1), _ResisVals(2), _ResImbl, Multi)
                    ErrorMsg = result
                Else
                    _ResImbl = 2
                End If
                CheckValue(_ResImblDataStatus, _belmemexMlocOverID_ResImbl, _belmemexMlocTypeID_ResImbl, _ResImbl, _resImbLoc, True, 0.0!, False, "", _ResImblLCStatus, -1)

            End If
            ' Corrected resistance always uses slot 0 (lead 1 to 2) and the ambient temperature,
            ' whichever pair was just measured. It is checked with no grid row, so nothing is
            ' painted.
            If _doCorrPhToPh Then
                ErrorMsg = ResistanceCalculations.CalculateResPhToPhCorrected(_ResisVals(0), _CorrRes12, _ambTemp, _belmemexAssetSectionId)
                CheckValue(_CorrRes12DataStatus, _belmemexMlocOverID_CorrRes12, _belmemexMlocTypeID_CorrRes12, _CorrRes12, 0I, False, 0.0!, False, "", Nothing, -1)

            End If
            ResisLeadToLead = True
        Catch ex As Exception
            ResisLeadToLead = False
            Debug.DisplayError(ex, "")
        End Try
        Return ResisLeadToLead
    End Function

    ''' <summary>
    ''' Uses the same power-on, stop handling and lead-pair-to-slot mapping as TestResisLeadToLead.
    ''' The resistance already held in the matching _ResisVals slot is read into tempVal and passed
    ''' to the inductance capture, so that pair's resistance test should run first.
    ''' </summary>
    Private Function TestIndLeadToLead(ByVal Lead1 As Integer, ByVal Lead2 As Integer, ByVal Row As Integer) As Boolean
        Dim Mcermeasno, ID, Multi As Integer
        Dim Inductlead2Lead As Boolean
        Dim ErrorMsg As Integer
        Dim Msg As String = ""
        Dim tempVal As Single
        Try
            If Not _lowVoltOn Then
                Dim results As Short = _MCERun.MCEPowerOn(1I, _UnitID, AssemblyLocation, UI.ActiveSelection.isPractice)
                If results = 1 Then
                    _lowVoltOn = True
                    If PauseIsOn Then ClsUtil.pause(500)
                ElseIf results = 2 Then
                    Return True
                Else
                    TestStartError(MultiLang.Translate("Unable To Communicate With MCE Tester"), False, False, False)
                    Return False
                End If
            End If


            If Lead1 = 1 And Lead2 = 2 Then
                Mcermeasno = 12
                ID = 0
                tempVal = _ResisVals(ID)
            ElseIf Lead1 = 3 And Lead2 = 1 Then
                Mcermeasno = 13
                ID = 1
                tempVal = _ResisVals(ID)
            ElseIf Lead1 = 2 And Lead2 = 3 Then
                Mcermeasno = 23
                ID = 2
                tempVal = _ResisVals(ID)
            Else
                Dim errMsg As String = String.Format("The leads being tested were incorrect. Lead1: {0}  Lead2: {1}", Lead1, Lead2)
                Debug.DisplayError(New InvalidOperationException, errMsg)
            End If
            If _userStopTest Then
                Dim results As Short = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                ErrorMsg = results
                _lowVoltOn = False
                Return True
            End If
            AddToTestText("")
            AddToTestText(MultiLang.TranslateFormat("Inductance Test Lead {0} to {1}", Lead1, Lead2))
            DisplayTestFrequency()
            ' The test frequency is passed to the capture and then given to CheckValue as its
            ' reference value with IsRef True.
            Dim res As Short = _MCERun.CaptureIndPhToPh(_calValue, tempVal, Mcermeasno, _testFreq, _IndVals(ID), Multi, AssemblyLocation, Msg, UI.ActiveSelection.isPractice)
            ErrorMsg = res
            If Not ErrorMsg = 1 Then
                TestStartError(Msg, False, False, False)
                Return False
            End If
            CheckValue(_IndValsDataStatus(ID), _belmemexMlocOverID_IndPHtoPH(ID), _belmemexMlocTypeID_IndPHtoPH(ID), _IndVals(ID), Row, True, _testFreq, True, "", Nothing, -1)
            AddToTestText(Msg)
            If _doIndImb Then
                UpdateLCStatus(_IndImblLCStatus, _IndValsDataStatus)
                If _IndImblLCStatus = 0 Then
                    Dim l1 As Single
                    Dim l2 As Single
                    Dim l3 As Single
                    ' Each slot is formatted to its resolution with its own type argument and then
                    ' parsed back to Single. The imbalance is therefore computed from values at
                    ' the shown resolution, not the raw readings.
                    l1 = Single.Parse(ResolutionFormatter.FormatValueForResolution(_IndVals(0), 38, 3, _testFreq, 3))
                    l2 = Single.Parse(ResolutionFormatter.FormatValueForResolution(_IndVals(1), 119, 3, _testFreq, 3))
                    l3 = Single.Parse(ResolutionFormatter.FormatValueForResolution(_IndVals(2), 120, 3, _testFreq, 3))
                    Dim res1 As Short = _MCERun.CalculateIndImbal(l1, l2, l3, _IndImbl, Multi)
                    ErrorMsg = res1
                Else
                    _IndImbl = 2
                End If
                ' Rounds to two decimals away from zero, so 0.125 becomes 0.13. The fallback value
                ' 2 is unchanged.
                _IndImbl = CSng(System.Math.Round(_IndImbl, 2, MidpointRounding.AwayFromZero))
                CheckValue(_IndImblDataStatus, _belmemexMlocOverID_IndImbl, _belmemexMlocTypeID_IndImbl, _IndImbl, _indImbLoc, True, 0.0!, False, "", _IndImblLCStatus, -1)
            End If
            If _doIndAve Then
                UpdateLCStatus(_AveIndLCStatus, _IndValsDataStatus)
                If _AveIndLCStatus = 0 Then
                    ' This is the plain mean of the three slots, so readings of 10, 11 and 12 give
                    ' 11. If any slot's status blocks the average, 2 is stored and left unchecked
                    ' as with the imbalance.
                    _AveInd = (_IndVals(0) + _IndVals(1) + _IndVals(2)) / 3.0!
                Else
                    _AveInd = 2.0!
                End If
                CheckValue(_AveIndDataStatus, _belmemexMlocOverID_AveInd, _belmemexMlocTypeID_AveInd, _AveInd, 0I, False, 0.0!, False, "", _AveIndLCStatus, -1)
            End If
            Inductlead2Lead = True
        Catch ex As Exception
            Inductlead2Lead = False
            Debug.DisplayError(ex, "")
        End Try
        Return Inductlead2Lead
    End Function

    ''' <summary>
    ''' Unlike the other tests, any power-on result other than 1 is an error here, with no result-2
    ''' early exit. The 500 ms pause also always happens. The test always measures lead 1.
    ''' </summary>
    Private Function TestCapToGnd(ByVal Lead1 As Integer, ByVal Row As Integer) As Boolean
        Dim Multi As Integer
        Dim CapTest1Gnd As Boolean
        Dim ErrorMsg As Integer
        Dim Msg As String = ""

        Try
            If Not _lowVoltOn Then
                Dim res As Short = _MCERun.MCEPowerOn(1, _UnitID, AssemblyLocation, UI.ActiveSelection.isPractice)
                If Not res = 1 Then
                    TestStartError(MultiLang.Translate("Unable To Communicate With MCE Tester"), False, False, False)
                    Return False
                Else
                    _lowVoltOn = True
                    ClsUtil.pause(500)
                End If
            End If
            If _userStopTest Then
                Dim results As Short = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                ErrorMsg = results
                _lowVoltOn = False
                Return True
            End If
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Capacitance Lead 1 to Ground"))
            ' Discharge runs before the capture with a fixed time of 10. Its return value is
            ' overwritten by True when the test succeeds.
            If _MCERun.MagneticDischargeOn Then
                CapTest1Gnd = MagneticDischarge(ErrorMsg, 10I)
            End If

            Dim res1 As Short = _MCERun.CaptureCapToGND(_calValue, 1I, _Cap, Multi, AssemblyLocation, Msg, UI.ActiveSelection.isPractice)
            ErrorMsg = res1
            If Not ErrorMsg = 1 Then
                TestStartError(Msg, False, False, False)
                Return False
            End If
            AddToTestText(Msg)
            CheckValue(_CapDataStatus, _belmemexMlocOverID_Cap, _belmemexMlocTypeID_Cap, _Cap, Row, True, 0.0!, False, "", Nothing, -1)
            CapTest1Gnd = True
        Catch ex As Exception
            CapTest1Gnd = False
            Debug.DisplayError(ex, "")
        End Try
        Return CapTest1Gnd
    End Function

    ''' <summary>
    ''' When pdmatechtypeid is -1, the current tester's type is used. Callers that pass Nothing for
    ''' LCStatus get 0, so the over-range check runs. Because LCStatus is ByRef, the caller's
    ''' variable gets DataStatus copied back after the check, which is how the imbalance and average
    ''' status fields are updated.
    ''' </summary>
    Private Sub CheckValue(ByRef DataStatus As Integer, ByRef belmemex_mloc_over_id As Integer, ByVal BelmeMexMlocTypeID As Integer, ByRef RawData As Single, Optional ByVal Row As Integer = 0, Optional ByVal IsRow As Boolean = False, Optional ByVal RefValue As Single = 0, Optional ByVal IsRef As Boolean = False, Optional ByRef DisplayText As String = "", Optional ByRef LCStatus As Integer = 0, Optional pdmatechtypeid As Integer = -1)
        Dim ref As Integer
        If pdmatechtypeid = -1 Then pdmatechtypeid = GetBelmemexTechTypeId.CurrentTester()

        Dim str = "Capturing Datapoint ---------"
        str &= Environment.NewLine & String.Format("   TechTypeId: {0}", pdmatechtypeid)
        str &= Environment.NewLine & String.Format("   BelmeMexMlocTypeID: {0}", BelmeMexMlocTypeID)
        str &= Environment.NewLine & String.Format("   RefValue: {0}", RefValue)
        str &= Environment.NewLine & String.Format("   LCStatus: {0}", LCStatus)
        str &= Environment.NewLine & String.Format("   RawData: {0}", RawData)
        Debug.WriteLine(str)

        ' The over-range check fills the display text, the colour value ref, DataStatus and the
        ' override id. When LCStatus is non-zero it is skipped, DataStatus becomes 2, and ref
        ' keeps its default of 0.
        If LCStatus = 0 Then
            ClsUtil.CheckForOverRange(DisplayText, ref, BelmeMexMlocTypeID, RawData, _overRangeDataSet, RefValue, pdmatechtypeid, DataStatus, belmemex_mloc_over_id)
            Debug.WriteLine("       Going to use belmemex_mloc_over_id: " & belmemex_mloc_over_id)
            LCStatus = DataStatus
        Else
            DataStatus = 2
        End If

        ' An alert is added for any status except 2, and also when LCStatus is 1, even if the
        ' status is 2.
        If DataStatus <> 2 Or LCStatus = 1 Then
            AddAlertAlarm(RawData, belmemex_mloc_over_id, DisplayText, ref, DataStatus, BelmeMexMlocTypeID, LCStatus)
            Debug.WriteLine("       Going to use belmemex_mloc_over_id: " & belmemex_mloc_over_id)
        End If
        ' Display if needed
        If IsRow Then
            ' Column 1 of the row gets the display text, and the whole row is coloured from ref
            ' read as a Win32 colour value.
            DataGrid.ActiveSheet.Cells(Row, 1).Text = DisplayText
            DataGrid.ActiveSheet.Rows(Row).BackColor = ColorTranslator.FromWin32(ref)
            DeHighLightRow(Row)
        End If

    End Sub

    ''' <summary>
    ''' After the warning is shown, the tester runs its de-energized check on lead 1 before the test
    ''' is marked complete.
    ''' </summary>
    Private Sub LeadFailure()
        MessageBox.Show(MultiLang.Translate("Test Lead Failed - Data Can't Be Saved"), MultiLang.Translate("Test Lead Failure"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        _MCERun.DeEnergizedCheck(1I, AssemblyLocation, 1I, 0I, "De-Energized Motor Check", UI.ActiveSelection.isPractice, True)
        StandardTestCompleted()
    End Sub

#End Region

End Class
End Namespace
