Imports belmemex.util

Namespace belmemex.mce
    Partial Class StandardTest
        Inherits Global.belmemex.util.BelmemexForm

#Region "   M e t h o d s    "

        ''' <summary>
        ''' This method will add the AfterTest simplified control. This primarily used
        ''' to display Retest button only if the user did not perform a StopTest
        ''' </summary>
        ''' <remarks></remarks>
        ''' 
        Private Sub AddAfterTestSimplifiedControls()
            Try
                If UI.runninginsimplified Then
                    'we already know the danger level
                    Me.DisplayTestButton(False)
                    Me.DisplayStopTestButton(False)
                    Dim mypbutt As New Global.belmemex.util.SimpleControlPanelButtonsState(True)
                    'set the initial states
                    With mypbutt
                        .ComposeNote.SetValues(True, True)
                        .GoBack.SetValues(True, True)
                        .TestSelection.SetValues(False, False)
                        .FaultZone.SetValues(False, False)
                        .TestHistory.SetValues(False, False)
                        .MessageCenter.SetValues(True, True)
                    End With
                    UI.simplifiedmenucontroller.SetButtonEnabledState(mypbutt)

                    If _userStopTest = False Then
                        _upButton.Visible = True
                        _downButton.Visible = True
                        _retestButton.Visible = True
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        ''' <summary>
        ''' This method will set the visibility of the Test button
        ''' </summary>
        ''' <param name="isVisible"></param>
        ''' <remarks></remarks>
        ''' 
        Private Sub DisplayTestButton(ByVal isVisible As Boolean)
            If (References.UI.RunningInSimplified) Then
                SwitchVisibility(ButtonTest, False)
                SwitchVisibility(_testButton, isVisible)

            Else
                SwitchVisibility(ButtonTest, isVisible)
            End If
        End Sub
        ''' <summary>
        ''' This method will set the visibility of the StopTest button
        ''' </summary>
        ''' <param name="isVisible"></param>
        ''' <remarks></remarks>
        ''' 
        Private Sub DisplayStopTestButton(ByVal isVisible As Boolean)
            If (References.UI.RunningInSimplified) Then
                SwitchVisibility(ButtonStop, False)
                SwitchVisibility(_stopButton, isVisible)
            Else
                SwitchVisibility(ButtonStop, isVisible)
            End If
        End Sub
        Private Sub SwitchVisibility(ByRef control As System.Windows.Forms.Button, ByVal isVisible As Boolean)
            If (IsNothing(control)) Then
                Exit Sub
            End If
            control.Visible = isVisible

        End Sub
        ''' <summary>
        ''' Adds text to Test Text
        ''' </summary>
        ''' <param name="text">Text to be added</param>
        ''' <remarks></remarks>
        Private Sub AddToTestText(ByVal text As String)
            TestText.Items.Add(text)
            TestText.TopIndex = TestText.Items.Count - 1
            Update()
        End Sub

        Private Sub AddLeadCheckStatusToStatusWindow(ByVal leadNumber As Integer, ByVal dataQuality As Integer)
            Dim passStatus As String = ""

            If (dataQuality = 2) Then
                passStatus = MultiLang.Translate("PASSED")
            Else
                passStatus = MultiLang.Translate("FAILED")
            End If

            Me.AddToTestText(MultiLang.TranslateFormat("Impedance - Test Lead {0}: {1}", leadNumber, passStatus))
        End Sub

        Private Function SaveTest() As Boolean
            Dim allThreadsFinished As Boolean = (_isSaved And _PIDAIsSaved)
            If (allThreadsFinished) Then
                ClsUtil.EnableX(Me)
                Return True
            End If

            Try
                Dim shouldAllowSave As Boolean = (_allowSave And (Me._doAutoTest = False))

                If (shouldAllowSave) Then
                    Dim testname As String = ""

                    Select Case _testTypeId

                        Case 5
                            testname = MultiLang.Translate("A/C Standard Test")
                            Exit Select
                        Case 6
                            testname = MultiLang.Translate("Synchronous Test")
                            Exit Select
                        Case 7
                            testname = MultiLang.Translate("D/C Standard Test")
                            Exit Select
                        Case 8
                            testname = MultiLang.Translate("Resistor Bank Test")
                            Exit Select
                    End Select

                    Me._whatToSave(DATA_TO_SAVE.Settings) = True

                    Me._whatToSave(DATA_TO_SAVE.StandardTest) = True

                    Me._whatToSave(DATA_TO_SAVE.PolarizationIndex) = (Me._doPITest = True And Me._PIDAIsSaved = False) And (Me._PIAllowSave = True)

                    If (Me._whatToSave(DATA_TO_SAVE.Settings) = False) Then
                        'nothin to save
                        ClsUtil.EnableX(Me)
                        EnableRetestButtons()
                        Return False
                    End If

                    ClsUtil.DisableX(Me)

                    Dim mySaver As New ClsSaveMCEData(Me.References)
                    DisplayTestButton(False)
                    Me.Cursor = Cursors.WaitCursor

                    mySaver.setParentForm = Me
                    Dim didSaveStandardTestOk As Boolean = False
                    If (Me._whatToSave(DATA_TO_SAVE.StandardTest)) Then
                        didSaveStandardTestOk = (mySaver.SaveStandardTest())
                        'save vi data
                    Else
                        didSaveStandardTestOk = True
                    End If

                    Dim didSaveDAPI As Boolean = False

                    If (_doPITest And _whatToSave(DATA_TO_SAVE.PolarizationIndex)) Then
                        Dim saveMessage As String = Nothing

                        didSaveDAPI = mySaver.SavePIDATest(Me._PITestResults, Me._testsCompleted, saveMessage)
                    ElseIf (_doPITest) Then
                        'we have already saved the tests so signal good save has occured...or something
                        didSaveDAPI = True
                    End If

                    Me.Cursor = Cursors.Default
                    If (didSaveStandardTestOk And (didSaveDAPI Or (_doPITest = False))) Then
                        If (_whatToSave(DATA_TO_SAVE.PolarizationIndex) Or _whatToSave(DATA_TO_SAVE.StandardTest)) Then

                            MessageBox.Show(MultiLang.Translate("Save Completed!"), MultiLang.Translate("Save Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            mySaver.createTestMessage(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                            UI.RefreshAndUpdateInfo(_assetUUID) ' so that DisplayBuilder's asset will be synced with the database

                            DisplaySaveButton(False)
                            DisplayExitButton(True)


                        End If

                        If (_whatToSave(DATA_TO_SAVE.StandardTest) = False) Then
                        Else
                            Me.btnSave.Enabled = False
                            Me._saveMenu.Enabled = False
                            _isSaved = True
                        End If

                        If (_doPITest And _whatToSave(DATA_TO_SAVE.PolarizationIndex) = False) Then
                        Else
                            _PIDAIsSaved = True
                        End If
                        Me.BtnExit.Enabled = True

                    Else

                        If (didSaveDAPI And _doPITest) Then
                            MessageBox.Show(MultiLang.Translate("Standard Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClsUtil.EnableX(Me)
                            Me._PIDAIsSaved = True
                            Return False
                        ElseIf (didSaveStandardTestOk) Then
                            MessageBox.Show(MultiLang.Translate("PI Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClsUtil.EnableX(Me)
                            Me._isSaved = True
                            Return False

                        End If

                        MessageBox.Show(MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ClsUtil.EnableX(Me)
                        Return False
                    End If


                End If

                'Cancel low voltage
                If _lowVoltOn = True Then
                    Dim commportStatus As Integer = _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
                    _lowVoltOn = False
                End If

                ClsUtil.EnableX(Me)
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                Debug.DisplayError(ex, "")
                ClsUtil.EnableX(Me)
                Return False
            End Try
            Return True

        End Function
        Private Sub UpdateLCStatus(ByRef LCStatus As Integer, DataStatus As Integer())

            ' Default Lead Check Status to PASSED
            Dim LeadsOK As Boolean = True

            ' Change lead check status based on data quality.
            Dim i As Integer
            For i = 0 To DataStatus.Length - 1
                If DataStatus(i) <> 0 Then
                    LeadsOK = False
                End If
            Next

            If LeadsOK Then
                LCStatus = 0
            Else
                LCStatus = 1
            End If

        End Sub
        Private Sub RunPreTestLogic()
            _MCERun.RunPreTestLogic()

        End Sub
        Private Sub RunPostTestLogic()
            _MCERun.RunPostTestLogic()

        End Sub

        ''' <summary>
        ''' Sparks the graphing for the test, connects to the connection type
        ''' if desired, and runs all the different test types appropriately.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub RunTest()

            Try
                DisableMenus()

                If Me.PreTestMessagePopUps Then

                    Return

                End If
                AddStopButton()
                DisplayTestButton(False)
                RunPreTestLogic()

                UI.testInProgress()
                LabelStatus.Text = MultiLang.Translate("In Progress")
                LabelStatus.ForeColor = System.Drawing.Color.Red

                Static firstLoop As Boolean = True
                If (firstLoop) Then
                    Me.StartTest()
                    firstLoop = False
                End If

                If (TurnMCEPowerOn() = False) Then
                    Return
                End If
                If _pauseIsOn = True Then
                    ClsUtil.pause(500)
                End If
                DisplayStopTestButton(True)
                ButtonStop.Enabled = True
                _testStarted = True
                _testDone = StartTestExecutionBasedOnTestType(_testTypeId)
                Me._allowSave = _testDone

            Catch ex As Exception
                Debug.DisplayError(ex, "")
                Throw ex
            End Try

        End Sub

        Private Sub StandardTestCompleted()
            Me._allowSave = Me._testDone
            EnableMenus()

            RunPostTestLogic()
            If (_doPITest = False) Then
                DisplayStopTestButton(False)
                If (_allowSave) Then
                    'If Retest is pressed the rest of the function will still get ran so add back in to 
                    'set the prog bar visible again.
                    EnableRetestButtons()
                    Me.ProgressBar2.Visible = False
                    Me.lblTotalTest.Visible = False
                    DisplayExitButton(False)

                    DisplaySaveButton(True)
                    Me.btnSave.Enabled = True
                    Me._saveMenu.Enabled = True

                    'We were successful 

                    LabelStatus.Text = MultiLang.Translate("Test Completed")
                    LabelStatus.ForeColor = System.Drawing.Color.Black

                Else
                    DisplayExitButton(True)

                    HideTestProgressLabels()

                End If


                Dim myForm As Form = Me
                ClsUtil.EnableX(myForm)

                UI.TestEnded()
                DataGrid.ActiveSheet.Models.Selection.SetSelection(0, 0, 1, 4)

                Me.AddAfterTestSimplifiedControls()

            End If

        End Sub

        Public Function MagneticDischarge(ByRef ExecutionStatus As Integer, Optional ByVal MagneticDischargeTime As Int32 = 10) As Boolean
            _MCERun.LogData("TestActivity", "<Name>MagneticDischarge</Name><Duration>" & (MagneticDischargeTime * 1000).ToString & "</Duration>")

            AddToTestText("")
            AddToTestText("Magnetic Field Discharge - " & MagneticDischargeTime.ToString & " Seconds")

            lblIndvTests.Text = "Discharge Progress"
            ProgressBar1.Visible = True
            lblIndvTests.Visible = True

            ' Turns on the low voltage power supply
            ExecutionStatus = _MCERun.SupplyShort(AssemblyLocation, UI.ActiveSelection.isPractice)

            ' Magnetic Field Discharge Loop
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = MagneticDischargeTime * 2
            Dim j As Integer
            For j = 1 To 2 * MagneticDischargeTime
                ' Pause 1 seconds
                ClsUtil.pause(500)

                ' Check for user Stop requests
                If Me.UserRequestedStopTest Then
                    Return False
                End If

                ' Increment the progress bar
                ProgressBar1.Increment(1)
            Next
            ProgressBar1.Visible = False
            lblIndvTests.Visible = False

            ' Check for user Stop requests
            If Me.UserRequestedStopTest Then
                Return False
            Else
                Return True
            End If
        End Function

        Private Sub EnableMenus()
            _fileMenu.Enabled = True
            _viewMenu.Enabled = True
        End Sub

        Private Sub DisableMenus()
            _fileMenu.Enabled = False
            _viewMenu.Enabled = False
        End Sub
        Private Sub HideTestProgressLabels()
            Me.lblIndvTests.Visible = False
            Me.lblTotalTest.Visible = False
            Me.ProgressBar1.Visible = False
            Me.ProgressBar2.Visible = False
        End Sub
        Private Sub ShowTestProgressLabels()
            Me.lblIndvTests.Visible = True
            Me.lblTotalTest.Visible = True
            Me.ProgressBar1.Visible = True
            Me.ProgressBar2.Visible = True
        End Sub

#End Region

#Region "   E v e n t s    "

        Private Delegate Sub TestStatusChangedEventHandler(ByVal o As Object)
        Private Event TestStatusChanged As TestStatusChangedEventHandler

#End Region

    End Class
End Namespace
