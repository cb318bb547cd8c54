Imports belmemex.util

''' <summary>The PI/DA test save of clsSaveData (the Megger MIT1020 import), on its fill steps.</summary>
Partial Public Class clsSaveData

    ''' <summary>
    ''' Saves the imported PI/DA test as a test of the asset: the data layer's empty test of the asset's section (its
    ''' template) filled from the test's identity and results (table PIParams of parameter_dataset) and the readings
    ''' (test_results(0, i), one each 5 s), written with createTest, which turns the readings into binary as for the PI test window's save. gmt_event receives the test's time.
    ''' </summary>
    Public Function SavePIDATest(ByVal test_results(,) As String, ByVal parameter_dataset As DataSet, ByRef gmt_event As String) As Boolean
        Try
            With parameter_dataset.Tables("PIParams").Rows(0)
                _AssetOrgSite = .Item("AssetOrgSite")
                _AssetUUID = .Item("AssetUUID")
                _BelmemexAssetSectionId = .Item("AssetSectionId")
                _BelmemexTechClassName = .Item("TechClassName")
                _BelmemexTechClassId = .Item("TechClassId")
                _TestLocID = .Item("TestLocationID")
                _TestTypeId = .Item("TestTypeId")
                _UnitID = .Item("UnitID")
                _AgentName = .Item("AgentName")
            End With
            Dim tests_completed As Integer = parameter_dataset.Tables("PIParams").Rows(0)("TestCompleted")
            Dim test_voltage As Integer = parameter_dataset.Tables("PIParams").Rows(0)("ChargeVoltage")
            _IsBaseline = Not CheckIsBaselineTest(_AssetOrgSite, _AssetUUID, _BelmemexTechClassId, _BelmemexAssetSectionId, _TestTypeId)
            _GMTTestDateTime = General.convertTestDateTime(Now.ToUniversalTime, 0)
            gmt_event = _GMTTestDateTime

            Dim readings(Math.Max(tests_completed, 1) - 1) As Single
            For i As Integer = 0 To Math.Min(tests_completed, test_results.GetLength(1)) - 1
                readings(i) = CSng(test_results(0, i))
            Next

            Dim template As DataSet = _PDO.getBelmeMexTestTemplate(CStr(_TestTypeId), CStr(_BelmemexAssetSectionId), _AssetUUID, _AssetOrgSite)
            FillTestEventData(template)
            FillGMTEvent(template)
            ' The test voltage (71) and the duration (89, as the PI/DA summary report reads it).
            FillPIDACurrentTestEventNumData(template, 71, 89, tests_completed, test_voltage)
            FillPIDACurrentDynamicData(template, readings, tests_completed)
            FillPIDACurrentScalarData(template, parameter_dataset)
            _PDO.createTest(template, Nothing, False, True, 1, True, _UI.activeSelection.agent.agent_org_site)
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "SavePIDATest")
            Return False
        End Try
    End Function

End Class
