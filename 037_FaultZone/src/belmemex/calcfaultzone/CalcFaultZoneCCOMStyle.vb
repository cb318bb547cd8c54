Namespace belmemex.calcfaultzone
Partial Public Class CalcFaultZone
    Private _report As Object
    Public Shared assemblyLocation As String

    ''' <summary>
    ''' Builds the fault zones of one asset into return_faultzone_dataset (tables AssetInfo, Abstract,
    ''' Details): the latest test of each type (no later than gmt_event when given) and its baseline
    ''' are read through the data layer, rated through the Alert Alarm component, and condensed per
    ''' template zone. asset_dataset is the asset's getAssetsList result. With no asset row or no
    ''' template the dataset holds one Not Available row and False is returned; with no test on
    ''' record every zone is Not Tested and False is returned.
    ''' </summary>
    Public Function calcFaultZoneCCOMStyle(ByRef return_faultzone_dataset As DataSet, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal asset_dataset As DataSet, Optional ByVal use_for_xml_export As Boolean = False, Optional ByVal gmt_event As String = "", Optional ByRef tracking_string As String = Nothing) As Boolean
        Try
            If Not tracking_string Is Nothing Then
                tracking_string = tracking_string & "calling calcFaultZoneCCOMStyle" & Environment.NewLine
            End If
            _assetOrgSite = asset_org_site
            _assetUUID = asset_uuid
            resetFaultZoneFlags()

            ' The main program hands the component the window, not Alert Alarm: it is fetched from
            ' there unless setAARef or the constructor gave one.
            If _AA Is Nothing And Not _UI Is Nothing Then
                _AA = _UI.getComponentRef("Alert Alarm")
            End If

            If asset_dataset Is Nothing OrElse Not asset_dataset.Tables.Contains("asset") OrElse asset_dataset.Tables("asset").Rows.Count = 0 Then
                ' No asset: its row names none, not the asset of the call before.
                _assetTypeID = "" : _assetName = "" : _assetLocation = "" : _userAssetID = "" : _asDBID = "" : _asDBSite = "" : _asTypeCode = ""
                return_faultzone_dataset = createInvalidFaultZoneDataSet()
                Return False
            End If
            initFaultZoneClsProperties(asset_dataset)

            initGlobalFZTemplateDataset(CInt(_assetTypeID))
            If _dbFZDefDS Is Nothing OrElse _dbFZDefDS.Tables.Count = 0 OrElse _dbFZDefDS.Tables(0).Rows.Count = 0 Then
                If Not tracking_string Is Nothing Then
                    tracking_string = tracking_string & "no fault zone template for asset type " & _assetTypeID & Environment.NewLine
                End If
                return_faultzone_dataset = createInvalidFaultZoneDataSet()
                Return False
            End If

            initializeFaultZoneDatasetTables()
            insertFaultZoneAssetInfo()
            initGlobalTestScalarDataDataSet()
            initGlobalAlertAlarmDatasets(asset_dataset)

            _assetLastTestDatesDS = _PDL.getLatestTestsByAssetList(asset_org_site, asset_uuid, gmt_event)
            Dim has_tests As Boolean = _assetLastTestDatesDS.Tables.Count > 0 AndAlso _assetLastTestDatesDS.Tables(0).Rows.Count > 0
            If Not tracking_string Is Nothing Then
                tracking_string = tracking_string & "latest tests found: " & has_tests.ToString & Environment.NewLine
            End If

            If has_tests Then
                Dim criteria_dataset As DataSet = buildFZTestScalarQueryCriteriaDataset(asset_org_site, asset_uuid, gmt_event)
                Dim latest_test_scalar_dataset As DataSet = _PDL.getBelmeMexTestScalarData(asset_org_site, asset_uuid, criteria_dataset)

                For Each current_test_row As DataRow In _assetLastTestDatesDS.Tables(0).Rows
                    ' With the test's event values (q_belmemex_test_event_num_data), which the scalar criteria do not reach:
                    ' the eccentricity's noise level (104), against which the air gap rates its peaks.
                    latest_test_scalar_dataset.Merge(_PDL.getBelmeMexTestNumData(asset_org_site, asset_uuid, "", current_test_row("belmemex_as_sect_id"),
                        current_test_row("test_type_id"), current_test_row("MaxOfgmt_event"), current_test_row("MaxOfgmt_event")))
                    setGlobalAATemplateViaTestType(current_test_row, latest_test_scalar_dataset)
                Next

                If Not tracking_string Is Nothing Then
                    tracking_string = tracking_string & "rating " & _AATemplateDataDS.Tables(0).Rows.Count & " readings" & Environment.NewLine
                End If
                _AA.calcAABatch(_AATemplateDataDS, _assetAAsettingsDS, _globalAAsettingsDS, "", use_for_xml_export)
            End If

            Dim zones_ok As Boolean = createFaultZoneDetailAndAbstractEntriesViaTemplate()
            checkFaultZoneRotorFpAmpValuesAndSeverity(_faultZoneInfoDS)

            return_faultzone_dataset = _faultZoneInfoDS
            Return zones_ok And has_tests
        Catch ex As Exception
            If Not tracking_string Is Nothing Then
                tracking_string = tracking_string & "ERROR calcFaultZoneCCOMStyle - " & ex.Message & Environment.NewLine
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The component serves one asset after another: the test-found flags and the readings kept
    ''' from the last asset start over.
    ''' </summary>
    Private Sub resetFaultZoneFlags()
        _EccenFound = False
        _RICFound = False
        _PowerFound = False
        _CSAFound = False
        _PIStatorFound = False
        _PIRotorFound = False
        _PIFieldFound = False
        _PIArmatureFound = False
        _StandardStatorFound = False
        _StandardRotorFound = False
        _StandardFieldFound = False
        _StandardArmatureFound = False
        _RICBoolValue = False
        _STANDARD_FieldTemp = 0
        _ECCEN_LowerThirdAmp = Nothing
        _ECCEN_LowerFirstAmp = Nothing
        _ECCEN_UpperFirstAmp = Nothing
        _ECCEN_UpperThirdAmp = Nothing
        _ECCEN_NoiseLevel = Nothing
        _dbFZDefDS = Nothing
    End Sub

    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            _report = value
        End Set
    End Property

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property
End Class
End Namespace
