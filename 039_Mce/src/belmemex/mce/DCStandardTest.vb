' Runs the DC standard test on one winding section through the tester object passed in as mceRun.
' Two passes of lead checks surround the capacitance, lead-to-lead resistance, magnetic discharge
' and inductance steps, and resistance to ground through ResistanceCalculator comes last. Each
' capture call returns 1 on success; ReportReading turns that into TestSuccess, runs CheckValues
' over the reading and sends the TestResult to the window through the shared TestStatusUpdater.
' RunTest must run before the single-step methods, because it sets the data store, tester object
' and value checker they use. SaveTest then writes the stored readings, adding the PI data when
' the store asks for it.
Imports belmemex.util
Imports belmemex.util.General

Namespace belmemex.mce
Public Class DCStandardTest
    Inherits MceTestType

    ''' <summary>
    ''' Shared with MceTest through TestEvents; status lines, progress values and reported results
    ''' go through it.
    ''' </summary>
    Private _teststatus As New TestStatusUpdater
    Private _data As MceTestDataStore
    Private _refs As ReferenceObjects
    Private _mceRun As Object
    Private _valueChecker As CheckValues
    ''' <summary>
    ''' 0 on the first lead-check pass and 1 on the second; it is handed to LeadChecker.TestLead
    ''' with each lead.
    ''' </summary>
    Private _leadCheckPass As Integer

    Public Sub New(ByRef references As ReferenceObjects)
        _refs = references
        _valueChecker = New CheckValues(_data, _refs)
    End Sub

    ''' <summary>
    ''' Converts a Celsius text to Fahrenheit only when the SpecialTempDisplay preference is 1. Any
    ''' other setting, a preference that cannot be read, or a text that is not a number returns the
    ''' input unchanged.
    ''' </summary>
    Private Function getPreferredTemperatureValue(temp_val As String) As String
        Dim updated_temp_val As String = temp_val
        Try
            Select Case CInt(Int(_refs.UI.SystemPreferences.SystemPrefs(0).SpecialTempDisplay))
                Case 1
                    updated_temp_val = ConvertCelsiusToFahrenheit(Convert.ToDouble(updated_temp_val)).ToString
                Case Else

            End Select
        Catch ex As Exception
            updated_temp_val = temp_val
        End Try
        Return updated_temp_val
    End Function

    ''' <summary>
    ''' The DC standard test of one section: the lead checks (field sections use leads 1, 3 and 4,
    ''' the armature 1, 2 and 4), the capacitance to ground and the resistance and inductance
    ''' between the winding's two leads with a magnetic discharge between them, the lead checks
    ''' again (the window's second lead rows), then the resistance to ground (with PI when the
    ''' charge time asks for it). The result is the last step's; it fails at the first step that fails.
    ''' </summary>
    Public Overrides Function RunTest(ByRef data As MceTestDataStore, ByRef mceRun As Object) As TestResult
        _data = data
        _mceRun = mceRun
        ' Rebuilds the checker so it works on this run's data store.
        _valueChecker = New CheckValues(_data, _refs)
        ' Sections 4 and 20 take the armature path; every other section id takes the field path.
        Dim isComboFieldTest As Boolean = Not (data.BelmemexAssetSectionId = 4 OrElse data.BelmemexAssetSectionId = 20)
        Dim leadChecker As New LeadChecker(mceRun, data)
        _teststatus.TestStatusUpdate(MultiLang.Translate("Checking Leads"))
        ' One shared failure result is returned for either lead-check pass; its TestSuccess is
        ' cleared up front.
        Dim failed As New TestResult(Me, MultiLang.Translate("Lead Check"), "LeadCheck", 1, 4, Nothing, "", MultiLang.Translate("Lead check failed"), data.BelmemexAssetSectionId)
        failed.TestSuccess = False
        _leadCheckPass = 0
        If Not TestAllLeads(mceRun, leadChecker, isComboFieldTest) OrElse UserHasStoppedTest(data, mceRun) Then Return failed
        Dim secondLead As Integer = If(isComboFieldTest, 3, 2)
        ' Each step runs only if the one before succeeded and the user has not stopped, so
        ' measured holds the last step that ran. A discharge cut short by a stop skips the
        ' inductance and returns the resistance result.
        Dim measured As TestResult = TestCapToGnd(1)
        If measured.TestSuccess AndAlso Not UserHasStoppedTest(data, mceRun) Then measured = TestResisLeadToLead(1, secondLead)
        If measured.TestSuccess AndAlso Not UserHasStoppedTest(data, mceRun) AndAlso MagneticDischarge() Then measured = TestIndLeadToLead(1, secondLead)
        If Not measured.TestSuccess OrElse UserHasStoppedTest(data, mceRun) Then Return measured
        ' Marks the second lead-check pass before the leads are checked again after the discharge.
        _leadCheckPass = 1
        If Not TestAllLeads(mceRun, leadChecker, isComboFieldTest) OrElse UserHasStoppedTest(data, mceRun) Then Return failed
        ' Half of the overall progress is reached before the resistance to ground.
        _teststatus.UpdateTestProgressChanged(50)
        Dim calculator As New ResistanceCalculator(data, _refs, mceRun, _teststatus)
        Dim resistanceOk As Boolean = calculator.TestResisToGnd(1)
        Dim result As New TestResult(Me, MultiLang.Translate("Resistance to Ground"), "ResToGnd", 1, 4, data.CorrRes, MultiLang.Translate("Mohm"), data.StatusMessage, data.BelmemexAssetSectionId)
        ' Success needs both the calculator's result and no user stop; the reported value is the
        ' corrected resistance in data.CorrRes.
        result.TestSuccess = resistanceOk AndAlso Not data.UserStopTest
        Return result
    End Function

    ''' <summary>The capacitance of the winding (tester lead lead_one) to ground.</summary>
    Public Function TestCapToGnd(ByVal lead_one As Integer) As TestResult
        Dim value As Single
        Dim quality As Short
        Dim message As String = ""
        ' The tester fills value, quality and message by reference, and a return of 1 means the
        ' capture completed. The value is stored in the data store even when it did not complete.
        Dim done As Boolean = _mceRun.CaptureCapToGND(_data.CalValue, CShort(lead_one), value, quality, _data.Location, message, _data.isPractice) = 1
        _data.Cap = value
        Dim result As New TestResult(Me, MultiLang.Translate(If(_data.BelmemexAssetSectionId = 4, "Cap. Lead 1 to Gnd", "Cap. Lead 4 to Gnd")), "CapToGnd", lead_one, 4, value, MultiLang.Translate("pF"), message, _data.BelmemexAssetSectionId)
        Return ReportReading(result, done, _data.CapDataStatus, _data.belmemex_mloc_over_id_Cap, _data.belmemex_mloc_type_id_Cap, value)
    End Function

    ''' <summary>
    ''' The resistance between the winding's leads (tester leads lead_one and lead_two: 12 on the
    ''' armature, 13 on the field), kept as the section's lead 1 to 2 reading, and corrected to the
    ''' winding's reference temperature.
    ''' </summary>
    Public Function TestResisLeadToLead(ByVal lead_one As Integer, ByVal lead_two As Integer) As TestResult
        Dim value As Single
        Dim quality As Short
        Dim message As String = ""
        ' The two tester leads are packed into one short, tens digit first, so leads 1 and 3 give
        ' 13; the scale values are passed from the data store.
        Dim done As Boolean = _mceRun.CaptureResPhToPh(_data.CalValue, 0S, CShort(lead_one * 10 + lead_two), _data.ScaleFactor, _data.InitialScale, _data.ActualScale, value, quality, _data.Location, message, _data.isPractice) = 1
        _data.ResisVals(0) = value
        ' The correction writes data.CorrRes12 from the raw reading, ambient temperature and
        ' section. That corrected value gets its own over-range check without a TestResult, so a
        ' limit hit can replace CorrRes12 with the limit's plot value.
        ResistanceCalculations.CalculateResPhToPhCorrected(_data.ResisVals(0), _data.CorrRes12, _data.AmbTemp, _data.BelmemexAssetSectionId)
        If done Then _valueChecker.CheckValue(_data.CorrRes12DataStatus, _data.belmemex_mloc_over_id_CorrRes12, _data.belmemex_mloc_type_id_CorrRes12, _data.CorrRes12)
        Dim result As New TestResult(Me, MultiLang.Translate(If(_data.BelmemexAssetSectionId = 4, "Res. Lead 1 to Lead 2", "Res. Lead 4 to Lead 3")), "ResPhToPh", lead_one, lead_two, value, MultiLang.Translate("ohms"), message, _data.BelmemexAssetSectionId)
        ' The raw reading is then reported and checked in slot 0 of the lead-to-lead arrays.
        Return ReportReading(result, done, _data.ResValsDataStatus(0), _data.belmemex_mloc_over_id_ResPHtoPH(0), _data.belmemex_mloc_type_id_ResPHtoPH(0), value)
    End Function

    ''' <summary>The inductance between the winding's leads at the test frequency, from their resistance read before it.</summary>
    Public Function TestIndLeadToLead(ByVal lead_one As Integer, ByVal lead_two As Integer) As TestResult
        Dim value As Single
        Dim quality As Short
        Dim message As String = ""
        Dim frequency As Short = CShort(_data.TestFreq)
        ' The resistance just stored in slot 0 goes in with the frequency, so this step depends on
        ' TestResisLeadToLead running first.
        Dim done As Boolean = _mceRun.CaptureIndPhToPh(_data.CalValue, _data.ResisVals(0), CShort(lead_one * 10 + lead_two), frequency, value, quality, _data.Location, message, _data.isPractice) = 1
        _data.IndVals(0) = value
        Dim result As New TestResult(Me, MultiLang.Translate(If(_data.BelmemexAssetSectionId = 4, "Ind. Lead 1 to Lead 2", "Ind. Lead 4 to Lead 3")), "IndPhToPh", lead_one, lead_two, value, MultiLang.Translate("mH"), message, _data.BelmemexAssetSectionId)
        ' Inductance limits are picked by test frequency: TestFreq is passed as the reference
        ' value with is_ref True.
        Return ReportReading(result, done, _data.IndValsDataStatus(0), _data.belmemex_mloc_over_id_IndPHtoPH(0), _data.belmemex_mloc_type_id_IndPHtoPH(0), value, _data.TestFreq, True)
    End Function

    ''' <summary>
    ''' The magnetic field discharge between the resistance and the inductance, as the classic DC
    ''' standard test runs it: the tester's supply short held 10 s, twice. False when the user stops.
    ''' </summary>
    Private Function MagneticDischarge() As Boolean
        For discharge As Integer = 1 To 2
            _teststatus.TestStatusUpdate(MultiLang.Translate("Magnetic Field Discharge - 10 Seconds"))
            _mceRun.SupplyShort(_data.Location, _data.isPractice)
            ' Twenty 500 ms pauses make up each 10 s hold, so a stop is noticed within about half
            ' a second and the remaining rounds are skipped.
            For i As Integer = 1 To 20
                ClsUtil.pause(500)
                If _data.UserStopTest Then Return False
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' A reading taken (done) is checked against its over-range limits and alarms (its data status,
    ''' its text and colour on the result); the result goes to the window either way.
    ''' </summary>
    Private Function ReportReading(ByVal result As TestResult, ByVal done As Boolean, ByRef data_status As Integer, ByRef over_id As Integer, ByVal mloc_type_id As Integer, ByVal value As Single, Optional ByVal ref_value As Single = 0, Optional ByVal is_ref As Boolean = False) As TestResult
        ' A capture that did not complete is reported as failed, with no limit or alarm check.
        result.TestSuccess = done
        ' Row 0 and IsRow True make CheckValue copy its display text onto result. LCStatus 0
        ' forces the over-range lookup, tech type 1 is fixed, and the status and over id are
        ' written back to the caller's data-store fields by reference.
        If done Then _valueChecker.CheckValue(data_status, over_id, mloc_type_id, value, 0, True, ref_value, is_ref, "", 0, 1, result)
        _teststatus.ReportTestResult(result)
        Return result
    End Function

    Public Overloads Overrides Property TestEvents() As TestStatusUpdater
        Get
            Return _teststatus
        End Get
        Set(value As TestStatusUpdater)
            _teststatus = value
        End Set
    End Property

    Public Overloads Overrides Function SaveTest(ByRef references As ReferenceObjects) As Boolean
        Dim saved As Boolean
        Dim mcedata As New ClsSaveMCEData(_refs)
        ' The saver reads the readings from this run's data store, so SaveTest needs RunTest to
        ' have set _data.
        mcedata.setParentForm = _data
        saved = mcedata.SaveStandardTest()
        ' When the store asks for PI, the returned flag is the PI save's result.
        If _data.DoPiTest Then
            saved = mcedata.SavePIDATest(_data.TestResults, _data.TestsCompleted, Nothing)
        End If

        Return saved
    End Function

    ''' <summary>
    ''' Sets LCStatus to 1 when any entry of DataStatus is nonzero, and to 0 otherwise, including
    ''' for an empty array.
    ''' </summary>
    Private Sub UpdateLCStatus(ByRef LCStatus As Integer, ByVal DataStatus() As Integer)
        Dim FullyValid As Boolean = True
        For DSIndex As Integer = 0 To DataStatus.Length - 1
            If DataStatus(DSIndex) Then
                FullyValid = False
            End If
        Next
        If FullyValid Then
            LCStatus = 0
        Else
            LCStatus = 1
        End If
    End Sub

    Public Function TestAllLeads(ByRef mceRun As Object, ByRef leadChecker As LeadChecker, isComboFieldTest As Boolean) As Boolean
        ' Leads are tested in a fixed order and the first failure ends the pass; leads not yet
        ' reached are not tested or reported.
        If isComboFieldTest Then
            If Not TestAllLeadsHelper(mceRun, leadChecker, 1).TestSuccess Then
                Return False
            End If
            If Not TestAllLeadsHelper(mceRun, leadChecker, 3).TestSuccess Then
                Return False
            End If
            If Not TestAllLeadsHelper(mceRun, leadChecker, 4).TestSuccess Then
                Return False
            End If
        Else
            If Not TestAllLeadsHelper(mceRun, leadChecker, 1).TestSuccess Then
                Return False
            End If
            If Not TestAllLeadsHelper(mceRun, leadChecker, 2).TestSuccess Then
                Return False
            End If
            If Not TestAllLeadsHelper(mceRun, leadChecker, 4).TestSuccess Then
                Return False
            End If
        End If

        Return True
    End Function

    Private Function TestAllLeadsHelper(ByRef mceRun As Object, ByRef leadChecker As LeadChecker, currentLead As Integer) As TestResult
        Dim result As TestResult = Nothing
        ' Announces the lead before the stop check, so the label shows even when the test was
        ' stopped.
        TestEvents.SubTestStatusUpdate(MultiLang.TranslateFormat("Testing Lead {0}", currentLead))
        If _data.UserStopTest Then
            mceRun.CloseCommport(_data.isPractice)
            result.TestSuccess = False
            Return result
        Else
            ' Each lead result is tagged with the section and reported with a PASSED or FAILED
            ' display before its success is looked at.
            result = leadChecker.TestLead(currentLead, _leadCheckPass)
            result.AssetSectionId = _data.BelmemexAssetSectionId
            LeadCheckTestResultEventHandler(result)
            If Not result.TestSuccess Then
                Return result
            End If
            ' Sub-progress is 33 per lead number: lead 1 gives 33 and lead 3 gives 99.
            TestEvents.UpdateSubTestProgressChanged(33 * currentLead)
            Return result
        End If
    End Function

    ''' <summary>
    ''' Sends the lead's status message, attaches a white PASSED or a red FAILED display, and
    ''' reports the result to the window.
    ''' </summary>
    Public Sub LeadCheckTestResultEventHandler(result As TestResult)
        _teststatus.TestStatusUpdate(result.StatusMessage)
        If result.TestSuccess Then
            result.AlertAlarm = New AlarmDisplay(MultiLang.Translate("PASSED"), Color.White.ToArgb)
        Else
            result.AlertAlarm = New AlarmDisplay(MultiLang.Translate("FAILED"), Color.Red.ToArgb)
        End If
        _teststatus.ReportTestResult(result)
    End Sub

    ''' <summary>
    ''' On a stop, the tester's comm port is closed before True is returned, so callers can simply
    ''' return.
    ''' </summary>
    Private Function UserHasStoppedTest(ByRef data As MceTestDataStore, ByRef mceRun As Object) As Boolean
        If data.UserStopTest Then
            mceRun.CloseCommport(data.isPractice)
            UserHasStoppedTest = data.UserStopTest
        Else
            Return False
        End If
    End Function
End Class
End Namespace
