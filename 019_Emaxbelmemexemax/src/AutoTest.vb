' Runs an automatic set of four tests (demodulation, power, eccentricity and rotor evaluation)
' from a single capture, then calculates and saves each one. The set-up comes either from the test
' selection form or from the asset's stored set-up. ATD receives the capture settings, and
' PrepareTest copies its shared flags into each test's own ActiveTestData. Demodulation must be
' calculated first, because its Speed and Speed_lc_status feed the eccentricity and rotor
' evaluation calculations. Each Calculate method sets m_IsTestSaved only after a successful save,
' and DisplayFailedTestSaves reports from those flags.
Imports belmemex.emax.FormControlDefinitions
Imports belmemex.emax.FormControlDefinitions.FormControlSharedMethods
Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports mLang = belmemex.util.MultiLang


Public Class AutoTest

    ''' <summary>
    ''' Shared settings object: it is passed to AutoCapture and also holds the data quality, wye
    ''' connection and MTap flags that PrepareTest copies into every test below.
    ''' </summary>
    Public Property ATD As New ZenroLin.belmemex.emax.ActiveTestData
    ''' <summary>
    ''' Taken once, at construction, from the MCIRunM component.
    ''' </summary>
    Public Property Online As Object
    ''' <summary>
    ''' One object per test, created with the AutoTest instance, so a second RunTest on the same
    ''' instance fills the same objects again.
    ''' </summary>
    Public Property DemodATD As New ZenroLin.belmemex.emax.ActiveTestData
    Public Property RotEvalATD As New ZenroLin.belmemex.emax.ActiveTestData
    Public Property EccenATD As New ZenroLin.belmemex.emax.ActiveTestData
    Public Property PowerATD As New ZenroLin.belmemex.emax.ActiveTestData

    Private _refs As ReferenceObjects
    Private _testSelection As FormTestSelectController
    Private _getTestSetup As GetTestSetup
    Private _calculationLog As CalculationLog

    ''' <summary>
    ''' Builds the set-up helper around the selection form, reads Online from the MCIRunM component
    ''' and prepares the calculation log used by every Calculate method.
    ''' </summary>
    Public Sub New(ByRef form_test_selection As FormTestSelectController, ByRef incoming_refs As ReferenceObjects)
        _testSelection = form_test_selection
        _refs = incoming_refs
        _getTestSetup = New GetTestSetup(_testSelection)
        Dim run = _refs.GetComponentRef("MCIRunM")
        Online = run.Online
        _calculationLog = New CalculationLog(_refs.UI)
    End Sub

#Region "Main Run Methods"

    ''' <summary>
    ''' The AC auto test: one capture of every channel (ClsTest.AutoCapture with the eccentricity, power,
    ''' rotor evaluation and demodulation definitions of EmaxDef.xml), then each of the four tests is
    ''' built for its section of the selected asset, calculated and saved (demodulation first: its
    ''' speed serves the other two). False when the set-up, the probe or the capture fails; the tests
    ''' that did not save are reported (DisplayFailedTestSaves).
    ''' </summary>
    Public Function RunTest(ByVal test_selection As String, ByVal is_scheduled As Integer) As Boolean
        ' A missing set-up ends the run before anything is probed or captured.
        Dim test_setup_dataset As DataSet = GetTestSetup(test_selection)
        If test_setup_dataset Is Nothing Then Return False
        ' The calibration check runs only for the two stored-set-up selections; form selections
        ' skip it.
        If Not IsTestSelectionTest(test_selection) AndAlso Not FoundCalValues(test_setup_dataset) Then Return False

        ATD.setUiRef(_refs.UI)
        ATD.assemblyLocation = _refs.Location
        ATD.setpdoRef(_refs.Pdo)
        ' Set before AutoCapture, which receives ATD, and later copied into each test by
        ' PrepareTest.
        ATD.com.m_UsingMtapPT = ShouldSetMtapPT(test_selection)
        SetWyeConnectionSwitch(test_setup_dataset)

        Dim emax_def As New EmaxDefinition(_refs.Location)
        Dim test_defs(,) As String = Nothing
        ' Fills test_defs with the definitions for the listed ids; if they cannot be read, the run
        ' stops before capture.
        If Not emax_def.GetTestDefArray(test_defs, New String() {"11", "13", "14", "15"}) Then Return False

        Dim power_raw(), eccen_raw(), demod_raw(), rot_eval_raw() As Integer
        Dim power_freq, eccen_freq, demod_freq, rot_eval_freq, rot_eval_factor As Single
        Dim rot_eval_samples As Long
        ' Read from the stored set-up; 0 when no matching row exists (see
        ' GetTempCarrierFrequency).
        Dim carrier_freq As Integer = GetTempCarrierFrequency(test_setup_dataset)
        ' The rotor evaluation is taken from the demodulation capture at its own definition's rate and length.
        If Not emax_def.GetTestDef(BelmemexTestTypes.FAST_ROTOR_TSA, rot_eval_samples, rot_eval_factor) Then Return False
        Dim test As New ClsTest(_refs)
        ' Fills the four raw arrays and their sample frequencies through ByRef arguments; a failed
        ' capture returns False and no test is prepared.
        If Not test.AutoCapture(test_defs, carrier_freq, power_raw, power_freq, eccen_raw, eccen_freq, demod_raw, demod_freq,
                                rot_eval_raw, rot_eval_freq, rot_eval_samples, rot_eval_factor, ATD, is_scheduled, 1) Then Return False

        Dim test_date As DateTime = Now.ToUniversalTime()
        ' One summary per asset; PrepareTest picks each test's section from it by test type.
        Dim tech_summary As DataSet = _refs.Pdo.getBelmeMexTechSummaryByAssetList(_refs.ActiveAsset.asset_UUID)
        ' The same location id is used for all four tests.
        Dim location_id As Integer = GetSelectedTestLocation(test_setup_dataset)

        ' Each test's samples as its definition gives them.
        PrepareTest(DemodATD, BelmemexTestTypes.DEMOD, tech_summary, test_setup_dataset, test_date, location_id)
        DemodATD.demod.rawData = demod_raw
        DemodATD.demod.SampFreq = demod_freq
        ' SampNum and SampFreqFactor are written back through GetTestDef's ByRef parameters.
        emax_def.GetTestDef(BelmemexTestTypes.DEMOD, DemodATD.demod.SampNum, DemodATD.demod.SampFreqFactor)
        ' After this call DemodATD.demod.Speed and Speed_lc_status are final and are read by the
        ' eccentricity and rotor evaluation steps.
        CalculateDemodTest(DemodATD, test_setup_dataset, test_date, test_selection)

        ' The tests a second apart: they share measurement locations (speed, currents), whose events are keyed by location and time.
        PrepareTest(PowerATD, BelmemexTestTypes.POWER_ACTIVE, tech_summary, test_setup_dataset, test_date.AddSeconds(1), location_id)
        PowerATD.power.RawData = power_raw
        PowerATD.power.SampFreq = power_freq
        emax_def.GetTestDef(BelmemexTestTypes.POWER_ACTIVE, PowerATD.power.SampNum, PowerATD.power.SampFreqFactor)
        CalculatePowerTest(PowerATD)

        PrepareTest(EccenATD, BelmemexTestTypes.TEF, tech_summary, test_setup_dataset, test_date.AddSeconds(2), location_id)
        EccenATD.eccen.rawData = eccen_raw
        EccenATD.eccen.SampFreq = eccen_freq
        emax_def.GetTestDef(BelmemexTestTypes.TEF, EccenATD.eccen.SampNum, EccenATD.eccen.SampFreqFactor)
        CalculateEccentricityTest(EccenATD, DemodATD.demod)

        PrepareTest(RotEvalATD, BelmemexTestTypes.FAST_ROTOR_TSA, tech_summary, test_setup_dataset, test_date.AddSeconds(3), location_id)
        RotEvalATD.RotEval.rawData = rot_eval_raw
        RotEvalATD.RotEval.SampFreq = rot_eval_freq
        ' Uses the values read at the earlier FAST_ROTOR_TSA definition lookup instead of a second
        ' GetTestDef call.
        RotEvalATD.RotEval.SampNum = rot_eval_samples
        RotEvalATD.RotEval.SampFreqFactor = rot_eval_factor
        CalculateRotorEvalTest(RotEvalATD, DemodATD.demod)

        ' The list order sets the order of names in the failure message.
        DisplayFailedTestSaves(New List(Of ActiveTestData) From {DemodATD, PowerATD, EccenATD, RotEvalATD})
        ' The log file time follows the power test's converted time, which is one second after the
        ' demodulation time.
        _refs.ActiveSelection.actualLogFileTime = PowerATD.com.m_GMTTestDateTime
        Return True
    End Function

    ''' <summary>One test of the auto test: its section, template, common data and set-up (as the single tests build theirs).</summary>
    Private Sub PrepareTest(ByVal test_atd As ActiveTestData, ByVal test_type_id As Integer, ByVal tech_summary As DataSet,
                            ByVal test_setup_dataset As DataSet, ByVal test_date As DateTime, ByVal location_id As Integer)
        ' Must run first: it writes the section id into ActiveSelection, and the template lookup
        ' below reads it.
        SetActiveselectionPropertiesToCurrentTest(tech_summary, test_type_id)
        test_atd.setUiRef(_refs.UI)
        test_atd.assemblyLocation = _refs.Location
        test_atd.setpdoRef(_refs.Pdo)
        test_atd.com.isAutoTest = True
        test_atd.com.FormSizeIsCompact = True
        test_atd.com.m_IsTestSaved = False
        test_atd.com.m_Mode = Mode.demand
        test_atd.com.m_TestTypeId = test_type_id
        test_atd.com.m_testLocItemID = location_id
        ' Shared capture settings come from ATD, so every test records the same quality, wiring
        ' and MTap state.
        test_atd.com.m_TestDataQuality = ATD.com.m_TestDataQuality
        test_atd.com.WyeConnection = ATD.com.WyeConnection
        test_atd.com.m_UsingMtapPT = ATD.com.m_UsingMtapPT
        test_atd.com.dsTestSetup = test_setup_dataset
        ' The stored time is converted per test type; the display time is formatted separately
        ' from the same instant.
        test_atd.com.m_GMTTestDateTime = General.convertTestDateTime(test_date, test_type_id)
        test_atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(test_date)
        test_atd.com.m_TestDataTemplate = _refs.Pdo.getBelmeMexTestTemplate(test_type_id, _refs.ActiveSelection.test.belmemex_as_sect_id,
                                                                             _refs.ActiveAsset.asset_UUID, _refs.ActiveAsset.asset_org_site)
        Dim retriever As New ATDRetriever(_refs)
        ' Common data is filled before the set-up, so getTestSetUp works on an object that already
        ' has its common fields.
        retriever.GetCommonActiveData(test_atd, Nothing, False)
        _getTestSetup.getTestSetUp(test_atd, CStr(test_type_id), test_setup_dataset)
    End Sub


    ''' <summary>
    ''' The asset's stored set-up, used when no selection form supplies one.
    ''' </summary>
    Private Function GetNonTestSelectionTestSetup() As DataSet
        Return _refs.Pdo.getTestSetupDatasetByAsset(_refs.ActiveAsset.asset_org_site, _refs.ActiveAsset.asset_UUID)
    End Function

    Private Function GetTestSetup(ByVal test_selection As String) As DataSet
        If IsTestSelectionTest(test_selection) Then Return _testSelection.Test_SetUp
        Return GetNonTestSelectionTestSetup()
    End Function

    ''' <summary>
    ''' Case-insensitive comparison. Any name except the two listed counts as a form selection; for
    ''' example "AutoShowGraphs" gives True, and "autofaultzones" gives False.
    ''' </summary>
    Private Function IsTestSelectionTest(ByVal test_selection As String) As Boolean
        If test_selection.ToLower <> "AutoFaultZones".ToLower And test_selection.ToLower <> "AutoTestXMLResults".ToLower Then
            Return True
        End If
        Return False
    End Function

    Private Function ShouldSetMtapPT(ByVal test_selection As String) As Boolean
        ' Form selections use the form's flag; other selections ask the MCIRunM component whether
        ' an MTap is connected now.
        If IsTestSelectionTest(test_selection) Then Return _testSelection.UsingMTapPT
        Dim run = _refs.GetComponentRef("MCIRunM")
        Dim isMTap As Boolean = run.isMtapConnected
        Return isMTap
    End Function

    Private Function FoundCalValues(ByRef test_setup_dataset As DataSet) As Boolean
        ' When no calibration values are found automatically, the probe settings dialog is shown.
        ' Cancel stops the run, and any other result continues.
        If PreModularCalValues.findCalValueForAuto(test_setup_dataset, _refs.Location, _refs.UI) = False Then
            Using formSelect As New FormSelectProbeSettings(_refs)
            formSelect.setUiRef(_refs.UI)
            formSelect.setpdoRef(_refs.Pdo)
            formSelect.setAssemblyLocation = _refs.Location
            formSelect.FormInitialize(test_setup_dataset)
            formSelect.StartPosition = FormStartPosition.CenterScreen
            If formSelect.ShowDialog() = DialogResult.Cancel Then
                Return False
            End If
            End Using
        End If
        Return True
    End Function

    ''' <summary>
    ''' Asks the AssetManager component, by method name, to show the location selection for the
    ''' demodulation test type.
    ''' </summary>
    Private Sub PromptUserForTestLocation(ByRef test_setup_dataset As DataSet)
        ' Prompt the user to select the test location.
        _refs.GetComponentRef("AssetManager").methodinterface("showTestLocSelection", New Object() {test_setup_dataset, BelmemexTestTypes.Demod, False})
    End Sub

    Private Sub SetWyeConnectionSwitch(ByRef test_setup_dataset As DataSet)
        ' Set ATD wye connection switch.
        Dim view As DataRow() = test_setup_dataset.Tables(0).Select("test_type_id='16' AND ts_nc_id='8'")
        ' Only the first matching row counts. A data_value of 1 turns the switch on and any other
        ' value turns it off. With no row, ATD keeps its earlier value, which may come from a
        ' previous run.
        If view.Length > 0 Then
            If view(0)("data_value") = 1 Then
                ATD.com.WyeConnection = True
            Else
                ATD.com.WyeConnection = False
            End If
        End If
    End Sub

    Private Function GetSelectedTestLocation(ByRef test_setup_dataset As DataSet) As Integer
        ' The first location row for test type '16' gives the id; 0 when there is none.
        Dim view As DataRow() = test_setup_dataset.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '16'")
        If view.Length > 0 Then
            Return CInt(view(0)("test_loc_item_id"))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' M-series is checked first; otherwise the Modular column of the first emax row chooses
    ''' between the other two ids.
    ''' </summary>
    Private Function GetCorrectTechTypeId() As Integer
        If _refs.UI.isMseries Then
            Return 8
        Else
            If _refs.ActiveSelection.TechComponent.Tables("emax").Rows(0)("Modular") = 1 Then
                Return 5

            Else
                Return 2
            End If
        End If
    End Function

    Private Function GetTempCarrierFrequency(ByVal test_setup_dataset As DataSet) As Integer
        ' 0 when the set-up has no matching row; the value is passed unchanged to AutoCapture.
        Dim view As DataRow() = test_setup_dataset.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND test_type_id='16'")
        If view.Length > 0 Then
            Return CInt(view(0)("data_value"))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Refreshes the asset's display, then joins the names of unsaved tests. For example, if power
    ''' and rotor evaluation fail, both names appear comma-separated in one translated error.
    ''' </summary>
    Private Sub DisplayFailedTestSaves(ByVal test_atd_list As List(Of ZenroLin.belmemex.emax.ActiveTestData))
        _refs.UI.RefreshAndUpdateInfo(PowerATD.com.m_AssetUUID)
        Dim msg = ""
        For Each atd As ActiveTestData In test_atd_list
            If atd.com.m_IsTestSaved = False Then
                If msg <> "" Then
                    msg += ", "
                End If
                msg += atd.com.m_TestName
            End If
        Next

        If msg <> "" Then
            msg = mLang.TranslateFormat("The following test did not save: {0}", msg)
            Call InformUser.ProgramError(msg, mLang.Translate("Save Failed"))
        End If
    End Sub

    Private Sub SetActiveselectionPropertiesToCurrentTest(ByVal asset_tech_summary_dataset As DataSet, ByVal test_type_id As Integer)
        ' Set ph test activeselection properties.
        Dim view As DataRow() = asset_tech_summary_dataset.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & test_type_id)
        _refs.ActiveSelection.test.belmemex_as_sect_id = view(0)("belmemex_as_sect_id")
        ' Every test gets the same tech type id, whatever its own.
        _refs.ActiveSelection.test.tech_type_id = 2
        _refs.ActiveSelection.test.belmemex_as_sect_name = view(0)("belmemex_as_sect_name")
        _refs.ActiveSelection.test.belmemex_class_name = view(0)("belmemex_class_name")
    End Sub

    Private Sub CalculatePowerTest(ByRef power_atd As ZenroLin.belmemex.emax.ActiveTestData)
        ' The log is set up before the calculation so that it records this test's steps. If
        ' CalcPower fails, the test stays unsaved and is reported.
        _calculationLog.SetupCalculationLog(power_atd)
        Dim power_calcs As New belmemex.emax.calculations.Power(_refs, power_atd)
        If Not power_calcs.CalcPower(True, 1) Then Exit Sub
        Call EmaxCalculations.SetDefaultValues(power_atd)

        ' Save data
        Dim save_power As New SavePowerData(power_atd)
        If save_power.Save Then
            power_atd.com.m_IsTestSaved = True
        Else
        End If
    End Sub

    Private Sub CalculateEccentricityTest(ByRef eccen_atd As ZenroLin.belmemex.emax.ActiveTestData, ByVal demod_atd_data As ZenroLin.belmemex.emax.ActiveTestData.clsDemodulation)
        ' Speed is copied from demodulation first and is overridden below when demodulation marked
        ' its speed as set.
        eccen_atd.eccen.Speed = demod_atd_data.Speed
        eccen_atd.eccen.Spec.NPBars = CInt(eccen_atd.com.m_NPBars)
        _calculationLog.SetupCalculationLog(eccen_atd)
        Dim eccen_calcs As New belmemex.emax.calculations.Eccen(_refs, eccen_atd)
        ' Set Speed - hook up to lookup table
        If demod_atd_data.Speed_lc_status <> 0 Then
            eccen_atd.eccen.Speed_lc_status = LCStatus.Set
            eccen_atd.eccen.Speed = 4
        End If
        ' Defaults, chart limits and eccentricity points are calculated only after the spectrum
        ' succeeds, in this order.
        If Not eccen_calcs.CalcSpectrum(True, False) Then Exit Sub
        Call EmaxCalculations.SetDefaultValues(eccen_atd)
        eccen_calcs.calcChartMaxMin()
        eccen_calcs.CalcSpectrumEccenPoints(False, False)

        ' Save data
        Dim save_eccen As New SaveEccentricityData(eccen_atd)
        If save_eccen.Save Then
            eccen_atd.com.m_IsTestSaved = True
        Else
        End If
    End Sub

    Private Sub CalculateRotorEvalTest(ByRef rotor_eval_atd As ZenroLin.belmemex.emax.ActiveTestData, ByVal demod_atd_data As ZenroLin.belmemex.emax.ActiveTestData.clsDemodulation)
        rotor_eval_atd.RotEval.Speed = demod_atd_data.Speed
        ' A set demodulation speed also marks slip as set, with fixed values 2 and 4.
        If demod_atd_data.Speed_lc_status <> 0 Then
            rotor_eval_atd.RotEval.Speed_lc_status = LCStatus.Set
            rotor_eval_atd.RotEval.Slip_lc_status = LCStatus.Set
            rotor_eval_atd.RotEval.Slip = 2
            rotor_eval_atd.RotEval.Speed = 4
        End If
        _calculationLog.SetupCalculationLog(rotor_eval_atd)

        Dim rotor_eval_calcs As New belmemex.emax.calculations.RotEval(_refs, rotor_eval_atd)
        If Not rotor_eval_calcs.CalcSpectrum(True, False, 1) Then Exit Sub
        ' PFAmp runs only for a positive speed that was not replaced by a set value. Both sides
        ' are always evaluated because the operator is And.
        If rotor_eval_atd.RotEval.Speed > 0 And rotor_eval_atd.RotEval.Speed_lc_status = LCStatus.None Then
            EmaxCalculations.PFAmp(rotor_eval_atd)
        End If
        Call EmaxCalculations.SetDefaultValues(rotor_eval_atd)

        Dim save_rotor_eval As New SaveRotorEvaluationData(rotor_eval_atd)
        If save_rotor_eval.Save Then
            rotor_eval_atd.com.m_IsTestSaved = True
        Else
        End If
    End Sub

    Private Sub CalculateDemodTest(ByRef demod_atd As ZenroLin.belmemex.emax.ActiveTestData, ByRef test_setup_dataset As DataSet, ByVal test_date As DateTime, ByVal test_selection As String)
        Dim suggested_speed As Single
        ' The nameplate speed from the common data is given to the calculation before the spectrum
        ' and speed check.
        demod_atd.demod.NPOperatingSpeed = demod_atd.com.m_NPSpeed
        _calculationLog.SetupCalculationLog(demod_atd)
        Dim demod_calcs As New belmemex.emax.calculations.Demod(_refs, demod_atd)
        If Not demod_calcs.CalcSpectrum(True) Then Exit Sub
        ' VerifySpeed returns its suggestion through suggested_speed.
        Dim vs As ZenroLin.belmemex.emax.SpeedVerification = demod_calcs.VerifySpeed(demod_atd, suggested_speed)
        ' Only AutoShowGraphs asks the user when the verification is incomplete. Other selections
        ' drop any incomplete result to 0.
        If test_selection.ToLower = "AutoShowGraphs".ToLower Then
            Select Case vs
                Case SpeedVerification.Complete
                    demod_atd.demod.Speed = suggested_speed
                Case SpeedVerification.NoActualSpeeds
                    suggested_speed = demod_calcs.UserVerifySpeed(_refs.UI)
                Case SpeedVerification.NoHighestSpeed
                    suggested_speed = demod_calcs.UserVerifySpeed(_refs.UI)
                Case SpeedVerification.NoPercentSpeeds
                    suggested_speed = demod_calcs.UserVerifySpeed(_refs.UI)
            End Select
        Else
            If vs = SpeedVerification.Complete Then
                demod_atd.demod.Speed = suggested_speed
            Else
                suggested_speed = 0
            End If
        End If

        ' A positive speed is kept with no status. Otherwise the speed becomes 0 with status Set.
        ' For example, AutoTestXMLResults with NoActualSpeeds gives 0 and Set, so eccentricity
        ' then uses speed 4.
        If suggested_speed > 0 Then
            demod_atd.demod.Speed = suggested_speed
            demod_atd.demod.Speed_lc_status = LCStatus.None
        Else
            demod_atd.demod.Speed = 0
            demod_atd.demod.Speed_lc_status = LCStatus.Set
        End If
        Call EmaxCalculations.SetDefaultValues(demod_atd)

        ' m_IsTestSaved stays False from PrepareTest unless Save succeeds.
        Dim save As New SaveDemodData(demod_atd)
        If save.Save Then
            demod_atd.com.m_IsTestSaved = True
        Else
        End If
    End Sub

#End Region

End Class
