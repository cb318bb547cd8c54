Imports MCEControl
Imports ZenroLin.Simplified
Imports belmemex.util
Imports Mce.belmemex.belmemexShared
Imports ZenroLin

Namespace belmemex.mce
Partial Public Class StandardTestForm
    Inherits System.Windows.Forms.Form
    Implements IFormStackable

#Region "UI Properties"

#End Region

    Private Function SaveTest() As Boolean

        ' Nothing converts to False for a Boolean, so the result defaults to a failed save.
        SaveTest = Nothing
        Dim PIDATest As Boolean

        ' Both parts are already stored, so a repeated call only re-enables the form and reports
        ' success.
        If _IsSaved And _PIDAIsSaved Then
            ClsUtil.EnableX(Me)
            Return True
        End If

        'Saves a Standard Test
        Try

            'Check to make sure a save is needed
            If _allowSave = True And _doAutoTest = False Then

                Dim strTestName As String = ""
                '~~ Need to do this because the MCE Console returns different
                '~~ Test type than the Penguin MCE Console generated.
                Select Case _testTypeId
                    Case StandardTestTypes.STATorControlAcStandardTest
                        strTestName = Translate("A/C Standard Test")

                    Case StandardTestTypes.SSSyncStandardTest
                        strTestName = Translate("Synchronous Test")

                    Case StandardTestTypes.SSDCStandardTest
                        strTestName = Translate("D/C Standard Test")

                    Case StandardTestTypes.TestResistanceBank
                        strTestName = Translate("Resistor Bank Test")
                End Select

                _WhatToSave(0) = True 'Save the test
                _WhatToSave(2) = True 'Save the resistance

                'Check for PIDA and PI tests
                If _doPITest = True And _PIDAIsSaved = False And _piAllowSave = True Then
                    SaveTest = True
                    _WhatToSave(1) = True
                Else
                    SaveTest = False
                    _WhatToSave(1) = False
                End If

                If _WhatToSave(0) = False Then 'Are we saving?
                    ClsUtil.EnableX(Me)
                    EnableRetestButtons()
                    Return False
                Else
                    'Disable save and exit buttons
                    ClsUtil.DisableX(Me)
                    Dim save As New ClsSaveMCEData(references)


                    DisplayTestButton(False)
                    Me.Cursor = Cursors.WaitCursor
                    save.setParentForm = Me
                    'Save the Test Header and conditions
                    'Test name

                    If _WhatToSave(2) = True Then
                        SaveTest = save.SaveStandardTest
                    Else
                        SaveTest = True
                    End If


                    'Save the timed response data
                    If _doPITest = True And _WhatToSave(1) = True Then
                        PIDATest = save.SavePIDATest(_TestResults,
                                                     _TestsCompleted, Nothing)
                    ElseIf _doPITest Then
                        PIDATest = True
                    End If
                    Me.Cursor = Cursors.Default

                    ' Success needs the standard save plus either a saved PI result or no PI test
                    ' at all; PIDATest stays False when no PI test was requested.
                    If SaveTest And (PIDATest Or _doPITest = False) Then
                        If _WhatToSave(1) Or _WhatToSave(2) Then
                            MessageBox.Show(Translate("Save Completed!"), Translate("Save Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            save.createTestMessage(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                            UI.RefreshAndUpdateInfo(_assetUUID)
                            DisplaySaveButton(False)
                            DisplayExitButton(True)
                        End If
                        If Not _WhatToSave(2) Then
                            'result table save was not done
                        Else
                            btnSave.Enabled = False
                            _IsSaved = True
                        End If
                        ' The PI flag is set when no PI test was requested or its data was just
                        ' saved.
                        If _doPITest And _WhatToSave(1) = False Then
                            'Pi test was not completed
                        Else
                            _PIDAIsSaved = True
                        End If
                    Else
                        ' The PI data went through but the standard save did not, so the PI flag
                        ' is set to keep a later save from writing the PI data again.
                        If PIDATest And _doPITest Then
                            MessageBox.Show(Translate("Standard Save Failed"), Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClsUtil.EnableX(Me)
                            _PIDAIsSaved = True
                            Return False
                        ElseIf SaveTest Then
                            MessageBox.Show(Translate("PI Save Failed"), Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClsUtil.EnableX(Me)
                            _IsSaved = True
                            Return False
                        Else
                            MessageBox.Show(Translate("Test Save Failed"), Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClsUtil.EnableX(Me)
                            Return False
                        End If 'saveTest
                    End If 'saveTest
                End If
            End If
            ' This runs even when no save was done, such as for an auto test or a test that did
            ' not finish, so the comm port is always closed before the form is released.
            If _lowVoltOn Then
                Dim opRet As Integer = _MCERun.CloseCommport(UI.ActiveSelection.isPractice) 'call


                _lowVoltOn = False
            End If


            ClsUtil.EnableX(Me)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Debug.DisplayError(ex, "")
            ClsUtil.EnableX(Me)
            Return False
        End Try

        ' Also reached when nothing needed saving, which counts as success.
        Return True ' if nothing was done, must return true
    End Function
    ''' <summary>
    ''' LCStatus is written back to the caller; any entry that is not good marks the result
    ''' questionable, and an empty array gives OK.
    ''' </summary>
    Private Sub UpdateLCStatus(ByRef LCStatus As Integer, ByVal DataStatus() As Integer)

        Dim blnAllGood As Boolean = True
        Dim nnn As Integer
        With DataStatus
            For nnn = 0 To .Length - 1
                If DataStatus(nnn) <> LCMCE.eDataQuality.eQualGood Then blnAllGood = False
            Next

            If blnAllGood Then
                LCStatus = LCMCE.eLCStatus.eLCOK
            Else
                LCStatus = LCMCE.eLCStatus.eLCQuestionable
            End If
        End With

    End Sub

    Private Sub RunPreTestLogic()

        'If the Pre-Test logic needs to be performed as part of an orchestrated machine sequence please place the code in this method.  Otherwise it can be placed inline at the point in the sequence where it needs to be executed.
        _MCERun.RunPreTestLogic()

    End Sub

    Private Sub RunPostTestLogic()
        'If the Post-Test logic needs to be performed as part of an orchestrated machine sequence please place the code in this method.  Otherwise it can be placed inline at the point in the sequence where it needs to be executed.
        _MCERun.RunPostTestLogic()

    End Sub

    Private Sub RunTest()
        'Executes the test
        Dim LocalExecStatus As Integer

        Try

            If UI.ActiveSelection.isPractice Then
                MessageBox.Show(Translate("Simulated data will be captured in practice mode."), Translate("Practice Mode"), MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
            End If

            Dim result = MessageBox.Show(TranslateFormat("You are about to apply {0} volts to the circuit. Do you wish to continue?", _selectedVoltage), Translate("Start Test"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            ' On No, the form returns to its pre-test state and no voltage is applied.
            If result = DialogResult.No Then
                ' User clicked No in the MessageBox, exit the method
                ClsUtil.EnableX(Me)
                DisplayTestButton(True)
                EnableCustomParameterFields()
                Return ' Exit the method without calling StartTest()
            End If

            AddStopButton()

            DisplayTestButton(False) 'Disables the Run Test Button and Enables the Save and Exit Buttons
            RunPreTestLogic()

            UI.testInProgress()

            LabelStatus.Text = Translate("In Progress")
            LabelStatus.ForeColor = Color.Red

            ' A Static local in an instance method lives per form instance, so StartTest is sent
            ' only on the first run and retests on the same form skip it.
            Static blnRunOnce As Boolean = True
            If blnRunOnce Then
                Dim strTestName As String = ""
                '~~ Need to do this because the MCE Console returns different
                '~~ Test type than the Penguin MCE Console generated.
                If _doAutoTest = True Then
                    strTestName = Translate("MCE Auto")
                Else
                    strTestName = UI.ActiveSelection.test.test_name
                End If
                _MCERun.StartTest(AssemblyLocation, _assetUUID, strTestName, _assetName, "", "", "")
                blnRunOnce = False

            End If

            'Tell the MCE Console to power on
            LocalExecStatus = _MCERun.MCEPowerOn(1, _UnitID, AssemblyLocation, UI.ActiveSelection.isPractice) 'call

            ' Any status other than 1 is a failed power-on; the relays are closed before leaving
            ' so the circuit is not left energised.
            If LocalExecStatus <> 1 Then
                Dim msgBuilder As ExecutionStatusMessageBuilder =
                        New ExecutionStatusMessageBuilder(LocalExecStatus)
                TestStartError(msgBuilder.getStatusMessage(), False, False, True)
                RunPostTestLogic()            'close the relays before exiting with an error.
                Exit Sub
            End If
            If PauseIsOn = True Then
                ' When PauseIsOn is set, this adds a half second wait after power-on before the
                ' test begins.
                ClsUtil.pause(500)
            End If

            DisplayStopTestButton(True) 'Enable the STOP Button
            ButtonStop.Enabled = True
            _testStarted = True

            Select Case _testTypeId
                Case StandardTestTypes.STATorControlAcStandardTest
                    'AC Test Was Selected 
                    _testDone = ACStandard()


                Case StandardTestTypes.SSSyncStandardTest
                    'Synchronous Test was Selected
                    _testDone = Synchronous()

                Case StandardTestTypes.SSDCStandardTest
                    'DC test was selected
                    _testDone = DCStandard()

                Case StandardTestTypes.TestResistanceBank
                    'Resistor Bank Test was selected
                    _testDone = ResistorBank()
            End Select 'End Select
            ' Saving is allowed only when the selected test routine returned True; an unlisted
            ' test type leaves _testDone unchanged.
            _allowSave = _testDone
        Catch ex As Exception
            Debug.DisplayError(ex, "")

            Throw ex
        End Try

    End Sub

    Private Sub StandardTestCompleted()

        ' Re-read here because the test routine's result may have changed after RunTest set
        ' _allowSave, for example when the user aborted.
        _allowSave = _testDone 'it might get changed if user has aborted
        RunPostTestLogic()

        'Enable the controls after testing
        If _doPITest = False Then
            DisplayStopTestButton(False)

            If _allowSave Then
                EnableRetestButtons()
                ProgressBar2.Visible = False 'Hdies the other progress bar
                lblTotalTest.Visible = False 'Hides the other label
                DisplayExitButton(False)
                DisplaySaveButton(True) 'Displays the SAVE Button
                btnSave.Enabled = True
                LabelStatus.Text = Translate("Test Completed")
                LabelStatus.ForeColor = Color.Black
            Else
                DisplayExitButton(True)
                HideTestProgressLabels()
            End If

            ClsUtil.EnableX(Me)

            UI.TestEnded()
            ' Selects the first four cells of the first row once the test has ended.
            DataGrid.ActiveSheet.Models.Selection.SetSelection(0, 0, 1, 4)
            AddAfterTestSimplifiedControls()
        End If

    End Sub

    Public Function MagneticDischarge(ByRef ExecutionStatus As Integer, Optional ByVal MagneticDischargeTime As Integer = 10) As Boolean
        'This test disables all automatic controls.
        'This test Discharges the Magnetic Field by pulsing the relays 
        Dim i As Integer

        'Create a timestamp in the log and the report
        _MCERun.LogData("TestActivity", "<Name>MagneticDischarge</Name>" & "<Duration>" & (MagneticDischargeTime * 1000).ToString & "</Duration>")
        AddToTestText("")
        AddToTestText(Translate("Magnetic Field Discharge") & " - " & MagneticDischargeTime.ToString & " Seconds")
        lblIndvTests.Text = Translate("Discharge Progress")
        ProgressBar1.Visible = True
        lblIndvTests.Visible = True

        'Asks the MCE Console to start the Discharge
        ExecutionStatus = _MCERun.SupplyShort(AssemblyLocation, UI.ActiveSelection.isPractice) 'call ' 1 means shorted
        ' Two ticks per second, so the default of 10 seconds gives a maximum of 20.
        ProgressBar1.Value = 0 : ProgressBar1.Maximum = MagneticDischargeTime * 2

        ' Each pass waits 500 ms, so the total wait is MagneticDischargeTime seconds; a time of
        ' zero skips the wait entirely.
        For i = 1 To MagneticDischargeTime * 2 'milliseconds * seconds
            ClsUtil.pause(500) 'The Discharge Time
            'did user press stop
            If UserRequestedStopTest() Then Return False
            ProgressBar1.Increment(1) 'Assuming a 10 second Test 'Tricks the user into thinking this is progress
        Next
        ProgressBar1.Visible = False
        lblIndvTests.Visible = False
        ' Checked once more so that a stop during the final pause is still reported as False.
        If UserRequestedStopTest() Then Return False
        Return True
    End Function

    Private Sub HideTestProgressLabels()
        lblIndvTests.Visible = False
        lblTotalTest.Visible = False
        ProgressBar1.Visible = False
        ProgressBar2.Visible = False
    End Sub

    Private Sub ShowTestProgressLabels()
        lblIndvTests.Visible = True
        lblTotalTest.Visible = True
        ProgressBar1.Visible = True
        ProgressBar2.Visible = True
    End Sub

End Class
End Namespace
