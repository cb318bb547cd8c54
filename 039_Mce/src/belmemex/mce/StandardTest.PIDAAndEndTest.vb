' Finishes an insulation test run on this form. It reports why the run stopped, works out the DA
' ratio and polarization index from the sample table, and then either saves the results itself or
' hands saving to the user. The timer tick calls ReadResistance for each sample, and PiDaAveraging
' writes row 1 of _PITestResults (the averaged values) from row 0 (the raw values), both indexed
' by sample number. _testsCompleted counts those samples, and the messages treat each one as 5
' seconds. EndTest calls CalcDARatio before CalcPIIndex, and CalcPIIndex then reads _DADataStatus
' and _lowLimitError to settle the PI status. The read-only PIDA properties expose the stored
' results and their status fields.
Imports Mce.belmemex.mce.ResolutionFormatter
Imports belmemex.mce
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class StandardTest
    Inherits Global.belmemex.util.BelmemexForm

#Region "End Of Test Sub Routines"

    ''' <summary>
    ''' Warns that data from a failed test lead can't be saved, runs the de-energized check again
    ''' and then finishes through StandardTestCompleted.
    ''' </summary>
    Private Sub LeadFailure()
        MessageBox.Show(MultiLang.Translate("Test Lead Failed - Data Can't Be Saved"), MultiLang.Translate("Test Lead Failure"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        _MCERun.DeEnergizedCheck(1, Me.AssemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, True) 'see if the test leads are good to go for the next test run
        StandardTestCompleted()
    End Sub

#End Region

    ''' <summary>
    ''' Sets _inTest and hides the retest column; controls are disabled only after the form has
    ''' loaded, so this is harmless to call during setup.
    ''' </summary>
    Public Sub DissableRetestButtons()
        _inTest = True

        DataGrid.ActiveSheet.Columns(3).Visible = False       ' retest radio button
        If _isLoaded = True Then
            DisableX(Me)
        End If
    End Sub

    ''' <summary>
    ''' Reverses DissableRetestButtons, but calls EnableX whether or not the form has loaded.
    ''' </summary>
    Public Sub EnableRetestButtons()
        _inTest = False


        DataGrid.ActiveSheet.Columns(3).Visible = True        ' retest radio button

        EnableX(Me)

    End Sub

    Public Sub EnableMenuOptions()
        _printPreviewMenu.Visible = True
        _printMenu.Visible = True
        If _doPITest Then
        End If
    End Sub

    Public Sub DisableMenuOptions()
        _printPreviewMenu.Visible = False
        _printMenu.Visible = False
    End Sub

    ''' <summary>
    ''' Moving ActiveRowIndex is what makes ActiveRow point at the requested row, so the active row
    ''' changes as a side effect.
    ''' </summary>
    Private Sub HighLightRow(ByVal row As Integer)    'highlist row in grid
        With DataGrid.ActiveSheet
            .ActiveRowIndex = row
            .ActiveRow.BackColor = Color.LightSteelBlue
        End With
    End Sub

    Private Sub DeHighLightRow(ByVal row As Integer)
        With DataGrid.ActiveSheet
            .ActiveRowIndex = row
            Dim ActiveColor As Color = .ActiveRow.BackColor
            Dim SelectedColor As Color = Color.LightSteelBlue
            ' Only the hue is compared, so any back color that shares LightSteelBlue's hue is
            ' treated as selected and reset to white.
            If ActiveColor.GetHue = SelectedColor.GetHue Then         'if row is selected
                .ActiveRow.BackColor = Color.White
            End If
        End With
    End Sub

    ''' <summary>
    ''' Because each call moves ActiveRowIndex, the active row ends on the last row; with RowCount 0
    ''' the loop does not run.
    ''' </summary>
    Private Sub DeHighLightAllRows()
        With DataGrid.ActiveSheet
            For row As Integer = 0 To .RowCount - 1
                DeHighLightRow(row)
            Next
        End With

    End Sub

    ''' <summary>
    ''' These properties return stored fields unchanged; the tech class ID is fixed at 1 and the
    ''' test type ID at 2.
    ''' </summary>
    Public ReadOnly Property PIDAAssetSiteId() As String
        Get
            Return _assetSiteId
        End Get
    End Property


    Public ReadOnly Property PIDAAssetUUID() As String
        Get
            Return _assetUUID
        End Get
    End Property

    Public ReadOnly Property PIDAGMTDateTime() As String
        Get
            Return _PIGMTDateTime
        End Get
    End Property

    Public ReadOnly Property PIDADisplayDateTime() As String
        Get
            Return _PIDisplayDateTime
        End Get
    End Property

    Public ReadOnly Property PIDABelmemexAssetSectionID() As Integer
        Get
            Return _belmemexAssetSectionId
        End Get
    End Property

    Public ReadOnly Property PIDABelmemexTechClassName() As String
        Get
            Return _belmemexTechClassName
        End Get
    End Property

    Public ReadOnly Property PIDABelmemexTechClassID() As Integer
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property PIDATestTypeID() As Integer
        Get
            Return 2                      ' this is a test of polarization index
        End Get
    End Property

    Public ReadOnly Property PIDAUnitID() As String
        Get
            Return _unitID
        End Get
    End Property

    Public ReadOnly Property PIDAIsBaseline() As Boolean
        Get
            Return _PIIsBaseline
        End Get
    End Property

    Public ReadOnly Property PIDAAgentName() As String
        Get
            Return _agentName
        End Get
    End Property

    Public ReadOnly Property PIDA_PIDataStatus() As Integer
        Get
            Return _PIDataStatus                                             ' data status good read
        End Get
    End Property

    Public ReadOnly Property PIDA_DADataStatus() As Integer
        Get
            Return _DADataStatus                                             ' data status good read
        End Get
    End Property

    Public ReadOnly Property PIDATestVoltage() As Integer
        Get
            Return _selectedVoltage
        End Get
    End Property

    Public ReadOnly Property PIDA_DALCStatus() As Integer
        Get
            Return _DALCStatus
        End Get
    End Property


    Public ReadOnly Property PIDA_PILCStatus() As Integer
        Get
            Return _PILCStatus
        End Get
    End Property

    Public ReadOnly Property PIDAFinalPolarIndex() As String
        Get
            Return _finalPolarIndex
        End Get
    End Property


    Public ReadOnly Property PIDAFinalDARatio() As String
        Get
            Return _finalDARatio
        End Get
    End Property

    Public ReadOnly Property PIDABaselineExists() As Boolean
        Get
            Return _PIBaseLineExists
        End Get
    End Property

    Public ReadOnly Property PIDABaslineGMTDateTime() As String
        Get
            Return _PIBaselineDateTime
        End Get
    End Property

    ''' <summary>
    ''' Each tick takes one resistance sample, so the timer interval sets the sampling rate.
    ''' </summary>
    Private Sub tmrTestTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTestTime.Tick
        ReadResistance()
    End Sub

    ''' <summary>
    ''' Restores an idle state after the supply voltage could not be set, so that a new run can
    ''' start.
    ''' </summary>
    Private Sub TestStartError()        ' unable to set voltage on MCE
        MsgBox(MultiLang.Translate("Please Check MCE Connection"), MsgBoxStyle.Exclamation, MultiLang.Translate("Unable To Set Supply Voltage"))
        _MCERun.DeEnergizedCheck(1, Me.AssemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, True) 'see if the test leads are good to go for the next test run
        Cursor = Cursors.Default
        DisplayStopTestButton(False)
        EnableRetestButtons()

        _logTestCompleted = False
    End Sub

    ''' <summary>
    ''' Marks the current row as tripped: the tripped exception text and its color come from the
    ''' lookup, which fills rgbstring by reference. The corrected-resistance fields are set to fixed
    ''' values, the result text goes into column 1 and an alert is raised.
    ''' </summary>
    Private Sub SetMeasuredResistancesToTripped(cellRow As Integer)
        'these values need to have specific number of numbers in the float - exceptions for high values work oddly with this length.
        Dim colorValue As Integer
        Dim rgbstring As String = ""
        Dim ptlString As String = _AAObj.lookupException(DataStatus.Tripped, rgbstring)
        colorValue = General.convertRGBStringToInteger(rgbstring)
        _corrRes = 2.0
        StandardCorrResDataStatus = 1
        StandardBelmemexMlocOverIdCorrRes = 2
        _resDataStatus = 0

        DataGrid.ActiveSheet.Cells(cellRow, 1).Text = _resToGroundMegResults

        AddAlertAlarm(_resToGroundMegResults, _belmemexMlocOverID_Res, ptlString, colorValue, _resDataStatus, _belmemexMlocTypeID_Res, 1)
    End Sub

    ''' <summary>
    ''' Any lookup failure is reported and turned into a translated "Error" string, so callers
    ''' always get text back.
    ''' </summary>
    Private Function LookupExceptionString(dataStatus As Integer) As String
        Try
            Dim rgbString As String = ""
            Return _AAObj.lookupException(dataStatus, rgbString)
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return MultiLang.Translate("Error")
        End Try
    End Function

    Private Sub CalcDARatio()
        Dim lastTestRun As Integer = 1

        ' The ratio uses the averaged row 1: sample 11 divided by sample 5. For example 2400 /
        ' 1200 gives "2.000" with the ###0.000 format.
        If _DADataStatus = DataStatus.CompletedTest Then
            _finalDARatio = (_PITestResults(lastTestRun, 11) / _PITestResults(lastTestRun, 5)).ToString("###0.000")
            _MCERun.LogDA(_finalDARatio, -1, -1, _finalDARatio, Me.AssemblyLocation, UI.ActiveSelection.isPractice)
        Else
            ' When the DA status is not CompletedTest, the status code itself is stored as the DA
            ' text and passed on to the alert.
            _finalDARatio = _DADataStatus
        End If
        AddDAAlertAlarm(_finalDARatio)
    End Sub

    Private Sub CalcPIIndex()
        Dim lastTestRun As Integer = 1
        If _PIDataStatus = DataStatus.CompletedTest Then
            ' PI is averaged sample 119 divided by averaged sample 11. For example 6000 / 2400 =
            ' 2.5, which is then formatted and logged.
            Dim tempValue As Single = _PITestResults(lastTestRun, 119) / _PITestResults(lastTestRun, 11)
            _finalPolarIndex = ResolutionFormatter.FormatValueForResolution(tempValue, 56, 3, -1, 3)
            _MCERun.LogPI(_finalPolarIndex, -1, -1, _finalPolarIndex, Me.AssemblyLocation, UI.ActiveSelection.isPractice)
        Else
            _finalPolarIndex = _PIDataStatus

        End If
        ' An overranged DA marks PI as overranged when the run stopped before _PImaxTests. At or
        ' past that count, it does so only together with a low-limit error. This only changes the
        ' status; the _finalPolarIndex already set above stays as it is.
        If _testsCompleted < _PImaxTests And _DADataStatus = DataStatus.Overranged Then
            _PIDataStatus = DataStatus.Overranged
        End If

        If _testsCompleted >= _PImaxTests And _DADataStatus = DataStatus.Overranged Then
            If _lowLimitError Then
                _PIDataStatus = DataStatus.Overranged
            End If
        End If


        AddPIAlertAlarm(_finalPolarIndex)
    End Sub

    ''' <summary>
    ''' Writes row 1 for the current sample. Averaging starts once a raw reading reaches 20000 and
    ''' then keeps a growing window of at most 15 newest samples. Any error jumps to endSub, which
    ''' leaves row 1 for this sample unwritten.
    ''' </summary>
    Private Sub PiDaAveraging()    ' averaging the results to get more accurate readings


        On Error GoTo endSub
        Dim limit As Double
        Dim x As Integer
        Dim startPoint As Integer
        Dim avgResult As Double
        Dim avgResultByTime As Double
        Dim AvgCount As Double
        Dim counter As Integer
        Dim temp As Double
        limit = 15 'this is based on 75 seconds of sample averaging divided by 5seconds per sample
        temp = 20000
        Dim CustomLimit As Double = 100

        avgResult = 0
        avgResultByTime = _PITestResults(0, _testsCompleted)

        ' The raw reading is held as text; unless averaging replaces it, this value is copied
        ' unchanged into row 1.
        Dim d As String = CStr(_PITestResults(0, _testsCompleted))
        If d >= temp Then
            _PIAvgStarted = True
        End If
        If _PIAvgStarted = True Then
            ' A reading of 100 or less while averaging resets the window. The count then climbs
            ' back to 1, so that sample passes through alone, and averaging stays off until a
            ' reading reaches 20000 again.
            If (avgResultByTime <= 100) Then            'save idca readings until idca get to 100
                _PIAvgCount = 0
                _PIAvgStarted = False
            End If
            If _PIAvgCount < limit Then
                _PIAvgCount = _PIAvgCount + 1
            End If


            AvgCount = 0

            ' With no samples completed yet there is no history to average, and the raw value is
            ' written.
            If _testsCompleted <> 0 Then
                startPoint = (_testsCompleted - (_PIAvgCount - 1))
                counter = _testsCompleted
                x = 0

                ' Walks backward from the newest sample. The five newest (x 0 to 4) weigh 1, then
                ' the weights fall 0.9, 0.8 down to 0.1 and finally 0.05. A full window of 15 sums
                ' to 9.55 weights. For 3 samples of 30000, 28000 and 26000 the weighted average is
                ' 28000.
                For i As Integer = 1 To _PIAvgCount

                    Select Case x
                        Case 5
                            avgResultByTime = 0.9 * _PITestResults(0, counter)
                            AvgCount += 0.9
                        Case 6
                            avgResultByTime = 0.8 * _PITestResults(0, counter)
                            AvgCount += 0.8
                        Case 7
                            avgResultByTime = 0.7 * _PITestResults(0, counter)
                            AvgCount += 0.7
                        Case 8
                            avgResultByTime = 0.6 * _PITestResults(0, counter)
                            AvgCount += 0.6
                        Case 9
                            avgResultByTime = 0.5 * _PITestResults(0, counter)
                            AvgCount += 0.5
                        Case 10
                            avgResultByTime = 0.4 * _PITestResults(0, counter)
                            AvgCount += 0.4
                        Case 11
                            avgResultByTime = 0.3 * _PITestResults(0, counter)
                            AvgCount += 0.3
                        Case 12
                            avgResultByTime = 0.2 * _PITestResults(0, counter)
                            AvgCount += 0.2
                        Case 13
                            avgResultByTime = 0.1 * _PITestResults(0, counter)
                            AvgCount += 0.1
                        Case 14
                            avgResultByTime = 0.05 * _PITestResults(0, counter)
                            AvgCount += 0.05
                        Case Else
                            avgResultByTime = 1.0 * _PITestResults(0, counter)
                            AvgCount += 1
                    End Select

                    avgResult += avgResultByTime
                    counter = counter - 1
                    x = x + 1
                Next

                ' Dividing by the sum of the weights rather than the sample count keeps a constant
                ' reading unchanged.
                avgResult /= AvgCount
                avgResultByTime = avgResult
                d = avgResultByTime
            End If

        End If
        _PITestResults(1, _testsCompleted) = d

        Exit Sub
endSub:
        Dim errn As Integer = Err.Number
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Reports the end of the run and computes the results. Auto mode saves at once and hands over
    ''' to fault-zone analysis; otherwise the save and retest controls are re-enabled for the user.
    ''' </summary>
    Private Sub EndTest()

        'change properties to shut down MCE & timers, to enable Save button & menus, to enable print & help menus to print results
        ProgressBar1.Visible = False
        lblIndvTests.Visible = False

        'plre test
        If _testsCompleted - 1 < _testForHVReading Then
            ' When the run ended before the sample at _testForHVReading, the corrected resistance
            ' comes from GetUntestedResCorrected instead.
            Call GetUntestedResCorrected(_resCorrLoc)
        End If

        _limitChecker.ClearBuffer()

        AddToTestText(MultiLang.Translate("HV supply turned off - Monitoring voltage decay"))

        ' The leads are checked again so that the next run starts from a de-energized state.
        Dim ilcStatus As Integer = _MCERun.DeEnergizedCheck(1, Me.AssemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, True)

        Dim lowLimitMessage As String = ""
        Dim MessageText As String = ""
        Dim image As MessageBoxIcon

        'any tests that complete for full TC limit show as complete.
        If _userStopTest = True Then
            lblTestProgress.Text = MultiLang.TranslateFormat("User Stop at {0} seconds", _testsCompleted * 5)
            MessageText = MultiLang.Translate("User Stopped")
            lowLimitMessage = MultiLang.TranslateFormat("User stopped test at {0} seconds", _testsCompleted * 5)
            image = MessageBoxIcon.Information
        ElseIf _lowLimitError = True Then
            lblTestProgress.Text = MultiLang.TranslateFormat("Low Limit Error at {0} seconds", _testsCompleted * 5)
        ElseIf _testsCompleted >= _PImaxTests Then
            lblTestProgress.Text = MultiLang.Translate("Test Completed")
            MessageText = MultiLang.Translate("Test Completed")
            lowLimitMessage = MultiLang.Translate("Test Completed")
            image = MessageBoxIcon.Information
            ProgressBar2.Increment(1)
        Else
            If _PIMCENotRespond Then
                MessageText = MultiLang.Translate("Test Stopped")
                lowLimitMessage = MultiLang.Translate("MCE Stopped Responding.")
                lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", _testsCompleted * 5)
                image = MessageBoxIcon.Error
            Else
                MessageText = MultiLang.Translate("Test Stopped")
                lowLimitMessage = MultiLang.TranslateFormat("Test stopped early at {0} seconds", _testsCompleted * 5)
                image = MessageBoxIcon.Stop
            End If
        End If

        ProgressBar2.Visible = False
        lblTotalTest.Visible = False

        If _lowLimitError Then
            LowLimitErrorMessage.Display(_selectedVoltage, _testsCompleted * 5)
        Else
            MessageBox.Show(lowLimitMessage, MessageText, MessageBoxButtons.OK, image)
        End If

        ' DA is recalculated here only after a user cancel or with fewer than 12 samples;
        ' otherwise _finalDARatio keeps the value it already holds.
        If _DADataStatus = DataStatus.UserCancelledTest Or _testsCompleted < 12 Then
            Call CalcDARatio()
        End If

        CalcPIIndex()

        If _testsCompleted >= _PImaxTests And _doAutoTest = True Then
            LabelStatus.Text = MultiLang.Translate("Test Completed")
            LabelStatus.ForeColor = Color.Black
            lblTestProgress.Text = MultiLang.Translate("Saving Data")
        End If
        ' Lets the status labels repaint before the blocking save work below.
        Application.DoEvents()

        DisplayStopTestButton(False)
        _inTest = False
        _PIAllowSave = True
        If _doAutoTest = False Then
            EnableRetestButtons()
            DisplaySaveButton(True)
            btnSave.Enabled = True
            DisplayExitButton(False)

        Else
            ' Auto mode saves the standard test and, if PI was run, the PI/DA table. Success
            ' requires the standard save, plus the PI save whenever PI was run.
            DisableX(Me)

            Dim MCEData As ClsSaveMCEData = New ClsSaveMCEData(Me.References)
            Me.Cursor = Cursors.WaitCursor
            MCEData.setParentForm = Me

            DisplayExitButton(False)

            lblTestProgress.Text = MultiLang.Translate("Saving Data")
            Application.DoEvents()

            Dim StandardSaveCheck As Boolean = MCEData.SaveStandardTest()
            Dim stringresults As String
            Dim PISaveCheck As Boolean

            If _doPITest Then
                PISaveCheck = MCEData.SavePIDATest(_PITestResults, _testsCompleted, stringresults)
            End If
            Me.Cursor = Cursors.Default
            If StandardSaveCheck = True And (PISaveCheck Or Not _doPITest) Then
                _isSaved = True
                _PIDAIsSaved = True
                _inShowDiagComp = True

                Dim diagnosticComponent As Object = UI.getComponentRef("Diagnostic")
                Dim faultZoneArgs() As String = {CStr(True)}
                Dim argComment As String = MultiLang.Translate("Calculating Faultzone Analysis")
                lblTestProgress.Text = argComment
                Application.DoEvents()
                _inShowDiagComp = False
                ' The form closes before fault-zone analysis runs, and Exit Sub then skips the
                ' re-enable steps at the end of the method.
                Me.Close()
                diagnosticComponent.methodInterface("FaultZonesByActiveSelection", faultZoneArgs)

                UI.TestEnded()
                MCEData.createTestMessage(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                Exit Sub
            Else
                ' This branch means PI saved but the standard save failed; the matching saved flag
                ' is set so only the failed part is still outstanding.
                If PISaveCheck And _doPITest Then
                    lblTestProgress.Text = MultiLang.Translate("Standard Save Failed")
                    MessageBox.Show(MultiLang.Translate("Standard Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    _PIDAIsSaved = True
                Else
                    ' This branch means the standard test saved and the PI save failed; the last
                    ' case covers a failed standard save when no PI save succeeded.
                    If StandardSaveCheck Then
                        lblTestProgress.Text = MultiLang.Translate("PI Save Failed")
                        MessageBox.Show(MultiLang.Translate("PI Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        _isSaved = True
                    Else
                        lblTestProgress.Text = MultiLang.Translate("Test Save Failed")
                        MessageBox.Show(MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                    End If
                End If
            End If
        End If
        EnableX(Me)
        EnableMenus()
        _saveMenu.Enabled = True
        UI.TestEnded()

        ' Selects the first row across four columns so the grid shows a defined selection after
        ' the run.
        DataGrid.ActiveSheet.Models.Selection.SetSelection(0, 0, 1, 4)

        AddAfterTestSimplifiedControls()

    End Sub

#Region "Save Test Click"
    ''' <summary>
    ''' Retest controls are hidden during the save, and the save button and menu are disabled only
    ''' when SaveTest reports success.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        DissableRetestButtons()

        Dim ret As Boolean = SaveTest()
        If ret = True Then
            btnSave.Enabled = False
            _saveMenu.Enabled = False
        End If

        ' Runs whether or not the save succeeded; the health-level selection is shown only in
        ' simplified mode.
        ShowHealthLevelSelection()
    End Sub

    Private Sub ShowHealthLevelSelection()
        If UI.RunningInSimplified Then
            UI.getComponentRef("AssetManager").methodinterface("showhealthlevel", Nothing)
        End If
    End Sub

#End Region

    Private Sub BtnExit_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the test setup for the active site. AcceptChanges clears pending edits before a copy
    ''' is stored on the active selection. On an error the user is told and the cursor is still
    ''' reset afterwards.
    ''' </summary>
    Private Sub SaveTestSetup()
        Cursor.Current = Cursors.WaitCursor
        Try

            PdO.editAssetTestSetupDataset(_testSetupDataSet, UI.activeSelection.site.site_code)

            _testSetupDataSet.AcceptChanges()
            UI.activeSelection.test.test_setup = _testSetupDataSet.Copy()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There was an error in saving test setup."), MultiLang.Translate("Test Setup"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

End Class
End Namespace
