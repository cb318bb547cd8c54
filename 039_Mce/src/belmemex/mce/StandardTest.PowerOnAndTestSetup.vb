' Prepares a test run on this form and starts it. SetGlobalVariableDefualts clears the run flags,
' save state and sub-test selections. GetValuesFromTestSetup loads the limits, voltage, frequency,
' ambient temperature and test location from a setup dataset, or uses fixed defaults when there is
' no dataset. TurnMCEPowerOn powers the instrument and turns a failure code into a shown error
' message. StartTestExecutionBasedOnTestType sends the run to the routine for its test type and
' keeps that routine's result in _testDone.
Imports belmemex.util
Imports belmemex.data
Imports Util
Imports ZenroLin
Imports Mce.belmemex.data
Imports Mce.belmemex.util


Namespace belmemex.mce
Partial Public Class StandardTest
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Invoke the power on logic
    ''' </summary>
    ''' <remarks></remarks>
    ''' <returns>True: It was successful, False: It wasn't </returns>
    Private Function TurnMCEPowerOn() As Boolean

        Dim bReturnVal As Boolean = True
        Dim retval As Integer

        Const unreferenced As Short = 1

        retval = _MCERun.MCEPowerOn(unreferenced, _unitID, AssemblyLocation, UI.ActiveSelection.isPractice)

        ' Only a return of 1 counts as success. Any other code, such as 0, becomes a status
        ' message that TestStartError shows, and RunPostTestLogic then runs before the function
        ' returns False.
        If Not retval = 1 Then

            Dim esm_builder As New ExecutionStatusMessageBuilder(retval)
            TestStartError(esm_builder.getStatusMessage(), False, False, True)

            RunPostTestLogic()

            bReturnVal = False

        End If

        Return bReturnVal

    End Function

    ''' <summary>
    ''' Start the DB Execution based on the DB _testTypeId
    ''' </summary>
    ''' <param name="TestTypeId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function StartTestExecutionBasedOnTestType(ByVal TestTypeId As Integer) As Boolean
        ' A TestTypeId that matches none of the four cases leaves _testDone unchanged. The
        ' function then returns whatever value the field already held, for example False after
        ' SetGlobalVariableDefualts.
        Select Case TestTypeId
            Case TestTypes.ACStandard
                _testDone = ACStandard()
            Case TestTypes.Synchronous
                _testDone = Synchronous()
            Case TestTypes.DCStandard
                _testDone = DCStandard()
            Case TestTypes.ResistorBank
                _testDone = ResistorBank()
        End Select

        Return _testDone
    End Function


    ''' <summary>
    ''' Resets the flags, save state, optional sub-test selections and limit codes so they do not
    ''' carry over from a previous run. Each of the three limit codes starts at 1.
    ''' </summary>
    Private Sub SetGlobalVariableDefualts()

        ' Initialize variables
        _PIAllowSave = False
        _allowSave = False
        _testDone = False
        _testStarted = False
        _userStopTest = False
        _lowVoltOn = False
        _inShowDiagComp = False

        ' Initialize Form Controls
        _isSaved = False
        _PIDAIsSaved = False
        _saveMenu.Enabled = False

        _doResImb = False
        _doIndImb = False
        _doPITest = False
        _doCorrPhToPh = False
        _doIndAve = False

        '*** initialize in-range
        _lowLimitError = False

        '*** default to acceptable limit code
        _aveIndLCStatus = 1
        _resImblLCStatus = 1
        _indImblLCStatus = 1

    End Sub

    ''' <summary>
    ''' Set global _fields from the dataset
    ''' </summary>
    ''' <param name="test_setup_dataset"></param>
    ''' <param name="actual_test_type_id"></param>
    ''' <param name="belmemex_asset_section_id"></param>
    ''' <remarks></remarks>
    Private Sub GetValuesFromTestSetup(ByVal test_setup_dataset As DataSet, ByVal actual_test_type_id As Integer, ByVal belmemex_asset_section_id As Integer, ByVal temp_low_lim_shut_off As Integer)
        ' With no dataset, temp_low_lim_shut_off is forced to 2, so the check below always turns
        ' the low limit off. _defLowLimResis stays at 1.5, and voltage 500, frequency 1200 and
        ' ambient 40 are used.
        If test_setup_dataset Is Nothing Then
            'default values
            _defLowLimResis = 1.5F
            temp_low_lim_shut_off = 2

            If temp_low_lim_shut_off = 1 Then
                _lowLimitEnabled = True
            Else
                _lowLimitEnabled = False
            End If

            _selectedVoltage = 500

            _testFreq = 1200
            _ambTemp = 40.0


        Else
            '*** Low Limit Resistance
            GetLowLimitResistanceDefinition(test_setup_dataset, actual_test_type_id)

            '*** temp low lim shut off
            GetTempLowLimitShutOff(test_setup_dataset, temp_low_lim_shut_off, actual_test_type_id)
            ' Only a value of 1 turns the low limit on. Any other value turns it off and sets
            ' _defLowLimResis to -1.0, which replaces the value GetLowLimitResistanceDefinition
            ' loaded.
            If temp_low_lim_shut_off = 1 Then
                _lowLimitEnabled = True
            Else
                _lowLimitEnabled = False
                _defLowLimResis = -1.0
            End If


            '*** Selected Voltage
            GetSelectedVoltage(test_setup_dataset, actual_test_type_id)

            '*** Test Frequency - Resistor bank does not have test frequency defined
            If _testTypeId <> TestTypes.ResistorBank Then
                ' Whether this is skipped depends on the _testTypeId field, not on the
                ' actual_test_type_id argument. When it is skipped, _testFreq keeps whatever value
                ' it already had.
                GetTestFrequency(test_setup_dataset, actual_test_type_id)
            End If


            '*** Ambient Temp
            _ambTemp = CSng(GetAmbientTemperature(test_setup_dataset, belmemex_asset_section_id, actual_test_type_id))

            'display temperature according to user's temp setting
            Select Case Int(UI.SystemPreferences.SystemPrefs(ZenroLin.PreferenceOptions.PREF_GLOBAL).SpecialTempDisplay)
                ' _ambTemp stays in Celsius and only the text box shows Fahrenheit, so 40 is shown
                ' as 104. Any other display setting falls back to Celsius.
                Case ZenroLin.SpecialTemps.DISPLAY_DEGREES_C
                    tboxTemp.Text = _ambTemp
                Case ZenroLin.SpecialTemps.DISPLAY_DEGREES_F
                    tboxTemp.Text = Global.belmemex.util.General.ConvertCelsiusToFahrenheit(Convert.ToDouble(_ambTemp.ToString)).ToString
                Case Else
                    tboxTemp.Text = _ambTemp
            End Select


            '*** Test Location Item Id
            Dim r() As DataRow
            ' Rows are filtered by both test type and asset section, with the numbers written as
            ' quoted strings in the Select expression. The first matching row supplies
            ' _testLocItemID, and if no row matches, r(0) throws.
            r = test_setup_dataset.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & actual_test_type_id & "' and belmemex_as_sect_id = '" & belmemex_asset_section_id & "'")
            _testLocItemID = CInt(r(0).Item("test_loc_item_id"))

        End If
    End Sub

End Class
End Namespace
