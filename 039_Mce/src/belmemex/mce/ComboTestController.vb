' Runs a two-part DC combo test by running two MceTest objects one after the other on one form,
' flipping an external switch between armature and field around each run. The constructor builds
' the form, hooks up both tests' status events, adds a nameplate panel and then loads the switch
' library by reflection unless it is bypassed in development mode. RunTest runs the first test on
' armature and runs the second on field only when the first passed and was not stopped. RunTest
' then sets the flags that SaveTestData, RunReTest and the two read-only properties depend on.
Imports Mce.belmemex.mce
Imports Mce.belmemex.mce.statistics
Imports belmemex.util.MultiLang

Namespace belmemex.mce
Public Class ComboTestController
    Inherits Global.belmemex.util.BelmemexController

#Region " Class Members "
    Dim _form As FormComboTest
    Dim _testOne As MceTest
    Dim _testTwo As MceTest
    Dim _testResult1 As TestResult = New TestResult()
    Dim _testResult2 As TestResult = New TestResult()
    ''' <summary>
    ''' Set by RunTest when either test passed. RunReTest reads it to choose the form state, and
    ''' AllowedToSaveTestData exposes it.
    ''' </summary>
    Dim _allowTestSave As Boolean = False
    ''' <summary>
    ''' Only a successful SaveTestData sets this to True. RunTest and RunReTest clear it, so any new
    ''' result has to be saved again.
    ''' </summary>
    Dim _isSaved As Boolean = False
    ''' <summary>
    ''' Late-bound object whose ArmatureOn and ArmatureOff calls are resolved at run time. It stays
    ''' Nothing when the hardware is skipped or loading fails. If loading fails, calls on it raise
    ''' exceptions, which FlipToArmature logs and FlipToField rethrows.
    ''' </summary>
    Dim _comboHardwareInterface As Object
    ''' <summary>
    ''' Holds the same names that the Select Case in RunReTest matches on.
    ''' </summary>
    Dim TestTypes() As String
    ''' <summary>
    ''' When True, FlipToArmature and FlipToField return at once without touching the hardware.
    ''' </summary>
    Dim _skipComboHardware As Boolean = False
#End Region

#Region " Construction "
    Public Sub New(ByRef refObjects As ReferenceObjects, ByRef testOne As MceTest, ByRef testTwo As MceTest, ByVal testsetup As DataSet)
        MyBase.New(refObjects)
        _testOne = testOne
        _testTwo = testTwo

        _form = New FormComboTest(References, Me, testsetup)
        _form.RegisterTestStatusEvents(testOne.TestEvents)
        _form.RegisterTestStatusEvents(testTwo.TestEvents)

        'Initialize the combo box test names
        ReDim TestTypes(4)
        TestTypes(0) = "LeadCheck"
        TestTypes(1) = "ResToGnd"
        TestTypes(2) = "ResPhToPh"
        TestTypes(3) = "IndPhToPh"
        TestTypes(4) = "CapToGnd"

        ' The nameplate uses only the first test's site id and asset id.
        Dim ds As DataSet = PdO.getBelmeMexAssetSummaryList(_testOne.MceData.AssetSiteId, _testOne.MceData.AssetUUID)
        Dim pnl As Panel = Global.belmemex.util.Spreads.CreateNamePlatePanel(UI, ds, True, False, True, , True)
        _form.PanelNameplate.Controls.Add(pnl)

        'Initialize necessary hardware: combo & temp (in form display)
        InitializeComboHardware()
    End Sub


    ''' <summary>
    ''' Any load failure is caught here, so construction always finishes. The user sees an error box
    ''' and _comboHardwareInterface stays Nothing.
    ''' </summary>
    Private Sub InitializeComboHardware()
        Try

            'First display a MessageBox asking the user if they would like to skip the combo box hardware switch
            If UI.Developmentmode Then
                If MessageBox.Show("You are in DEVELOPMENT mode. Would you like to bypass the combo box hardware? (doing so assumes that you do NOT have a combo box hardware switch", "Action Required", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    _skipComboHardware = True
                End If
            End If
            If _skipComboHardware = False Then
                'Load the assembly
                Dim location As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetAssembly(Me.GetType).Location)
                Dim asm As System.Reflection.Assembly
                ' ComboBox.dll is looked up in the same folder as the assembly containing this
                ' class.
                asm = System.Reflection.Assembly.LoadFrom(IO.Path.Combine(location, "ComboBox.dll"))
                _comboHardwareInterface = Activator.CreateInstance(asm.GetType("CalreLin.ComboBox")) 'creates the combo hardware switching object
            End If
        Catch ex As Exception
            MessageBox.Show(Translate("You are missing a necessary library that is required to run a DC Combo Test. Contact BelmeMex Tech Support for further assistance."), Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex, "Error occurred while attempting to initialize the combo box hardware!")
        End Try
    End Sub
#End Region

#Region " Display Switch Calls & Helpers "
    Public Sub DisplayViewHasClosed()
        'Try to flip the switch back to armature when it is okay
        FlipToArmature()
    End Sub

    ''' <summary>
    ''' Failures are only logged and never thrown, so this method can run safely inside Finally
    ''' blocks.
    ''' </summary>
    Private Sub FlipToArmature()
        If _skipComboHardware = True Then Exit Sub
        Try
            If _comboHardwareInterface.ArmatureOn() Then
                Debug.WriteLine("Switched to armature")
            Else
                Debug.WriteLine("Switching to ARMATURE Failed")
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Failed to switch the combobox into the correct position")
        End Try
    End Sub
    ''' <summary>
    ''' A False return from the hardware is turned into an exception and rethrown. This makes the
    ''' caller's Try skip the test that needs the field position.
    ''' </summary>
    Private Sub FlipToField()
        If _skipComboHardware = True Then Exit Sub
        Try
            If _comboHardwareInterface.ArmatureOff() Then
                Debug.WriteLine("Switched to ARMATURE Off position (Field)")
            Else
                Debug.WriteLine("Switching to ARMATURE OFF (Field) Failed")
                Throw New InvalidOperationException("Switching to ARMATURE OFF (Field) Failed")
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Failed to switch the combobox into the correct position ")
            Throw
        End Try
    End Sub



#End Region

#Region " Getters/ Setters "
    ''' <summary>
    ''' Only sets the stop flags, which the running tests read. ShouldContinueWithSecondTest and
    ''' RunTest also check them before starting the second test.
    ''' </summary>
    Public Sub StopTest()
        _form.DisplayState(Translate("Stopping Test"))
        _testOne.MceData.UserStopTest = True
        _testTwo.MceData.UserStopTest = True
        _form.DisplayTestStatusMessage(Translate("Stopping test..."))

    End Sub

#End Region

#Region " Methods "
    ''' <summary>
    ''' The first test's PI chart is placed in the top slot and anchored on all sides so it resizes
    ''' with the form.
    ''' </summary>
    Private Sub AddTopChart()
        _testOne.MceData.PiTestChart.Location = _form.GetLocationForChartOne()
        _testOne.MceData.PiTestChart.Size = _form.GetCorrectSizeForAddedChart()
        _testOne.MceData.PiTestChart.Visible = True
        _testOne.MceData.PiTestChart.BackColor = Drawing.Color.White

        _testOne.MceData.PiTestChart.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        _form.Controls.Add(_testOne.MceData.PiTestChart)
    End Sub

    Private Sub AddBottomChart()
        _testTwo.MceData.PiTestChart.Location = _form.GetLocationForChartTwo()
        _testTwo.MceData.PiTestChart.Size = _form.GetCorrectSizeForAddedChart()
        _testTwo.MceData.PiTestChart.Visible = True
        _testTwo.MceData.PiTestChart.BackColor = Drawing.Color.White

        _testTwo.MceData.PiTestChart.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        _form.Controls.Add(_testTwo.MceData.PiTestChart)
    End Sub


    ''' <summary>
    ''' In simplified mode the form is shown modelessly. Otherwise ShowDialog blocks until the form
    ''' is closed.
    ''' </summary>
    Public Sub DisplayForm()
        If UI.RunningInSimplified Then
            _form.Show(False)
        Else
            _form.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' A second call after a successful save only shows a message and saves nothing.
    ''' </summary>
    Public Sub SaveTestData()
        If _isSaved = True Then
            _form.DisplayMessage(Translate("Test has already been saved!"), Translate("Save Result"), MessageBoxIcon.Information)
            Return
        End If

        Dim result1 As Boolean = False
        Dim result2 As Boolean = False

        ' Type id 7 is set only for the duration of the saves, and 23 is restored afterwards.
        _testOne.MceData.TestTypeId = 7 'Change the test type id here so we can save the data as a DC Combo
        result1 = _testOne.SaveTest()
        _testTwo.MceData.TestTypeId = 7
        ' The second test is saved only if it passed or its PIAllowSave flag is set. Otherwise
        ' result2 counts as success. For example, if the second test was skipped, PIAllowSave is
        ' still False from RunTest, so only the first test is saved and the overall save reports
        ' success when result1 is True.
        If (_testResult2.TestSuccess Or _testTwo.MceData.PIAllowSave) = True Then
            result2 = _testTwo.SaveTest()
        Else 'We are in the OR scenario
            result2 = True
        End If
        _testOne.MceData.TestTypeId = 23 'Reset the test type id back to the default
        _testTwo.MceData.TestTypeId = 23

        If result1 = True And result2 = True Then
            _form.DisplayMessage(Translate("Save successful!"), Translate("Save Result"), MessageBoxIcon.Information)
            _isSaved = True
        Else
            _form.DisplayMessage(Translate("Save failed!"), Translate("Save Result"), MessageBoxIcon.Error)
            _isSaved = False
        End If
    End Sub

    ''' <summary>
    ''' Sequence: clear the stop flags, copy the chosen temperature and voltage into both tests, run
    ''' test one on armature, then run test two on field if ShouldContinueWithSecondTest allows it,
    ''' and finally set the save flag and form state.
    ''' </summary>
    Public Sub RunTest(ByVal selectedTemperature As Single, ByVal selectedVoltage As Integer)
        _testOne.MceData.UserStopTest = False
        _testTwo.MceData.UserStopTest = False

        _testOne.MceData.doAutoTest = False
        _testTwo.MceData.doAutoTest = False

        _testOne.MceData.AmbTemp = selectedTemperature
        _testOne.MceData.DefVolt1 = selectedVoltage
        _testTwo.MceData.AmbTemp = selectedTemperature
        _testTwo.MceData.DefVolt1 = selectedVoltage

        _form.DisplayTestInProgressState()

        If _testOne.MceData.DoPiTest = True Then
            AddTopChart()
        End If
        ' Fresh results are created each run so a previous run's outcome cannot decide the branch
        ' below or the save logic. PIAllowSave is cleared for the same reason.
        _testResult1 = New TestResult()
        _testResult2 = New TestResult()
        _testTwo.MceData.PIAllowSave = False
        Try
            ' The switch is flipped to armature both before the run and in Finally, so it ends on
            ' armature even if RunTest throws.
            FlipToArmature()
            _testResult1 = _testOne.RunTest()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            FlipToArmature()
        End Try
        ' Lets the form process pending messages, such as a Stop click, before the second test is
        ' decided on.
        Application.DoEvents()

        If ShouldContinueWithSecondTest(_testResult1) Then
            ' The stop flag is checked again on the second test, because StopTest sets both flags.
            If Not _testTwo.MceData.UserStopTest Then
                If _testTwo.MceData.DoPiTest = True Then
                    AddBottomChart()
                End If
                Try
                    ' If FlipToField throws, the second test is not run and _testResult2 keeps the
                    ' fresh result created above.
                    FlipToField()
                    _testResult2 = _testTwo.RunTest()
                Catch ex As Exception
                    Debug.DisplayError(ex, "")
                Finally
                    FlipToArmature()
                End Try
            End If
        End If

        ' Saving is allowed when either test passed. For example, if the first passed and the
        ' second failed, the valid state is shown.
        If _testResult1.TestSuccess = True Or _testResult2.TestSuccess = True Then
            _allowTestSave = True
            _form.DisplayAfterValidTestCompletedState()
        Else
            _allowTestSave = False
            _form.DisplayAfterInvalidTestCompletedState()

        End If

        ' Any earlier save no longer covers the new results.
        _isSaved = False
    End Sub

    ''' <summary>
    ''' Reads only the first test's flags. Its low-limit error or a user stop blocks the second
    ''' test, as does a failed result.
    ''' </summary>
    Private Function ShouldContinueWithSecondTest(ByVal testResult As TestResult) As Boolean
        If testResult.TestSuccess = False Then Return False
        If _testOne.MceData.UserStopTest = True Then Return False
        If _testOne.MceData.LowLimitError = True Then Return False

        Return True
    End Function

    Public Sub RunReTest(ByRef testResult As TestResult, ByRef rowItem As Object)
        _form.ResetTestStateFollowers()

        _form.DisplayTestInProgressState()
        _form.Cursor = Cursors.WaitCursor
        Try
            ' Asset sections 4 and 20 are tested on armature and every other section on field. A
            ' field flip failure throws, which skips the Select Case and goes to the Catch.
            If testResult.AssetSectionId = 4 Or testResult.AssetSectionId = 20 Then
                FlipToArmature()
            Else
                FlipToField()
            End If
            Select Case testResult.TestType
                Case "LeadCheck"
                    ' Only LeadCheck builds a new result and updates the row here. The other cases
                    ' call late-bound methods on CallingClass and do not use a return value.
                    Dim newResult As TestResult = DirectCast(testResult.CallingClass, LeadChecker).TestLead(testResult.LeadOne, testResult.Tag)
                    If newResult.TestSuccess = True Then
                        ' A pass is shown as a white PASSED alarm and a failure as a red FAILED
                        ' alarm.
                        newResult.AlertAlarm = New AlarmDisplay(Translate("PASSED"), Drawing.Color.White.ToArgb)
                    Else
                        newResult.AlertAlarm = New AlarmDisplay(Translate("FAILED"), Drawing.Color.Red.ToArgb)
                    End If
                    _form.UpdateRow(newResult, rowItem)
                Case "ResToGnd"
                    testResult.CallingClass.TestResisToGnd(testResult.LeadOne)

                Case "ResPhToPh"
                    testResult.CallingClass.TestResisLeadToLead(testResult.LeadOne, testResult.LeadTwo)

                Case "IndPhToPh"
                    testResult.CallingClass.TestIndLeadToLead(testResult.LeadOne, testResult.LeadTwo)

                Case "CapToGnd"
                    testResult.CallingClass.TestCapToGnd(testResult.LeadOne)
            End Select

            ' A retest changes the data, so it has to be saved again.
            _isSaved = False
            If _allowTestSave = True Then
                _form.DisplayAfterValidTestCompletedState()
            Else
                _form.DisplayAfterInvalidTestCompletedState()
            End If

        Catch ex As Exception
            ' Errors are shown to the user instead of propagating to the caller.
            _form.DisplayMessage(Translate("An error occurred: ") & ex.Message, Translate("Error"), MessageBoxIcon.Error)
        Finally
            ' Always returns the switch to armature and re-applies the completed state, so the
            ' form leaves the in-progress display and wait cursor even after an error.
            FlipToArmature()
            If _allowTestSave = True Then
                _form.DisplayAfterValidTestCompletedState()
            Else
                _form.DisplayAfterInvalidTestCompletedState()
            End If
            _form.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region " Getters/ Setters "
    Public ReadOnly Property TestDataHasBeenSaved() As Boolean
        Get
            Return _isSaved
        End Get
    End Property

    Public ReadOnly Property AllowedToSaveTestData() As Boolean
        Get
            Return _allowTestSave
        End Get
    End Property
#End Region

#Region " Utilities "
    ''' <summary>
    ''' Asks the AssetManager component to run its "showhealthlevel" method with no argument.
    ''' </summary>
    Public Sub DisplayConditionCodeSelection()
        References.UI.getComponentRef("AssetManager").methodinterface("showhealthlevel", Nothing)
    End Sub
#End Region

End Class
End Namespace
