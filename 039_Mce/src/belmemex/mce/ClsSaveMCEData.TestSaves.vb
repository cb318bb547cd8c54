Imports belmemex.util

Namespace belmemex.mce
''' <summary>
''' The saves of each MCE test: the test's template from the data layer (getBelmeMexTestTemplate for
''' its test type, section and asset), filled by the Fill* steps from the test form (PForm), then
''' written as a new test (createTest) and the asset's test history refreshed.
''' </summary>
Partial Public Class ClsSaveMCEData

    ''' <summary>Takes the test's identity from PForm's properties named prefix + AssetSiteId, AssetUUID, ...</summary>
    Private Sub LoadTestIdentity(ByVal prefix As String)
        _AssetSiteId = CStr(FormValue(prefix & "AssetSiteId", UI.activeSelection.asset.asset_org_site))
        _AssetUUID = CStr(FormValue(prefix & "AssetUUID", UI.activeSelection.asset.asset_UUID))
        _GMTTestDateTime = CStr(FormValue(prefix & "GMTDateTime", ""))
        _BelmemexAssetSectionId = CInt(FormValue(prefix & "BelmemexAssetSectionId", UI.activeSelection.test.belmemex_as_sect_id))
        _BelmemexTechClassName = CStr(FormValue(prefix & "BelmemexTechClassName", "MCE"))
        _BelmemexTechClassId = CInt(FormValue(prefix & "BelmemexTechClassId", 1))
        _TestTypeId = CInt(FormValue(prefix & "TestTypeId", UI.activeSelection.test.test_type_id))
        _unitID = CStr(FormValue(prefix & "UnitID", 0))
        _isBaseline = CBool(FormValue(prefix & "IsBaseline", False))
        _agentName = CStr(FormValue(prefix & "AgentName", UI.activeSelection.agent.agent_name))
        _testLocItemID = CInt(FormValue(prefix & "TestLocItemID", FormValue("GetTestLocID", 0)))
        If _GMTTestDateTime = "" Then _GMTTestDateTime = Global.belmemex.util.General.convertTestDateTime(Now.ToUniversalTime, _TestTypeId)
    End Sub

    ''' <summary>PForm's property of that name; default_value when the form has none.</summary>
    Private Function FormValue(ByVal name As String, ByVal default_value As Object) As Object
        Try
            Dim value As Object = CallByName(PForm, name, CallType.Get)
            If value Is Nothing OrElse IsDBNull(value) Then Return default_value
            Return value
        Catch ex As Exception
            Return default_value
        End Try
    End Function

    ''' <summary>The empty test data of the test being saved (its template from the data layer).</summary>
    Private Function GetTemplate(ByVal test_type_id As Integer) As DataSet
        Dim template As DataSet = PdO.getBelmeMexTestTemplate(CStr(test_type_id), CStr(_BelmemexAssetSectionId), _AssetUUID, _AssetSiteId)
        If template Is Nothing OrElse Not template.Tables.Contains("belmemex_test_event") OrElse template.Tables("belmemex_test_event").Rows.Count = 0 Then
            Throw New InvalidOperationException(MultiLang.TranslateFormat("No test template for test type {0}.", test_type_id))
        End If
        Return template
    End Function

    Private Function WriteTest(ByVal template As DataSet) As Boolean
        ' The signed-in agent who took the test, on its test event.
        template.Tables("belmemex_test_event").Rows(0)("agent_uuid") = UI.activeSelection.agent.agent_uuid
        template.Tables("belmemex_test_event").Rows(0)("org_agent_site") = UI.activeSelection.agent.agent_org_site
        ' The readings (belmemex_sp_raw_data.raw_data, Single()) are written by the data layer in their stored form.
        PdO.createTest(template, Nothing, False, True, 1, True, UI.activeSelection.agent.agent_org_site)
        RefreshTestHistory(_AssetUUID)
        Return True
    End Function

    ''' <summary>Saves the standard test (AC, DC, synchronous, resistor bank) of PForm (its Standard* values).</summary>
    Public Function SaveStandardTest() As Boolean
        Try
            LoadTestIdentity("Standard")
            Dim template As DataSet = GetTemplate(_TestTypeId)
            FillTestEventData(template)
            FillGMTEvent(template)
            FillStandardCurrentTestEventNumData(template)
            FillStandardCurrentScalarData(template)
            Return WriteTest(template)
        Catch ex As Exception
            Debug.DisplayError(ex, "SaveStandardTest")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves the PI/DA test (test type 2) of PForm (its PIDA* values): test_results(0, i) holds the
    ''' raw reading i (every 5 s), tests_completed how many there are.
    ''' </summary>
    Public Function SavePIDATest(ByVal test_results(,) As Single, ByVal tests_completed As Integer, Optional ByVal unused As Object = Nothing) As Boolean
        Try
            LoadTestIdentity("PIDA")
            _TestTypeId = ZenroLin.BelmemexTestTypes.PI
            Dim raw(Math.Max(tests_completed, 1) - 1) As Single
            For i As Integer = 0 To Math.Min(tests_completed, test_results.GetLength(1)) - 1
                raw(i) = test_results(0, i)
            Next
            Dim template As DataSet = GetTemplate(_TestTypeId)
            FillTestEventData(template)
            FillGMTEvent(template)
            FillPIDACurrentTestEventNumData(template, 71, 89, tests_completed)
            FillPIDACurrentDynamicData(template, raw, tests_completed)
            FillPIDACurrentScalarData(template)
            Return WriteTest(template)
        Catch ex As Exception
            Debug.DisplayError(ex, "SavePIDATest")
            Return False
        End Try
    End Function

    ''' <summary>Saves the bar-to-bar test of PForm: the resistance of each bar tested (test_values(i) where tested(i)).</summary>
    Public Function SaveBARTest(ByVal test_values() As Single, ByVal tested() As Boolean, ByVal max_row As Integer) As Boolean
        Try
            LoadTestIdentity("Bar")
            Dim bars As New List(Of Single)
            Dim values As New List(Of Single)
            For i As Integer = 0 To Math.Min(max_row, test_values.Length) - 1
                If i < tested.Length AndAlso tested(i) Then
                    bars.Add(i + 1)
                    values.Add(test_values(i))
                End If
            Next
            Dim span As Integer = CInt(FormValue("BarSpanValue", FormValue("SpanValue", 1)))
            Dim template As DataSet = GetTemplate(_TestTypeId)
            FillTestEventData(template)
            FillGMTEvent(template)
            FillBarCurrentTestEventNumData(template, span)
            FillBarCurrentDynamicData(template, bars.ToArray, values.ToArray, values.Count, max_row, span)
            Return WriteTest(template)
        Catch ex As Exception
            Debug.DisplayError(ex, "SaveBARTest")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves the RIC test of the form: phase_values(0..2, i) the inductances 1-2, 1-3, 2-3 and (3, i)
    ''' the imbalance at angle step i, for the steps tested.
    ''' </summary>
    Public Function SaveRICTest(ByVal phase_values(,) As Single, ByVal angles_tested() As Boolean, ByVal max_row As Integer, ByVal form As Object) As Boolean
        Try
            If form IsNot Nothing Then PForm = form
            LoadTestIdentity("RIC")
            Dim increment As Single = CSng(FormValue("RICDefRICIncrement", 1))
            Dim r12 As New List(Of Single), r13 As New List(Of Single), r23 As New List(Of Single), imbalance As New List(Of Single), angle As New List(Of Single)
            For i As Integer = 0 To Math.Min(max_row, phase_values.GetLength(1)) - 1
                If i < angles_tested.Length AndAlso angles_tested(i) Then
                    r12.Add(phase_values(0, i))
                    r13.Add(phase_values(1, i))
                    r23.Add(phase_values(2, i))
                    imbalance.Add(If(phase_values.GetLength(0) > 3, phase_values(3, i), 0))
                    angle.Add(i * increment)
                End If
            Next
            Dim template As DataSet = GetTemplate(_TestTypeId)
            FillTestEventData(template)
            FillGMTEvent(template)
            FillRICCurrentTestEventNumData(template, increment, max_row)
            FillRICCurrentDynamicData(template, r12.ToArray, r13.ToArray, r23.ToArray, imbalance.ToArray, angle.ToArray, r12.Count, max_row, increment)
            FillRICCurrentScalarData(template, max_row, CInt(increment))
            Return WriteTest(template)
        Catch ex As Exception
            Debug.DisplayError(ex, "SaveRICTest")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves the step voltage test of PForm: test_results(0, i) the voltage and (1, i) the current of
    ''' step reading i. As the step voltage viewer reads it back (MCEGraphing.GraphStepVoltageHistory):
    ''' the start, reached and increment voltages under types 71, 72 and 83, the current at each
    ''' voltage step (its last reading) under type 14 and the current of every reading under type 12.
    ''' </summary>
    Public Function SaveStepVoltageTest(ByVal test_results(,) As Single, ByVal tests_completed As Integer) As Boolean
        Try
            LoadTestIdentity("Step")
            _TestTypeId = ZenroLin.BelmemexTestTypes.AC_SV
            Dim stepAmps As New List(Of Single)
            Dim amps(Math.Max(tests_completed, 1) - 1) As Single
            Dim count As Integer = Math.Min(tests_completed, test_results.GetLength(1))
            For i As Integer = 0 To count - 1
                amps(i) = test_results(1, i)
                If i = count - 1 OrElse test_results(0, i + 1) <> test_results(0, i) Then stepAmps.Add(test_results(1, i))
            Next
            If stepAmps.Count = 0 Then stepAmps.Add(0)
            Dim template As DataSet = GetTemplate(_TestTypeId)
            FillTestEventData(template)
            FillGMTEvent(template)
            FillStepCurrentTestEventNumData(template, 71, 72, 83)
            FillStepCurrentDynamicData(template, stepAmps.ToArray, amps, tests_completed)
            Return WriteTest(template)
        Catch ex As Exception
            Debug.DisplayError(ex, "SaveStepVoltageTest")
            Return False
        End Try
    End Function

End Class
End Namespace
