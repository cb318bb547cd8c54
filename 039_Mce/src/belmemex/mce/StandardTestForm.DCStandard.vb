' The DCStandard function runs a fixed measurement sequence through _MCERun: lead 1 to ground
' capacitance, lead 1 to 2 resistance, a magnetic discharge and timed supply short, lead 1 to 2
' inductance, then lead checks on leads 1, 2 and 4. Each step highlights its grid row, writes
' translated text to the test log and passes its reading to CheckValue with that row number. A
' capture that does not return 1 goes to TestStartError and the function returns False. A user
' stop request or a lead impedance above the maximum also ends the run early. The inductance
' capture takes the resistance already stored in _ResisVals(0), so the resistance step must run
' before it.
Imports ZenroLin
Imports belmemex.util
Imports Mce.belmemex.mce.ClsUtil

Namespace belmemex.mce
Partial Public Class StandardTestForm
    Inherits System.Windows.Forms.Form
    Implements ZenroLin.Simplified.IFormStackable



    ' mods associated with the DCStandard test conversion to use the MCERun reference

    Private Function DCStandard() As Boolean

        ' Every capture below writes its result code here, and only a value of 1 counts as
        ' success.
        Dim retStatus As Integer
        Dim deviceStatus As Integer
        Dim testStatus As String = ""
        Dim resistance As Single
        Dim int1 As Integer
        Dim needToCheckStop As Boolean
        Dim resistanceOk As Boolean

        AddToTestText($"{MultiLang.Translate("Ambient Temperature = ")}{getPreferredTemperatureValue()}")
        AddToTestText("")

        ' This discharge runs only when the MCERun reference has magnetic discharge switched on.
        If _MCERun.MagneticDischargeOn Then
            needToCheckStop = MagneticDischarge(retStatus)
        End If

        ' The leads are tested before any measurement, and on failure the comm port is closed so
        ' the function does not return False with the port still open.
        If TestAllLeads(3) = False Then
            retStatus = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
            DCStandard = False
            Exit Function
        End If

        'Test 1 - Capacitance Lead 1 to Ground
        HighLightRow(3)
        AddToTestText("")
        AddToTestText(MultiLang.Translate("Capacitance Lead 1 to Ground"))

        ' The capacitance is written to _Cap and testStatus receives the message that is logged
        ' below.
        retStatus = _MCERun.CaptureCapToGND(_calValue, 1, _Cap, deviceStatus, AssemblyLocation, testStatus, UI.ActiveSelection.isPractice)

        ' The message in testStatus goes to TestStartError and none of the later steps run.
        If retStatus <> 1 Then
            TestStartError(testStatus, False, False, False)
            DCStandard = False
            Exit Function
        End If

        ProgressBar2.Increment(1)

        AddToTestText(testStatus)

        CheckValue(_CapDataStatus, _belmemexMlocOverID_Cap, _belmemexMlocTypeID_Cap, _Cap, 3, True)

        If UserRequestedStopTest() Then
            Return (False)
        End If

        'Test 2 Res 1 to 2
        HighLightRow(4)
        If PauseIsOn = True Then pause(500)


        If _MCERun.MagneticDischargeOn Then
            needToCheckStop = MagneticDischarge(retStatus)
        End If

        AddToTestText("")
        AddToTestText(MultiLang.Translate("Resistance Test Lead 1 to 2"))

        ' The lead 1 to 2 resistance lands in _ResisVals(0), which the inductance capture reads
        ' later.
        retStatus = _MCERun.CaptureResPhToPh(_calValue, 0, 12, _scaleFactor, _initialScale, _actualScale, _ResisVals(0), deviceStatus, AssemblyLocation, testStatus, UI.ActiveSelection.isPractice)

        If retStatus <> 1 Then
            TestStartError(testStatus, False, False, False)
            DCStandard = False
            Exit Function
        End If

        ProgressBar2.Increment(1)

        DisplayOffsetCheck()

        CheckValue(_ResValsDataStatus(0), _belmemexMlocOverID_ResPHtoPH(0), _belmemexMlocTypeID_ResPHtoPH(0), _ResisVals(0), 4, True)


        ' testStatus is logged only when _ResValsDataStatus(0) is nonzero after CheckValue has
        ' run.
        If _ResValsDataStatus(0) <> 0 Then AddToTestText(testStatus)

        ' The corrected resistance is worked out only if the data template's mevent_num_data table
        ' holds at least one row with the corrected resistance type id, matched as a quoted string
        ' in the filter.
        If _testDataTemplateDS.Tables("mevent_num_data").Select("belmemex_mloc_type_id = '" & _belmemexMlocTypeID_CorrRes12 & "'").Length > 0 Then

            retStatus = ResistanceCalculations.CalculateResPhToPhCorrected(_ResisVals(0), _CorrRes12, _ambTemp, _belmemexAssetSectionId)

            ' This flag records that a corrected phase-to-phase value was produced during this
            ' run.
            _doCorrPhToPh = True
            CheckValue(_CorrRes12DataStatus, _belmemexMlocOverID_CorrRes12, _belmemexMlocTypeID_CorrRes12, _CorrRes12, 0, False)

        End If

        If UserRequestedStopTest() Then
            Return (False)
        End If

        'Clear Test
        AddToTestText("")
        AddToTestText(MultiLang.Translate("Magnetic Field Discharge - 10 Seconds"))
        ' Unlike the earlier discharges, this one does not depend on MagneticDischargeOn.
        needToCheckStop = MagneticDischarge(retStatus)

        'Discharge Test
        lblIndvTests.Text = MultiLang.Translate("Discharge Progress")
        ProgressBar1.Visible = True
        lblIndvTests.Visible = True
        retStatus = _MCERun.SupplyShort(AssemblyLocation, UI.ActiveSelection.isPractice)
        ' The maximum of 20 matches the loop count, so the bar fills after 20 waits of 500 ms,
        ' about 10 seconds. A stop is checked on each pass, so a stop request is seen within about
        ' half a second.
        ProgressBar1.Maximum = 20
        For int1 = 1 To 20
            pause(500)
            If UserRequestedStopTest() Then
                Return (False)
            End If
            ProgressBar1.Increment(1)
        Next

        ProgressBar1.Visible = False
        lblIndvTests.Visible = False

        If UserRequestedStopTest() Then
            Return (False)
        End If


        'Test 3 Ind 1 to 2
        HighLightRow(5)
        AddToTestText("")
        AddToTestText(MultiLang.Translate("Inductance Test Lead 1 to 2"))

        DisplayTestFrequency()

        ' The stored resistance and the frequency shown by DisplayTestFrequency are both passed
        ' in, and the inductance is written to _IndVals(0).
        retStatus = _MCERun.CaptureIndPhToPh(_calValue, _ResisVals(0), 12, _testFreq, _IndVals(0), deviceStatus, AssemblyLocation, testStatus, UI.ActiveSelection.isPractice)

        If retStatus <> 1 Then
            TestStartError(testStatus, False, False, False)
            DCStandard = False
            Exit Function
        Else

            ProgressBar2.Increment(1)
            ' Unlike the earlier CheckValue calls, this one also passes the test frequency and a
            ' further True flag.
            CheckValue(_IndValsDataStatus(0), _belmemexMlocOverID_IndPHtoPH(0), _belmemexMlocTypeID_IndPHtoPH(0), _IndVals(0), 5, True, _testFreq, True)
            AddToTestText(testStatus)

            If UserRequestedStopTest() Then
                Return (False)
            End If

            ' Check Lead 1
            HighLightRow(6)
            AddToTestText("")
            ' LeadCheck writes the lead's impedance to resistance and a status to deviceStatus,
            ' which is shown in row 6 and in the status window.
            retStatus = _MCERun.LeadCheck(_calValue, 1, resistance, deviceStatus, AssemblyLocation, testStatus, UI.ActiveSelection.isPractice)

            If retStatus <> 1 Then
                TestStartError(testStatus, False, False, False)
                DCStandard = False
                Exit Function
            Else

                ProgressBar2.Increment(1)
                UpdateLeadCheckCell(6, deviceStatus)
                AddLeadCheckStatusToStatusWindow(1, deviceStatus)
                DeHighLightRow(6)
                ' Only a value strictly above the maximum fails, so a reading equal to
                ' MaximumLeadCheckImpedance passes.
                If resistance > _MCERun.MaximumLeadCheckImpedance Then
                    LeadFailure()
                    DCStandard = False
                    Exit Function
                End If
                If UserRequestedStopTest() Then
                    Return (False)
                End If

                ' Check Lead 2
                HighLightRow(7)
                retStatus = _MCERun.LeadCheck(_calValue, 2, resistance, deviceStatus, AssemblyLocation, testStatus, UI.ActiveSelection.isPractice)

                If retStatus <> 1 Then
                    TestStartError(testStatus, False, False, False)
                    DCStandard = False
                    Exit Function
                Else
                    ProgressBar2.Increment(1)
                    UpdateLeadCheckCell(7, deviceStatus)
                    AddLeadCheckStatusToStatusWindow(2, deviceStatus)
                    DeHighLightRow(7)
                    If resistance > _MCERun.MaximumLeadCheckImpedance Then
                        LeadFailure()
                        DCStandard = False
                        Exit Function
                    End If
                    If UserRequestedStopTest() Then
                        Return False
                    End If

                    ' Check Lead 4
                    HighLightRow(8)
                    ' Lead 4 follows lead 2, so this sequence checks leads 1, 2 and 4 only.
                    retStatus = _MCERun.LeadCheck(_calValue, 4, resistance, deviceStatus, AssemblyLocation, testStatus, UI.ActiveSelection.isPractice)
                    If retStatus <> 1 Then
                        TestStartError(testStatus, False, False, False)
                        DCStandard = False
                        Exit Function
                    Else
                        ProgressBar2.Increment(1)
                        UpdateLeadCheckCell(8, deviceStatus)
                        AddLeadCheckStatusToStatusWindow(4, deviceStatus)
                        DeHighLightRow(8)
                        If resistance > _MCERun.MaximumLeadCheckImpedance Then
                            LeadFailure()
                            DCStandard = False
                            Exit Function
                        End If
                        If UserRequestedStopTest() Then
                            Return (False)
                        End If

                        ' This step runs only after all three lead checks have passed, and row 9
                        ' is passed to CalcResistance.
                        resistanceOk = CalcResistance(9)


                    End If
                End If
            End If
        End If

        ' ProgressBar2 gets one more step only when _doPITest is False.
        If Not _doPITest Then ProgressBar2.Increment(1)
        ' True is reached only when every capture returned 1, no lead went over the impedance
        ' limit and no stop was requested.
        DCStandard = True

    End Function

End Class
End Namespace
