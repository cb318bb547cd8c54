' Runs the per-lead measurements of a motor circuit test through the tester reached by _MCERun: a
' lead check, resistance to ground, lead-to-lead resistance and inductance, and capacitance to
' ground. Each step powers the tester's low voltage only when _lowVoltOn is clear and records that
' in the shared flag, honours a user stop by closing the port, then captures a value and hands it
' to CheckValue to be graded, alerted and written to the grid. Lead-to-lead results fill
' three-slot arrays, and imbalance and average are derived from all three slots. The capacitance
' step sets DoubleMagneticDischarge, which the next lead-to-lead resistance step consumes, so call
' order matters.
Imports System.Windows.Forms
Imports ZenroLin
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class StandardTest
    Inherits Global.belmemex.util.BelmemexForm

    ' Test Lead_Lead to x
    Private Function TestLead(ByVal Lead1 As Integer, ByVal Row As Integer) As Boolean

        Dim Lead2 As Integer
        Dim LeadCheck As Single
        Dim outtMsg As String = ""
        Dim i As Integer

        Try
            ' MCEPowerOn result handling: 1 sets the flag and, when _pauseIsOn, waits 500 ms
            ' before measuring; 2 ends the step with True and measures nothing; any other value
            ' reports a communication failure and returns False.
            If Not _lowVoltOn Then ' Turn On Lowvoltage
                i = _MCERun.MCEPowerOn(1, _unitID, AssemblyLocation, UI.ActiveSelection.isPractice) ' On, debug = false
                If i = 1 Then
                    _lowVoltOn = True
                    If _pauseIsOn = True Then
                        ClsUtil.pause(500)
                    End If
                ElseIf i = 2 Then
                    Return True
                Else
                    TestStartError(MultiLang.Translate("Unable To Communicate With MCE Tester"), False, False, False)
                    Return False
                End If
            End If

            ' Test was stopped
            If _userStopTest Then '=True Then
                ' On a user stop the port is closed and _lowVoltOn cleared, so a later step powers
                ' on again; the step returns True, the same as a completed step.
                i = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                _lowVoltOn = False
                Return True
            End If

            ' Lead2 and outtMsg come back by reference; the mode argument is 0 cast to
            ' eLeadCheckMode, and outtMsg is only shown when the check fails.
            i = _MCERun.LeadCheck(_calibrationValue, Lead1, LeadCheck, Lead2, AssemblyLocation, outtMsg, UI.ActiveSelection.isPractice, CType(0, eLeadCheckMode))
            If i <> 1 Then 'Check For bad lead
                TestStartError(outtMsg, False, False, False)
                Return False
            End If
            ' The Lead2 value returned by the tester, not the one passed in, is what the grid row
            ' and status window show.
            UpdateLeadCheckCell(Row, Lead2)
            AddToTestText("") 'check 2
            AddLeadCheckStatusToStatusWindow(Lead1, Lead2)

            Return True

        Catch ex As Exception
            ' The exception is logged and the function falls through to its default return of
            ' False.
            Debug.DisplayError(ex, "")

        End Try

    End Function


    ''' <summary>
    ''' Resets the per-run counters the resistance calculation relies on, then takes its result
    ''' entirely from CalcResistance(Row); it neither powers the tester on nor handles a user stop
    ''' itself.
    ''' </summary>
    Private Function TestResisToGnd(ByVal Lead1 As Integer, ByVal Row As Integer) As Boolean

        Dim LeadCheck As Single

        'This is how many tests have been done thus far and the outcome needs to be passed to CalcResistance
        _testsCompleted = 0
        'We need to zero _megResult each time
        _megResult = 0.0
        ' Loads the corrected-resistance reference for _resCorrLoc before CalcResistance runs, so
        ' that calculation sees the fresh value.
        GetUntestedResCorrected(_resCorrLoc)

        TestResisToGnd = CalcResistance(Row)

        ' Runs after CalcResistance whatever its result, so the next step calls MCEPowerOn again.
        _lowVoltOn = False '  Turn off low voltage

    End Function


    Private Function TestResisLeadToLead(ByVal Lead1 As Integer, ByVal Lead2 As Integer, ByVal Row As Integer) As Boolean

        Dim LeadOut As Integer
        Dim LeadCheck As Single
        Dim outtMsg As String = ""
        Dim CheckArrayPosition As Integer
        Dim resArrayPosition As Integer
        Dim CleanGndResistance As Integer 'This is the clean ground resistance to use in the -Cor- Correction
        Dim CorrectionTemp As Integer 'This is the temp used in ResCorrected calculation
        Dim i As Integer

        Try
            ' Turn On Lowvoltage
            If Not _lowVoltOn Then
                i = _MCERun.MCEPowerOn(1, _unitID, AssemblyLocation, UI.ActiveSelection.isPractice) ' On, debug = false
                If i = 1 Then
                    _lowVoltOn = True
                    If _pauseIsOn = True Then
                        ClsUtil.pause(500)
                    End If
                ElseIf i = 2 Then
                    Return True
                Else
                    TestStartError(MultiLang.Translate("Unable To Communicate With MCE Tester"), False, False, False)
                    Return False
                End If
            End If
            ' Maps the lead pair to the tester's check code and a slot in the three-slot arrays: 1
            ' to 2 gives code 12 and slot 0, 3 to 1 gives 13 and slot 1, 2 to 3 gives 23 and slot
            ' 2. The order of the leads matters, so 2 to 1 reaches the Else branch.
            If Lead1 = 1 And Lead2 = 2 Then
                CheckArrayPosition = 12
                resArrayPosition = 0
            ElseIf Lead1 = 3 And Lead2 = 1 Then
                CheckArrayPosition = 13
                resArrayPosition = 1
            ElseIf Lead1 = 2 And Lead2 = 3 Then
                CheckArrayPosition = 23
                resArrayPosition = 2
            Else
                Debug.DisplayError(New InvalidOperationException, String.Format("The leads being tested were incorrect. Lead1: {0}  Lead2: {1}", Lead1, Lead2))
            End If
            If _userStopTest = True Then '= True Then
                i = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                _lowVoltOn = False '  Turn off low voltage
                Return True
            End If
            ' Set by TestCapToGnd, so only the first lead-to-lead resistance step after a
            ' capacitance test discharges first; a second discharge runs only when the first
            ' returns True, and clearing the flag stops later pairs repeating it.
            If DoubleMagneticDischarge Then
                If MagneticDischarge(CleanGndResistance, 10) Then
                    MagneticDischarge(CleanGndResistance, 10)
                End If
                DoubleMagneticDischarge = False
            End If
            AddToTestText("")
            AddToTestText(MultiLang.TranslateFormat("Resistance Test Lead {0} to {1} ", Lead1, Lead2))
            ' Writes the resistance into the pair's slot of _resisVals and updates the scale
            ' fields by reference; those scales are printed a few lines below.
            i = _MCERun.CaptureResPhToPh(_calibrationValue, 0, CheckArrayPosition, _scaleFactor, _initialScale, _actualScale, _resisVals(resArrayPosition), LeadOut, AssemblyLocation, outtMsg, UI.ActiveSelection.isPractice)
            If i <> 1 Then
                TestStartError(outtMsg, False, False, False)
                Return False
            End If

            ' A discharge after the capture runs only when the tester reports it enabled, using
            ' the time the tester supplies.
            If _MCERun.MagneticDischargeOn_R = True Then
                MagneticDischarge(i, _MCERun.MagneticDischargeTime_R)
            End If


            AddToTestText(MultiLang.Translate("Offset Check"))
            AddToTestText(_initialScale & MultiLang.Translate(" Scale"))
            ' The second scale line appears only when the tester ended on a different scale from
            ' the one it started with.
            If Not _initialScale.Equals(_actualScale) Then AddToTestText(_actualScale & MultiLang.Translate(" Scale"))

            ' Grades the slot's reading and stores its status in the matching slot of
            ' _resValsDataStatus; a nonzero status adds the tester's message to the test text.
            CheckValue(_resValsDataStatus(resArrayPosition), _belmemexMlocOverID_ResPHtoPH(resArrayPosition), _belmemexMlocTypeID_ResPHtoPH(resArrayPosition), _resisVals(resArrayPosition), Row, True)
            If _resValsDataStatus(resArrayPosition) <> 0 Then
                AddToTestText(outtMsg)
            End If
            ' UpdateLCStatus folds all three slot statuses into _resImblLCStatus. Only when that
            ' is 0 is the imbalance computed from the three resistances; otherwise _resImbl is set
            ' to 2, and CheckValue, seeing a nonzero LC status, grades it as status 2.
            If _doResImb Then
                UpdateLCStatus(_resImblLCStatus, _resValsDataStatus)
                If _resImblLCStatus = 0 Then
                    i = _MCERun.CalculateResImbal(_resisVals(0), _resisVals(1), _resisVals(2), _resImbl, LeadOut)
                Else
                    _resImbl = 2
                End If
                CheckValue(_resImblDataStatus, _belmemexMlocOverID_ResImbl, _belmemexMlocTypeID_ResImbl, _resImbl, _resImbLoc, True, , , , _resImblLCStatus)
            End If
            If _doCorrPhToPh Then
                ' Uses slot 0 (leads 1 to 2) only, with the ambient temperature and asset section.
                ' The CheckValue call passes no row, so the result is graded and alerted but not
                ' written to the grid.
                i = ResistanceCalculations.CalculateResPhToPhCorrected(_resisVals(0), _corrRes12, _ambTemp, _belmemexAssetSectionId)
                CheckValue(_corrRes12DataStatus, _belmemexMlocOverID_CorrRes12, _belmemexMlocTypeID_CorrRes12, _corrRes12)
            End If

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try

    End Function


    Private Function TestIndLeadToLead(ByVal Lead1 As Integer, ByVal Lead2 As Integer, ByVal Row As Integer) As Boolean

        Dim LeadOut As Integer
        Dim LeadCheck As Single
        Dim outtMsg As String = ""
        Dim CheckArrayPosition As Integer
        Dim arrayposition As Integer
        Dim inds As Single
        Dim i As Integer

        Try
            ' Turn On Lowvoltage
            If Not _lowVoltOn Then
                i = _MCERun.MCEPowerOn(1, _unitID, AssemblyLocation, UI.ActiveSelection.isPractice) ' On, debug = false
                If i = 1 Then
                    _lowVoltOn = True
                    If _pauseIsOn = True Then
                        ClsUtil.pause(500)
                    End If
                ElseIf i = 2 Then
                    Return True
                Else
                    TestStartError(MultiLang.Translate("Unable To Communicate With MCE Tester"), False, False, False)
                    Return False
                End If
            End If
            If Lead1 = 1 And Lead2 = 2 Then
                CheckArrayPosition = 12
                arrayposition = 0
                ' Reads the resistance that TestResisLeadToLead stored for the same slot and
                ' passes it to the inductance capture, so the resistance step for a pair should
                ' run before its inductance step.
                inds = _resisVals(arrayposition)
            ElseIf Lead1 = 3 And Lead2 = 1 Then
                CheckArrayPosition = 13
                arrayposition = 1
                inds = _resisVals(arrayposition)
            ElseIf Lead1 = 2 And Lead2 = 3 Then
                CheckArrayPosition = 23
                arrayposition = 2
                inds = _resisVals(arrayposition)
            Else
                Debug.DisplayError(New InvalidOperationException, String.Format("The leads being tested were incorrect. Lead1: {0}  Lead2: {1}", Lead1, Lead2))
            End If
            If _userStopTest = True Then
                i = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                _lowVoltOn = False '  Turn off low voltage
                Return True
            End If
            AddToTestText("") 'check 1
            AddToTestText(MultiLang.TranslateFormat("Inductance Test Lead {0} to {1}", Lead1, Lead2))
            DisplayTestFrequency()
            ' _testFreq is the frequency just displayed; it is also handed to CheckValue as the
            ' reference value for grading.
            i = _MCERun.CaptureIndPhToPh(_calibrationValue, inds, CheckArrayPosition, _testFreq, _indVals(arrayposition), LeadOut, AssemblyLocation, outtMsg, UI.ActiveSelection.isPractice)
            If i <> 1 Then
                TestStartError(outtMsg, False, False, False) ' with error trap
                Return False
            End If
            CheckValue(_indValsDataStatus(arrayposition), _belmemexMlocOverID_IndPHtoPH(arrayposition), _belmemexMlocTypeID_IndPHtoPH(arrayposition), _indVals(arrayposition), Row, True, _testFreq, True)
            AddToTestText(outtMsg)  'check 2

            If _doIndImb Then
                UpdateLCStatus(_indImblLCStatus, _indValsDataStatus)
                If _indImblLCStatus = 0 Then
                    ' Each phase value is formatted for its resolution and parsed back to Single,
                    ' so the imbalance is computed from the values as formatted rather than from
                    ' full precision.
                    i = _MCERun.CalculateIndImbal(Single.Parse(ResolutionFormatter.FormatValueForResolution(_indVals(0), 38, 3, _testFreq, 3)),
                                                 Single.Parse(ResolutionFormatter.FormatValueForResolution(_indVals(1), 119, 3, _testFreq, 3)),
                                                 Single.Parse(ResolutionFormatter.FormatValueForResolution(_indVals(2), 120, 3, _testFreq, 3)),
                                                 _indImbl, LeadOut)
                Else
                    _indImbl = 2
                End If
                ' Rounds to two places away from zero, so 3.125 becomes 3.13 rather than 3.12; the
                ' placeholder 2 is unchanged.
                _indImbl = Math.Round(_indImbl, 2, MidpointRounding.AwayFromZero)
                CheckValue(_indImblDataStatus, _belmemexMlocOverID_IndImbl, _belmemexMlocTypeID_IndImbl, _indImbl, _indImbLoc, True, , , , _indImblLCStatus)
            End If

            If _doIndAve = True Then
                UpdateLCStatus(_aveIndLCStatus, _indValsDataStatus)
                If _aveIndLCStatus = 0 Then
                    ' Plain mean of the three slots, e.g. 10, 12 and 14 give 12. It is computed
                    ' only when every slot status allows it, otherwise set to 2; the result is
                    ' graded without a grid row.
                    _inductanceAverage = (_indVals(0) + _indVals(1) + _indVals(2)) / 3
                Else
                    _inductanceAverage = 2
                End If
                CheckValue(_aveIndDataStatus, _belmemexMlocOverID_AveInd, _belmemexMlocTypeID_AveInd, _inductanceAverage, , , , , , _aveIndLCStatus)
            End If

            Return True

        Catch ex As Exception
            ' Each test logs its exception and returns False, the default for Boolean.
            Debug.DisplayError(ex, "")

        End Try

    End Function


    ' Test 
    Private Function TestCapToGnd(ByVal Lead1 As Integer, ByVal Row As Integer) As Boolean

        Dim capVal As Single
        Dim CleanGndCapacitance As Integer 'This is used in calculating Cap with magnetic discharge
        Dim outtMsg As String = ""
        Dim i As Integer
        Dim LeadOut As Integer

        Try

            ' Turn On Lowvoltage
            If Not _lowVoltOn Then
                ' Unlike the other steps, any result other than 1 is treated as a failure here,
                ' and the 500 ms pause always runs, whatever _pauseIsOn holds.
                i = _MCERun.MCEPowerOn(1, _unitID, AssemblyLocation, UI.ActiveSelection.isPractice) ' On, debug = false
                If i <> 1 Then
                    TestStartError(MultiLang.Translate("Unable To Communicate With MCE Tester"), False, False, False)
                    Return False
                End If
                _lowVoltOn = True
                ClsUtil.pause(500)
            End If

            ' Test was stopped
            If _userStopTest Then '=True Then
                i = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                _lowVoltOn = False '  Turn off low voltage
                Return True
            End If

            ' Test for Lead 1 moved here and changed to CapToGnd
            AddToTestText("")
            AddToTestText(MultiLang.Translate("Capacitance Lead 1 to Ground"))

            ' Magnetic Discharge
            If _MCERun.MagneticDischargeOn Then
                ' The discharge before capture uses 10 as its second argument, as the resistance
                ' step does.
                TestCapToGnd = MagneticDischarge(i, 10)
            End If
            ' Set whether or not a discharge ran, so the next lead-to-lead resistance step always
            ' discharges before measuring.
            DoubleMagneticDischarge = True

            ' Lead 1 is fixed here; the reading lands in _capToGroundVal and is graded against
            ' this step's row.
            i = _MCERun.CaptureCapToGND(_calibrationValue, 1, _capToGroundVal, LeadOut, AssemblyLocation, outtMsg, UI.ActiveSelection.isPractice) ' get cap to ground.  Lead 1 set during init test
            If i <> 1 Then   ' CAP Test was not run and can not to completed. (Bad)
                TestStartError(outtMsg, False, False, False)
                Return False
            End If
            AddToTestText(outtMsg)

            CheckValue(_capDataStatus, _belmemexMlocOverID_Cap, _belmemexMlocTypeID_Cap, _capToGroundVal, Row, True)

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try

    End Function


    ''' <summary>
    ''' Grades one reading and routes the outcome. With LCStatus 0 it lets ClsUtil.CheckForOverRange
    ''' fill the display text, colour, status and override id by reference, then mirrors the status
    ''' back through LCStatus. A nonzero LCStatus forces status 2 without range checking. Alerts
    ''' follow unless the status is 2, yet an incoming LCStatus of 1 still alerts, because the
    ''' condition tests LCStatus after it has been kept. Traced: LCStatus 1 in gives DataStatus 2
    ''' and an alert; LCStatus 0 with a range result of 2 gives LCStatus 2 and no alert.
    ''' </summary>
    Private Sub CheckValue(ByRef DataStatus As Integer,
                           ByRef belmemex_mloc_over_id As Integer,
                           ByVal BelmeMexMlocTypeID As Integer,
                           ByRef RawData As Single,
                           Optional ByVal Row As Integer = 0,
                           Optional ByVal IsRow As Boolean = False,
                           Optional ByVal RefValue As Single = 0,
                           Optional ByVal IsRef As Boolean = False,
                           Optional ByRef DisplayText As String = "",
                           Optional ByRef LCStatus As Integer = 0,
                           Optional pdmatechtypeid As Integer = -1)

        Dim BkColor As Integer
        Dim ErrorMessage As String

        ' White is the default row colour; CheckForOverRange may replace it by reference.
        BkColor = General.convertRGBStringToInteger("255,255,255")

        ' -1 marks "not supplied", so the current tester's tech type is used.
        If pdmatechtypeid = -1 Then pdmatechtypeid = GetBelmemexTechTypeId.CurrentTester
        ErrorMessage = "Capturing Datapoint ---------"
        ErrorMessage &= System.Environment.NewLine & $"   TechTypeId: {pdmatechtypeid}"
        ErrorMessage &= System.Environment.NewLine & $"   BelmeMexMlocTypeID: {BelmeMexMlocTypeID}"
        ErrorMessage &= System.Environment.NewLine & $"   RefValue: {RefValue}"
        ErrorMessage &= System.Environment.NewLine & $"   LCStatus: {LCStatus}"
        ErrorMessage &= System.Environment.NewLine & $"   RawData: {RawData}"

        ' The assembled text only goes to debug output; it is not shown to the user.
        Debug.WriteLine(ErrorMessage)

        If LCStatus = 0 Then
            ClsUtil.CheckForOverRange(DisplayText, BkColor, BelmeMexMlocTypeID, RawData, _overRangeDataSet, RefValue, pdmatechtypeid, DataStatus, belmemex_mloc_over_id)
            Debug.WriteLine("       Going to use belmemex_mloc_over_id: " & belmemex_mloc_over_id)
            ' Copying the status back through the ByRef LCStatus lets callers such as the
            ' imbalance checks keep the graded result.
            LCStatus = DataStatus
        Else
            DataStatus = 2
        End If

        If DataStatus <> 2 Or LCStatus = 1 Then
            AddAlertAlarm(RawData, belmemex_mloc_over_id, DisplayText, BkColor, DataStatus, BelmeMexMlocTypeID, LCStatus)
            Debug.WriteLine("       Going to use belmemex_mloc_over_id: " & belmemex_mloc_over_id)
        End If

        ' Only calls that pass a row write to the grid (IsRow, or a row other than 0 as the test
        ' steps give their ePhases row): the text goes to column 1 and the colour is read as a
        ' Win32 colour value.
        If IsRow = True OrElse Row <> 0 Then
            DataGrid.ActiveSheet.Cells(Row, 1).Text = DisplayText
            DataGrid.ActiveSheet.Rows(Row).BackColor = ColorTranslator.FromWin32(BkColor)
            DeHighLightRow(Row)
        End If

    End Sub


End Class
End Namespace
