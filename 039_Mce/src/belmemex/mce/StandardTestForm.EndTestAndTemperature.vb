' Ends a motor test run and drives the form's controls after the test: temperature entry, moving
' through rows of the results grid, retest, save and exit. EndTest hides the progress display,
' turns the HV off through _MCERun, picks a status message from the stop flags, and recalculates
' the DA and PI values. Without auto-test it hands saving to the user through btnSave_Click. With
' auto-test it saves the data itself and then opens fault zone analysis. Members share
' _TestsCompleted, _inTest, _IsSaved, _PIDAIsSaved and _ambTemp, and each message reports elapsed
' seconds as _TestsCompleted times 5.
Option Explicit On
Imports System.Runtime.InteropServices
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Microsoft.Win32
Imports belmemex.util
Imports ZenroLin
Imports ZenroLin.Simplified

Namespace belmemex.mce
Partial Public Class StandardTestForm
    Inherits System.Windows.Forms.Form
    Implements IFormStackable

#Region "Fields"

#End Region

    'Exit test process.
    Private Sub EndTest()
        Dim errValue As String = ""
        Dim errMessage As String = ""
        Dim ret As Integer = 0

        Dim msgIcon As MessageBoxIcon


        ProgressBar1.Visible = False
        lblIndvTests.Visible = False

        'Add pad to db
        If (_TestsCompleted - 1 < _TestForHVReading) Then
            ' Runs only while the completed count less one is still below _TestForHVReading; for
            ' example 3 completed with _TestForHVReading at 3 gives 2 < 3, so the untested
            ' corrected resistance is recorded.
            GetUntestedResCorrected(_resCorrLoc)
        End If

        _limitChecker.ClearBuffer()

        AddToTestText(MultiLang.Translate("HV supply turned off - Monitoring voltage decay"))

        '. Turn HV to 0
        ret = _MCERun.DeEnergizedCheck(1, AssemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, False)

        ' Order sets priority: a user stop wins over a low-limit error, which wins over
        ' completion. The low-limit branch leaves errValue, errMessage and msgIcon unset because
        ' it shows LowLimitErrorMessage below instead of the message box.
        If (_userStopTest) Then
            ' Elapsed seconds are the count times 5, so 12 completed tests are reported as 60
            ' seconds.
            lblTestProgress.Text = MultiLang.TranslateFormat("User Stop at {0} seconds", _TestsCompleted * 5)
            errValue = MultiLang.Translate("User Stopped")
            errMessage = MultiLang.TranslateFormat("User stopped test at {0} seconds", _TestsCompleted * 5)
            msgIcon = MessageBoxIcon.Information
        ElseIf _lowLimitError Then
            lblTestProgress.Text = MultiLang.TranslateFormat("Low Limit Error at {0} seconds", _TestsCompleted * 5)
        Else
            ' Reaching _MaxTests counts as completion; any lower count is an early stop, marked as
            ' an error and split on whether the MCE stopped responding.
            If _TestsCompleted >= _MaxTests Then
                lblTestProgress.Text = MultiLang.Translate("Test Completed")
                errValue = MultiLang.Translate("Test Completed")
                errMessage = MultiLang.Translate("Test Completed")
                msgIcon = MessageBoxIcon.Information
                ProgressBar2.Increment(1)
            Else
                If _PIMCENotRespond Then
                    errValue = MultiLang.Translate("Test Stopped")
                    errMessage = MultiLang.Translate("MCE Stopped Responding.")
                    lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", _TestsCompleted * 5)
                    msgIcon = MessageBoxIcon.Error
                Else
                    errValue = MultiLang.Translate("Test Stopped")
                    errMessage = MultiLang.TranslateFormat("Test stopped early at {0} seconds", _TestsCompleted * 5)
                    msgIcon = MessageBoxIcon.Error
                End If
            End If
        End If

        ProgressBar2.Visible = False
        lblTotalTest.Visible = False

        If _lowLimitError Then
            LowLimitErrorMessage.Display(_selectedVoltage, _TestsCompleted * 5)
        Else
            MessageBox.Show(errMessage, errValue, MessageBoxButtons.OK, msgIcon)
        End If

        ' DA ratio is recalculated when the user cancelled the DA part or fewer than 12 tests ran
        ' (under 60 seconds by the same count). VB's Or evaluates both sides. The PI index is
        ' recalculated in every case.
        If _DADataStatus = DataStatus.UserCancelledTest Or _TestsCompleted < 12 Then
            CalcDARatio()
        End If
        CalcPIIndex()

        If _TestsCompleted >= _MaxTests And _doAutoTest Then
            LabelStatus.Text = MultiLang.Translate("Test Completed")
            LabelStatus.ForeColor = Color.Black
            lblTestProgress.Text = MultiLang.Translate("Saving Data")
        End If

        ' Lets the label changes repaint before the save work blocks the UI thread.
        Application.DoEvents()

        DisplayStopTestButton(False)
        _inTest = False

        _piAllowSave = True

        ' In manual mode the user can retest or save, and Exit stays hidden. In auto-test mode the
        ' close box is disabled while the data is saved.
        If Not _doAutoTest Then
            'Enable Retest
            EnableRetestButtons()
            Me.DisplaySaveButton(True)
            Me.btnSave.Enabled = True
            Me.DisplayExitButton(False)
        Else
            ClsUtil.DisableX(Me)

            'Save Test
            Dim standardSaveDone As Boolean
            Dim piSaveDone As Boolean
            Dim TestSave As New ClsSaveMCEData(references)
            Me.Cursor = Cursors.WaitCursor

            TestSave.setParentForm = Me

            DisplayExitButton(False)

            lblTestProgress.Text = MultiLang.Translate("Saving Data")
            Application.DoEvents()

            ' The standard save always runs first. piSaveDone stays False when no PI test was
            ' done, which is why the success check also accepts Not _doPITest.
            standardSaveDone = TestSave.SaveStandardTest()
            If _doPITest Then piSaveDone = TestSave.SavePIDATest(_TestResults, _TestsCompleted)
            Me.Cursor = Cursors.Default

            ' Only full success reaches fault zone analysis. Exit Sub then skips the shared
            ' re-enable and grid-selection steps at the end, so each branch re-enables the form
            ' itself or closes it.
            If standardSaveDone And (piSaveDone Or Not _doPITest) Then
                _IsSaved = True
                _PIDAIsSaved = True

                _InShowDiagComp = True
                lblTestProgress.Text = MultiLang.Translate("Calculating Faultzone Analysis")
                Application.DoEvents()
                Dim fzComp As Object

                _InShowDiagComp = False
                fzComp = UI.getComponentRef("Diagnostic")

                If isAnalystView Then
                    If Not UI.SimpleContainer Is Nothing Then UI.SimpleContainer.DisplayFaultZone()
                    ClsUtil.EnableX(Me)
                    DisplayExitButton(True)
                Else
                    ' The Boolean True is converted to a String element and passed as the argument
                    ' to the Diagnostic component's method.
                    Dim a() As String = {True}
                    fzComp.methodInterface("FaultZonesByActiveSelection", a)
                    Me.Close()
                End If
                UI.TestEnded()
                Exit Sub
            Else
                ' On a partial failure only the part that saved is flagged as saved, so the other
                ' part still counts as unsaved.
                If piSaveDone And _doPITest Then
                    lblTestProgress.Text = MultiLang.Translate("Standard Save Failed")
                    System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Standard Save Failed"), MultiLang.Translate("Save Test Data"), System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
                    _PIDAIsSaved = True
                Else
                    If standardSaveDone Then
                        lblTestProgress.Text = MultiLang.Translate("PI Save Failed")
                        System.Windows.Forms.MessageBox.Show(MultiLang.Translate("PI Save Failed"), MultiLang.Translate("Save Test Data"), System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
                        _IsSaved = True
                    Else
                        lblTestProgress.Text = MultiLang.Translate("Test Save Failed")
                        System.Windows.Forms.MessageBox.Show(MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If
        End If

        ' Reached in manual mode and after a failed auto save. It restores the close box, notifies
        ' UI, and selects the first grid row (row 0, columns 0 to 3).
        ClsUtil.EnableX(Me)

        UI.TestEnded()

        DataGrid.ActiveSheet.Models.Selection.SetSelection(0, 0, 1, 4)
        Call Me.AddAfterTestSimplifiedControls()

    End Sub

    ''' <summary>
    ''' Retest is disabled before saving whatever the outcome. Save is disabled only on success, so
    ''' a failed save can be tried again. The health level prompt follows in both cases.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        DissableRetestButtons()

        Dim wasSaved As Boolean
        wasSaved = SaveTest()

        If wasSaved Then
            btnSave.Enabled = False
        End If


        Me.ShowHealthLevelSelection()
    End Sub

    ''' <summary>
    ''' Has an effect only in the simplified UI, where the AssetManager component shows the health
    ''' level choice.
    ''' </summary>
    Private Sub ShowHealthLevelSelection()
        'Show health level dropdown
        If UI.RunningInSimplified Then
            UI.getComponentRef("AssetManager").methodinterface("showhealthlevel", Nothing)
        End If
    End Sub


    Private Sub BtnExit_Click_1(sender As Object, e As EventArgs) Handles BtnExit.Click
        Me.Close()
    End Sub

    'Save the test setup to database.
    Private Sub SaveTestSetup()
        ' Cursor.Current is reset after both the success and the error paths.
        Cursor.Current = Cursors.WaitCursor
        Try
            pdo.editAssetTestSetupDataset(TestSetupDS, UI.activeSelection.site.site_code)
            ' AcceptChanges runs only after the database edit succeeds. If the edit throws, the
            ' pending row changes stay in TestSetupDS.
            TestSetupDS.AcceptChanges()

            ' DataSet.Copy makes a separate copy, so later edits on the form's TestSetupDS do not
            ' alter the active test's setup.
            UI.activeSelection.test.test_setup = TestSetupDS.Copy() 'collection of parameters 

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(MultiLang.Translate("There was an error in saving test setup."), MultiLang.Translate("Test Setup"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call Debug.DisplayError(ex, "")
        End Try


        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Validates typed temperature text against TestSetupDS. A non-Nothing tempErr means rejected:
    ''' _ambTemp keeps its old value. The text box is overwritten with the checker's result either
    ''' way.
    ''' </summary>
    Private Sub VerifyTemperature(ByVal textToVerify As String)

        Dim tempErr As String = Nothing
        Dim result As Single = UserInputGeneral.CheckTemperatureFromUserInput(textToVerify, tempErr, TestSetupDS)

        If tempErr IsNot Nothing Then
            MessageBox.Show(tempErr, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            _ambTemp = result
            LabelStatus.Text = MultiLang.Translate("Temperature Changed to:") & _ambTemp & "°"
        End If

        tboxTemp.Text = result.ToString

    End Sub
    ''' <summary>
    ''' Returns _ambTemp as text in Celsius, or converted to Fahrenheit when the SpecialTempDisplay
    ''' preference truncates to 1. Any exception while reading or converting leaves the Celsius
    ''' string.
    ''' </summary>
    Private Function getPreferredTemperatureValue() As String
        Dim result As String = _ambTemp.ToString
        Try
            Dim SpecialTempDisplay As Integer = Int(UI.SystemPreferences.SystemPrefs(0).SpecialTempDisplay)
            If SpecialTempDisplay = 1 Then
                'use fahrenheit
                result = General.ConvertCelsiusToFahrenheit(Convert.ToDouble(result)).ToString()
            End If
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''Function to disable the temperature and voltage parameter fields
    Private Sub DisableCustomParameterFields()
        gbTemp.Enabled = False
        gbVoltage.Enabled = False

    End Sub
    Private Sub EnableCustomParameterFields()
        gbTemp.Enabled = True
        ' Removed first, so a repeated call leaves one handler each.
        RemoveHandler tboxTemp.LostFocus, AddressOf tboxTemp_LostFocus
        RemoveHandler tboxTemp.KeyUp, AddressOf tboxTemp_KeyUp
        AddHandler tboxTemp.LostFocus, AddressOf tboxTemp_LostFocus
        AddHandler tboxTemp.KeyUp, AddressOf tboxTemp_KeyUp

        gbVoltage.Enabled = True

    End Sub

    Private Sub tboxTemp_LostFocus(sender As Object, e As EventArgs)
        VerifyTemperature(tboxTemp.Text)
    End Sub

    ''' <summary>
    ''' Pressing Enter moves focus to the next control, which raises LostFocus and so runs
    ''' VerifyTemperature.
    ''' </summary>
    Private Sub tboxTemp_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Me.SelectNextControl(tboxTemp, True, True, False, True)
        End If
    End Sub
    ''' <summary>
    ''' Moves the selection up one row from the anchor and keeps it on the full four-column row. The
    ''' idx &gt; 0 guard stops at the first row.
    ''' </summary>
    Private Sub btnUp_Click(sender As Object, e As EventArgs)
        Try
            Dim idx As Integer = Me.DataGrid.ActiveSheet.Models.Selection.AnchorRow
            If idx > 0 Then
                idx -= 1
                Me.DataGrid.ActiveSheet.Models.Selection.SetSelection(idx, 0, 1, 4)
            End If

        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' sze is the last row index, so with 5 rows the selection stops at row 4.
    ''' </summary>
    Private Sub btnDown_Click(sender As Object, e As EventArgs)
        Try
            Dim idx As Integer = Me.DataGrid.ActiveSheet.Models.Selection.AnchorRow
            Dim sze As Integer = Me.DataGrid.ActiveSheet.Rows.Count - 1
            If idx < sze Then
                idx += 1
                Me.DataGrid.ActiveSheet.Models.Selection.SetSelection(idx, 0, 1, 4)
            End If
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Retests the row holding the selection anchor, the row that the up and down buttons move.
    ''' </summary>
    Private Sub btnRetest_Click(sender As Object, e As EventArgs)

        Retest(DataGrid.ActiveSheet.Models.Selection.AnchorRow)

    End Sub

    Public Sub CloseFormStackable() Implements IFormStackable.CloseFormStackable
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shadows lets IFormStackable.Show map to the base Form.Show.
    ''' </summary>
    Public Shadows Sub Show() Implements IFormStackable.Show
        MyBase.Show()
    End Sub

    Private Enum MotorSectionType
        InductionStator
        SyncStator
        SyndField
        DCArmature
        DCField
        WoundRotor
        WoundResisterBank
        WoundStator
        DCSeries
        DCInterpoles
    End Enum

    Public Delegate Sub TestStatusChangedEventHandler(ByVal o As Object)

End Class
End Namespace
