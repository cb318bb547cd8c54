Imports belmemex.util

Namespace belmemex.mce

''' <summary>A lead check of one lead through the tester (LeadCheck against the calibration values).</summary>
Partial Public Class LeadChecker

    ''' <summary>
    ''' Checks lead lead_number: the tester's LeadCheck gives its impedance and quality; the lead
    ''' passes with a good reading (done, quality good) not above the tester's maximum lead check
    ''' impedance. The result is raised as LeadTestResult and returned.
    ''' </summary>
    Public Function TestLead(ByVal lead_number As Integer, ByVal tag As Object) As TestResult
        Dim value As Single = 0
        Dim quality As Short = 0
        Dim message As String = ""
        Dim calibration() As Single = _data.CalValue
        Dim lead As Short = CShort(lead_number)
        Dim location As String = _data.Location
        Dim isPractice As Boolean = _data.isPractice
        Dim tester As ZenroLin.IMCERun = TryCast(_mceRun, ZenroLin.IMCERun)
        Dim status As Short
        If tester IsNot Nothing Then
            status = tester.LeadCheck(calibration, lead, value, quality, location, message, isPractice, ZenroLin.eLeadCheckMode.Normal)
        Else
            status = _mceRun.LeadCheck(calibration, lead, value, quality, location, message, isPractice, ZenroLin.eLeadCheckMode.Normal)
        End If
        Dim passed As Boolean = (status = eCaptureStatus.Complete AndAlso quality = eDataQuality.Good)
        If passed Then
            Try
                Dim maximum As Single = If(tester IsNot Nothing, tester.MaximumLeadCheckImpedance, CSng(_mceRun.MaximumLeadCheckImpedance))
                If maximum > 0 AndAlso value > maximum Then passed = False
            Catch ex As Exception
            End Try
        End If
        Dim result As New TestResult(Me, GetTestPerformedName(lead_number), "LeadCheck", lead_number, lead_number, value, MultiLang.Translate("ohms"),
                                     If(passed, MultiLang.TranslateFormat("Lead {0} connected", lead_number), MultiLang.TranslateFormat("Lead {0} not connected", lead_number)),
                                     _data.BelmemexAssetSectionId)
        result.TestSuccess = passed
        result.isLeadCheck = True
        result.Tag = tag
        RaiseEvent LeadTestResult(result)
        Return result
    End Function

End Class

Partial Public Class MceTest

    ''' <summary>The run's settings that do not change between tests: practice mode, tester folder and calibration values.</summary>
    Private Sub RunInitialTestSetup()
        data.isPractice = refs.UI.ActiveSelection.isPractice
        data.PauseIsOn = Not data.isPractice
        If String.IsNullOrEmpty(data.Location) Then data.Location = refs.Location
        ClsUtil.GetCalValues(data.Location, data.CalValue, refs.UI.ActiveSelection.hardWare.ZNumber)
        _actualTestTypeId = data.TestTypeId
    End Sub

    ''' <summary>The tester's own start of a test: its pre-test logic, its test log entry and its power-on.</summary>
    Protected Sub RunPreTestLogic()
        data.UserStopTest = False
        MCERun.RunPreTestLogic()
        MCERun.StartTest(data.Location, data.AssetUUID, data.TestName, data.AssetName, "", "", "")
        ' The tester's low voltage on before the lead checks, as the standard test's run powers it on (1: on).
        Dim unit As Short = CShort(data.UnitID)
        data.LowVoltOn = (MCERun.MCEPowerOn(1, unit, data.Location, data.isPractice) = 1)
        data.UnitID = unit
    End Sub

End Class

Partial Public Class ResistanceCalculator

    ''' <summary>
    ''' The resistance to ground corrected to 40 °C (ResistanceCalculations) with its alarm: the
    ''' reading's corrected value and data status go to the data store and the result's text.
    ''' </summary>
    Public Sub GetResCorrected(ByRef reading As TestResult)
        Dim location As String = _data.Location
        ResistanceCalculations.CalculateResToGNDCorrected(_data.Res, _data.CorrRes, _data.AmbTemp, location, _data.isPractice)
        _data.ResDataStatus = 0
        _data.CorrResDataStatus = 0
        Dim text As String = ""
        Dim color As Integer = 0
        Dim lc As Integer = 0
        Dim alarm As AlarmDisplay = _alarmDisplay.AddAlertAlarm(_data, _data.CorrRes, _data.belmemex_mloc_over_id_CorrRes, text, color, _data.CorrResDataStatus, _data.belmemex_mloc_type_id_CorrRes, lc)
        If reading IsNot Nothing Then
            reading.n = text
            reading.AlertAlarm = alarm
        End If
    End Sub

End Class

Partial Public Class ResistanceReader

    ''' <summary>Ramps the high-voltage supply to voltage (SetUISOWithRamping); reports and stops on failure.</summary>
    Private Function SetUISOWithRamping(ByVal voltage As Integer, Optional ByVal isPractice As Boolean = False) As Boolean
        Dim result As Integer = MceRun.SetUISOWithRamping(CShort(voltage), data.Location, isPractice)
        If result <> 1 Then
            TestStartError(Translate("Unable To Set Supply Voltage"))
            internalNoDischarge(isPractice)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The tester's check that the supply holds voltage within tolerance: the quality must come back
    ''' as "high voltage on" (HVPowerToleranceCheck); reports and stops otherwise.
    ''' </summary>
    Private Function RunHighVoltageToleranceCheck(ByVal voltage As Integer, Optional ByVal isPractice As Boolean = False) As Boolean
        Dim quality As Short = 0
        Dim result As Integer = MceRun.HVPowerToleranceCheck(CShort(voltage), quality, data.Location, isPractice)
        If result <> 1 OrElse quality <> eDataQuality.HVON_NO_RDGS Then
            TestStartError(Translate("Unable To Set Supply Voltage"))
            internalNoDischarge(isPractice)
            Return False
        End If
        Return True
    End Function

End Class

End Namespace
