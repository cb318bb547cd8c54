' Runs each kind of motor test end to end and returns the filled ActiveTestData. Every public
' method follows the same path: CreateAtdWithCommonProperties builds the record, the method copies
' its setup onto the section for that test, and a ClsTest capture fills the record. The method
' then stamps the UTC test time, runs the matching calculation object, and finishes with
' SetDefaultValues and a graph calculation log. A capture or calculation that returns False is
' logged, and the partly filled record is returned without throwing. Exceptions are rethrown, and
' all but Demod display them first.
Imports System.Runtime.CompilerServices
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.capture
Imports ZenroLin
Imports ZenroLin.belmemex
Imports belmemex.util
Imports belmemex.util.BelmemexTimeZoneInformation
Imports ZenroLin.belmemex.emax
Imports ZenroLin.Emax.Test

Public Class EmaxDataCapture
  ''' <summary>
  ''' Built once in the constructor from the UI reference and shared by every test run on this
  ''' instance, so each run re-initialises it twice: once with the record and once with a graph
  ''' title.
  ''' </summary>
  Dim calcLog As CalculationLog
  ''' <summary>
  ''' Holds the UI, location and Pdo references, which are passed to every ClsTest and calculation
  ''' object and copied onto each new record.
  ''' </summary>
  Dim refs As ReferenceObjects
  Public Sub New(ByRef references As ReferenceObjects)
    calcLog = New CalculationLog(references.UI)
    refs = references
  End Sub
  ''' <summary>
  ''' AC power test. The capture and CalcPower both get mode 1, while DCPower uses mode 2 for the
  ''' same pair of calls.
  ''' </summary>
  Public Function Power(ByVal testSetup As PowerTestSetup) As ActiveTestData
    Try
      Dim atd As ActiveTestData = CreateAtdWithCommonProperties(testSetup)
      With atd.power
        .CarrierFreq = testSetup.LineFrequency
        .CurrentTransformer = testSetup.CurrentTransformerScale
        .PotentialTransformer = testSetup.PotentialTransformerScale
        .PhaseConfiguration = testSetup.PhaseConfiguration
        .PhaseRotationSeq = testSetup.PhaseSequence
        .PhaseAngle = testSetup.PhaseAngle
        .MissingCurrents = testSetup.MissingCurrent
        .ProbeSetting = testSetup.Probe.Id
        .BelmemexTechTypeId = GetCurrentTechTypeId()
      End With
      ' Runs before the probe check, so MTAP info is already on the record even when the next line
      ' throws.
      SetupMtapInfo(atd, testSetup.UseMtap2Voltage)
      ' A probe id of -1 means no probe was chosen. The check reads the value just copied into
      ' atd.power, so it must stay after the With block.
      If atd.power.ProbeSetting = -1 Then Throw New Exception(Global.belmemex.util.MultiLang.Translate("Probe not selected. Please select a probe through the test selection screen and save the test setup in order to run this test."))
      ' Wye connection follows the phase angle: Angle0 gives False and any other angle gives True.
      ' DriveInput decides the same flag from PhaseConfiguration instead.
      If testSetup.PhaseAngle = PhaseAngle.Angle0 Then
        atd.com.WyeConnection = False
      Else
        atd.com.WyeConnection = True
      End If
      Dim test As New ClsTest(refs)
      ' On a failed capture the record comes back without a calculation log, test time or
      ' defaults.
      If test.PowerCapture(atd, 1) = False Then
        Debug.Danger("Test.PowerCapture returned false")
        Return atd
      End If
      ' Here the calculation log is set up only after a successful capture, whereas RotorEval,
      ' InRush and DCInRush set it up before capturing.
      calcLog.SetupCalculationLog(atd)
      SetTestTimeOnAtdToNow(atd)
      Dim powerCalc As New belmemex.emax.calculations.Power(refs, atd)
      If powerCalc.CalcPower(True, 1) = False Then
        Debug.Danger("power.CalcPower returned false")
        Return atd
      End If
      SetDefaultValues(atd)
      ' The graph log title is the test name plus " Graph", so a test named "Pump 1" gives "Pump 1
      ' Graph".
      calcLog.SetupCalculationLog(atd.com.m_TestName & " Graph")
      Return atd
    Catch ex As Exception
      Debug.DisplayError(ex, "")
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Records whether the MTAP voltage is used, then lets Mtap fill the rest of the MTAP data. Any
  ''' exception is caught and only written to the debug log, so the test carries on without MTAP
  ''' info.
  ''' </summary>
  Private Sub SetupMtapInfo(atd As ActiveTestData, useMtap2Voltage As Boolean)
    Try
      atd.com.m_UsingMtapPT = useMtap2Voltage
      Debug.WriteLine(":: ATD.com.m_UsingMtapPT is " & atd.com.m_UsingMtapPT)
      Mtap.SetMtapInfoOnATD(atd)
    Catch ex As Exception
      Debug.WriteLine("Attempted to get the MTAP PT value from the test selection window: FAILED")
    End Try
  End Sub

  ''' <summary>
  ''' DC power test. It sets no phase rotation, configuration or angle, always marks the connection
  ''' as wye, and passes mode 2 to both the capture and CalcPower.
  ''' </summary>
  Public Function DCPower(ByRef testSetup As DCPowerTestSetup) As ActiveTestData
    Try
      Dim atd As ActiveTestData = CreateAtdWithCommonProperties(testSetup)
      With atd.power
        .CarrierFreq = testSetup.CarrierFrequency
        .CurrentTransformer = testSetup.CurrentTransformerScale
        .PotentialTransformer = testSetup.PotentialTransformerScale
        .ProbeSetting = testSetup.Probe.Id
        .BelmemexTechTypeId = GetCurrentTechTypeId()
      End With

      atd.com.WyeConnection = True

      SetupMtapInfo(atd, testSetup.UseMtap2Voltage)
      Dim test As New ClsTest(refs)
      If test.PowerCapture(atd, 2) = False Then
        Debug.Danger("Test.PowerCapture returned false")
        Return atd
      End If
      calcLog.SetupCalculationLog(atd)
      SetTestTimeOnAtdToNow(atd)
      Dim power As New belmemex.emax.calculations.Power(refs, atd)
      If power.CalcPower(True, 2) = False Then
        Debug.Warning("power.CalcPower returned false")
        Return atd
      End If
      SetDefaultValues(atd)
      calcLog.SetupCalculationLog(atd.com.m_TestName & " Graph")
      Return atd
    Catch ex As Exception
      Debug.DisplayError(ex, "")
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Returns the fixed value 8 with no other input. Only Power and DCPower store it; DriveInput
  ''' leaves BelmemexTechTypeId unset.
  ''' </summary>
  Private Function GetCurrentTechTypeId() As Integer
    Return 8
  End Function

  ''' <summary>
  ''' Demodulation test. Its catch rethrows without DisplayError, and it starts the graph log before
  ''' SetDefaultValues, the reverse of the other methods.
  ''' </summary>
  Public Function Demod(ByRef testSetup As DemodTestSetup) As ActiveTestData
    Try
      Dim atd As ActiveTestData = CreateAtdWithCommonProperties(testSetup)
      With atd.demod
        ' Takes the operating speed from m_NPSpeed on the common section, which
        ' CreateAtdWithCommonProperties does not set directly. This line therefore depends on that
        ' method having already run GetCommonActiveData.
        .NPOperatingSpeed = atd.com.m_NPSpeed
        .CarrierFreq = testSetup.LineFrequency
        .CurrentTransformer = testSetup.CurrentTransformerScale
        .ProbeSetting = testSetup.Probe.Id
      End With

      Dim test As New ClsTest(refs)
      If test.DemodCapture(atd, 1) = False Then
        Debug.Warning("DemodCapture returned false")
        Return atd
      End If
      calcLog.SetupCalculationLog(atd)
      SetTestTimeOnAtdToNow(atd)
      Dim demodCalc As New belmemex.emax.calculations.Demod(refs, atd, Nothing)
      If demodCalc.CalcSpectrum(True, False, Nothing, False) = False Then
        Debug.Warning("CalcSpectrum returned false")
        Return atd
      End If
      calcLog.SetupCalculationLog(atd.com.m_TestName & " Graph")
      SetDefaultValues(atd)
      Return atd
    Catch ex As Exception
      Throw
    End Try
  End Function

  Public Function RotorEval(ByRef testSetup As RotorEvaluationTestSetup) As ActiveTestData
    Try
      Dim atd As ActiveTestData = CreateAtdWithCommonProperties(testSetup)
      ' Rotor evaluation fills only the transformer scale, line frequency and probe. It uses mode
      ' 1 for both the current capture and CalcSpectrum.
      With atd.RotEval
        .CurrentTransformer = testSetup.CurrentTransformerScale
        .CarrierFreq = testSetup.LineFrequency
        .ProbeSetting = testSetup.Probe.Id
      End With
      ' Set up before the capture, so the log exists even when the capture fails.
      calcLog.SetupCalculationLog(atd)
      Dim test As New ClsTest(refs)
      If test.RotEvalCurrentCapture(atd, 1) = False Then
        Debug.Warning("RotEvalCurrentCapture returned false")
        Return atd
      End If
      SetTestTimeOnAtdToNow(atd)
      Dim rotEval As New belmemex.emax.calculations.RotEval(refs, atd)
      If rotEval.CalcSpectrum(True, False, 1) = False Then
        Debug.Warning("CalcSpectrum returned false")
        Return atd
      End If
      SetDefaultValues(atd)
      calcLog.SetupCalculationLog(atd.com.m_TestName & " Graph")
      Return atd
    Catch ex As Exception
      Debug.DisplayError(ex, "in EmaxInterface.RunCurrentTest")
      Throw
    End Try
  End Function

  Public Function InRush(testSetup As InRushTestSetup) As ActiveTestData
    Try
      Dim atd As ActiveTestData = CreateAtdWithCommonProperties(testSetup)
      ' Inrush test. It carries trigger settings, capture length and the pre-trigger length index
      ' alongside the usual transformer and phase settings.
      With atd.inrush
        .TriggerCurrent = testSetup.GetTriggerFactor()
        .PotentialTransformer = testSetup.PotentialTransformerScale
        .PhaseAngle = testSetup.PhaseAngle
        .PhaseConfiguration = testSetup.PhaseConfiguration
        .MissingCurrents = testSetup.MissingCurrent
        .CarrierFreq = testSetup.LineFrequency
        .CurrentTransformer = testSetup.CurrentTransformerScale
        .TriggerType = testSetup.TriggerType()
        .Channel = testSetup.TriggerChannel()
        .CaptureLength = testSetup.CaptureLength
        .PreTriggerLengthIndex = testSetup.PreTriggerLength
        .ProbeSetting = testSetup.Probe.Id
      End With
      ' The set-up's six channels (6) are calculated as the six-channel capture, any other value as the single channel,
      ' as the test selection's CaptureType gives them.
      If testSetup.CaptureType = InRushCaptureTypes.SixChannels Then atd.inrush.CaptureType = eInRushCaptureType.ENHANCED Else atd.inrush.CaptureType = eInRushCaptureType.OVERSAMPLING
      ' The calculation log and MTAP info are both set before the capture, because the capture may
      ' use the MTAP data on the record.
      calcLog.SetupCalculationLog(atd)
      SetupMtapInfo(atd, testSetup.UseMtap2Voltage)
      Dim test As New ClsTest(refs)
      If test.InRushCapture(atd, 1) = False Then
        Debug.Warning("InRushCapture returned false")
        Return atd
      End If
      SetTestTimeOnAtdToNow(atd)
      Dim inRushCalc As New belmemex.emax.calculations.InRush(refs, atd)
      ' The second argument, 1, matches the capture mode above; DCInRush passes 2 to both calls.
      If inRushCalc.CalcSpectrum(False, 1, False, Nothing, False) = False Then
        Debug.Warning("CalcSpectrum returned false")
        Return atd
      End If
      SetDefaultValues(atd)
      calcLog.SetupCalculationLog(atd.com.m_TestName & " Graph")
      Return atd
    Catch ex As Exception
      Debug.DisplayError(ex, "in EmaxInterface.RunInRushTest")
      Throw
    End Try
  End Function

  Public Function Eccentricity(ByRef testSetup As EccentricityTestSetup) As ActiveTestData
    Try
      Dim atd As ActiveTestData = CreateAtdWithCommonProperties(testSetup)
      ' Eccentricity test. Its capture call takes no mode argument, unlike the other captures.
      With atd.eccen
        .CurrentTransformer = testSetup.CurrentTransformerScale
        .CarrierFreq = testSetup.LineFrequency
        .ProbeSetting = testSetup.Probe.Id
      End With
      Dim test As New ClsTest(refs)
      If test.EccenCurrentCapture(atd) = False Then
        Debug.Warning("EccenCurrentCapture returned false")
        Return atd
      End If
      calcLog.SetupCalculationLog(atd)
      SetTestTimeOnAtdToNow(atd)
      Dim eccen As New belmemex.emax.calculations.Eccen(refs, atd)
      If eccen.CalcSpectrum(True, False, False, False, Nothing) = False Then
        Debug.Warning("CalcSpectrum returned false")
        Return atd
      End If
      SetDefaultValues(atd)
      calcLog.SetupCalculationLog(atd.com.m_TestName & " Graph")
      Return atd

    Catch ex As Exception
      Debug.DisplayError(ex, "in EmaxInterface.RunEccenTest")
      Throw
    End Try
  End Function

  ''' <summary>
  ''' DC current analysis reuses the rotor-evaluation section, capture and calculation with mode 2
  ''' rather than a section of its own.
  ''' </summary>
  Public Function DCCurrentAnalysis(ByRef testSetup As DCCurrentAnalysisTestSetup) As ActiveTestData
    Try
      Dim atd As ActiveTestData = CreateAtdWithCommonProperties(testSetup)
      atd.RotEval.CarrierFreq = testSetup.CarrierFrequency
      atd.RotEval.CurrentTransformer = testSetup.CurrentTransformerScale
      atd.RotEval.ProbeSetting = testSetup.Probe.Id
      Dim test As New ClsTest(refs)
      'run as a rotor eval
      If test.RotEvalCurrentCapture(atd, 2) = False Then
        Debug.Warning("RotEvalCurrentCapture returned false")
        Return atd
      End If
      calcLog.SetupCalculationLog(atd)
      SetTestTimeOnAtdToNow(atd)
      Dim rotEval As New belmemex.emax.calculations.RotEval(refs, atd)
      If rotEval.CalcSpectrum(True, False, 2) = False Then
        Debug.Warning("CalcSpectrum returned false")
        Return atd
      End If
      SetDefaultValues(atd)
      ' The graph log uses the fixed title "DC Current Test Graphs" rather than the test name.
      calcLog.SetupCalculationLog("DC Current Test Graphs")
      Return atd
    Catch ex As Exception
      Debug.DisplayError(ex, "")
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Drive input test. It fills atd.power like Power but sets no tech type id or MTAP info, and it
  ''' uses mode 1 with a fixed graph log title.
  ''' </summary>
  Public Function DriveInput(ByVal testSetup As DriveInputTestSetup) As ActiveTestData
    Try
      Dim atd As ActiveTestData = CreateAtdWithCommonProperties(testSetup)
      With atd.power
        .CarrierFreq = testSetup.LineFrequency
        .CurrentTransformer = testSetup.CurrentTransformerScale
        .PotentialTransformer = testSetup.PotentialTransformerScale
        .ProbeSetting = testSetup.Probe.Id
        .PhaseRotationSeq = testSetup.PhaseSequence
        .PhaseConfiguration = testSetup.PhaseConfiguration
        .MissingCurrents = testSetup.MissingCurrent
        .PhaseAngle = testSetup.PhaseAngle
      End With
      ' Checks the setup's probe id directly, with an untranslated message, after the power
      ' section is already filled.
      If testSetup.Probe.Id = -1 Then Throw New Exception("Probe not selected")
      ' Delta configuration gives a non-wye connection; every other configuration counts as wye.
      If atd.power.PhaseConfiguration = PhaseConfiguration.Delta Then
        atd.com.WyeConnection = False
      Else
        atd.com.WyeConnection = True
      End If

      Dim test As New ClsTest(refs)
      If test.PowerCapture(atd, 1) = False Then
        Debug.Warning("Returning false from DriveInput PowerCapture")
        Return atd
      End If
      calcLog.SetupCalculationLog(atd)
      SetTestTimeOnAtdToNow(atd)
      Dim power As New belmemex.emax.calculations.Power(refs, atd)
      If power.CalcPower(True, 1) = False Then
        Debug.Warning("Returning false from DriveInput CalcPower")
        Return atd
      End If
      SetDefaultValues(atd)
      calcLog.SetupCalculationLog("DC Drive Input Graphs")
      Return atd
    Catch ex As Exception
      Debug.DisplayError(ex, "")
      Throw
    End Try
  End Function

  ''' <summary>
  ''' DC inrush test. It sets no potential transformer, phase settings or capture type, and passes
  ''' mode 2 to the capture and CalcSpectrum.
  ''' </summary>
  Public Function DCInRush(ByVal testSetup As DCInRushTestSetup) As ActiveTestData
    Try
      Dim atd As ActiveTestData = CreateAtdWithCommonProperties(testSetup)
      With atd.inrush
        .TriggerCurrent = testSetup.GetTriggerFactor()
        .CarrierFreq = testSetup.CarrierFrequency
        .CurrentTransformer = testSetup.CurrentTransformerScale
        .Channel = testSetup.TriggerChannel()
        .TriggerType = testSetup.TriggerType()
        .PreTriggerLengthIndex = testSetup.PreTriggerLength
        .ProbeSetting = testSetup.Probe.Id
        .CaptureLength = testSetup.CaptureLength
      End With
      calcLog.SetupCalculationLog(atd)
      SetupMtapInfo(atd, testSetup.UseMtap2Voltage)
      Dim test As New ClsTest(refs)
      If test.InRushCapture(atd, 2) = False Then
        Debug.Warning("Returning false from inrush capture")
        Return atd
      End If
      SetTestTimeOnAtdToNow(atd)
      Dim inrush As New belmemex.emax.calculations.InRush(refs, atd)
      If inrush.CalcSpectrum(False, 2, False, Nothing, False) = False Then
        Debug.Warning("Returning false from inrush CalcSpectrum")
        Return atd
      End If
      SetDefaultValues(atd)
      calcLog.SetupCalculationLog("DC Inrush Graphs")
      Return atd
    Catch ex As Exception
      Debug.DisplayError(ex, "")
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Reads the clock once in UTC so both stored values describe the same instant. The stored test
  ''' time is formatted according to the record's test type, and the display time gets its own
  ''' formatting.
  ''' </summary>
  Private Sub SetTestTimeOnAtdToNow(ByRef atd As ActiveTestData)
    Dim timeNow As DateTime = Now.ToUniversalTime
    atd.com.m_GMTTestDateTime = Global.belmemex.util.General.convertTestDateTime(timeNow, atd.com.m_TestTypeId)
    atd.com.m_GMTDisplayTestDateTime = ConvertAndFormatDisplayDateTime(timeNow)
  End Sub

  ''' <summary>
  ''' Builds a fresh record for one run from the shared references and the setup. It sets the test
  ''' type, the name (twice), TEST mode and the setup dataset, and marks the test unsaved. The data
  ''' template comes from Pdo, keyed by test type, asset section type and the asset's UUID and org
  ''' site.
  ''' </summary>
  Private Function CreateAtdWithCommonProperties(testSetup As ITestSetup) As ActiveTestData
    Dim atd As New ActiveTestData
    atd.setUiRef(refs.UI)
    atd.assemblyLocation = refs.Location
    atd.setpdoRef(refs.Pdo)
    atd.com.m_TestTypeId = testSetup.TestType
    atd.com.m_TestName = testSetup.TestName
    atd.com.controlDefTestName = testSetup.TestName
    atd.com.m_Mode = Mode.TEST
    atd.com.dsTestSetup = testSetup.TestSetupDS
    ' Test type and asset section type are converted to Integer because the template lookup takes
    ' numeric ids.
    atd.com.m_TestDataTemplate = refs.Pdo.getBelmeMexTestTemplate(CType(testSetup.TestType, Integer), CType(testSetup.AssetSectionType, Integer), testSetup.SelectionIdentification.AssetUUID, testSetup.SelectionIdentification.AssetOrgSite)
    atd.com.m_IsTestSaved = False
    Dim atdRetriever As New ATDRetriever(refs)
    ' Fills the common active data. The location lookup below reads m_BelmemexAssetSectionId,
    ' which this method never sets itself, so it must run after this call.
    atdRetriever.GetCommonActiveData(atd, Nothing, False)
    ' The filter quotes both ids as strings, so test type 3 and section 12 give "test_type_id =
    ' '3' and belmemex_as_sect_id = '12'". Only the first matching row is used, and no match leaves
    ' the location id at 0.
    Dim rows As DataRow() = testSetup.TestSetupDS.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
    If rows.Length > 0 Then
      atd.com.m_testLocItemID = rows(0).Item("test_loc_item_id")
    Else
      atd.com.m_testLocItemID = 0
    End If
    Return atd
  End Function
End Class
