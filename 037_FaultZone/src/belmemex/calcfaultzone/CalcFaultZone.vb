' Builds a fault-zone report for one asset. It starts from a fault-zone template, the asset's
' latest and baseline test scalar data, and the AA template rows, and can also flatten the report
' into one row per template entry for time-series use. setGlobalAATemplateViaTestType routes each
' latest test by its test type: it copies the test's data into _assetTestScalarDataDS, appends
' rows to _AATemplateDataDS and raises found-flags and ECCEN/RIC values. The create methods then
' walk _dbFZDefDS zone by zone and write Details and Abstract rows into _faultZoneInfoDS, where
' each zone's worst severity rank picks its caption and colours. All of this state sits in
' instance fields. The references, asset properties, template and working datasets must therefore
' be prepared before the create methods run.
Imports belmemex.util

Namespace belmemex.calcfaultzone
Partial Public Class CalcFaultZone
    ' create faultzone
    Implements ICloneable
    ''' <summary>
    ''' Late-bound object whose getCalcAATemplate result becomes _AATemplateDataDS. It is set by the
    ''' four-argument constructor or setAARef and must be assigned before
    ''' initGlobalAlertAlarmDatasets runs.
    ''' </summary>
    Private _AA As Object
    Private _UI As Object
    ''' <summary>
    ''' Late-bound data source behind every lookup here: asset lists, the fault-zone report
    ''' template, test events, AA settings and asset summaries. Because the calls are late bound, a
    ''' wrong method name or argument type only shows at run time, and several callers catch and
    ''' discard that exception.
    ''' </summary>
    Private _PDL As Object

#Region "Private Variables"
    ''' <summary>
    ''' Asset identity copied into each scalar_data row built by copyTestDataToGlobalScalarDataSet
    ''' and into the AssetInfo row. _assetTypeID also selects the template through CInt in
    ''' createTimeSeriesFZDataset and the zone 2 branch, so it must hold an integer string.
    ''' </summary>
    Private _assetOrgSite As String
    Private _assetName As String
    Private _assetLocation As String
    Private _assetUUID As String
    Private _assetTypeID As String

    ''' <summary>
    ''' Filled from the asset list's lc_user_as_tag, as_db_id, as_db_site and as_type_code columns
    ''' and passed unchanged into the scalar_data and AssetInfo rows.
    ''' </summary>
    Private _userAssetID As String
    Private _asDBID As String
    Private _asDBSite As String
    Private _asTypeCode As String

    ''' <summary>
    ''' Optional. When either this or _lcColorCode is non-Nothing, initializeFaultZoneDatasetTables
    ''' adds the severityName, lc_color_code and segment columns to AssetInfo.
    ''' </summary>
    Private _belmemexSeverityName As String
    Private _lcColorCode As String

    ''' <summary>
    ''' Optional segment identity. insertFaultZoneAssetInfo writes each of these only when it is
    ''' non-Nothing, into columns that exist only under the rule on _belmemexSeverityName above.
    ''' </summary>
    Private _segmentUUID As String
    Private _segmentSite As String
    Private _segmentName As String

    ''' <summary>
    ''' Read from the asset's lc_aa_tmp_id and handed to General.GetAASettingsDataSet.
    ''' </summary>
    Private _lcAATmpID As String

    'flags to determine existence of important test_type
    Private _EccenFound As Boolean
    ''' <summary>
    ''' Set to True by setGlobalAATemplateViaTestType when the matching handler reports data.
    ''' _EccenFound and _RICFound decide the Air Gap abstract rank. No method here sets them back to
    ''' False, so a reused instance keeps them.
    ''' </summary>
    Private _RICFound As Boolean
    Private _PowerFound As Boolean
    Private _CSAFound As Boolean

    'test_type for standard off-line and sync motors
    Private _PIStatorFound As Boolean
    ''' <summary>
    ''' Raised for test type 2, grouped by section id as listed in setGlobalAATemplateViaTestType.
    ''' </summary>
    Private _PIRotorFound As Boolean
    Private _PIFieldFound As Boolean
    Private _PIArmatureFound As Boolean

    'standard_off line tests
    Private _StandardStatorFound As Boolean
    ''' <summary>
    ''' Same section grouping as the flags above, raised for test types 5, 6 and 7.
    ''' </summary>
    Private _StandardRotorFound As Boolean
    Private _StandardFieldFound As Boolean
    Private _StandardArmatureFound As Boolean

    'Datasets needed to be global variables
    Private _assetLastTestDatesDS As DataSet
    ''' <summary>
    ''' Shared working datasets. _assetLastTestDatesDS must already hold a table of latest tests
    ''' before buildFZTestScalarQueryCriteriaDataset runs. _dbFZDefDS holds the template rows, and
    ''' _assetTestScalarDataDS one scalar_data row per processed test. _AATemplateDataDS takes
    ''' appended rows in its first table and is searched through its AABatchData table.
    ''' _faultZoneInfoDS holds the Details, Abstract and AssetInfo output tables.
    ''' </summary>
    Private _assetTestScalarDataDS As DataSet
    Private _faultZoneInfoDS As DataSet
    Private _dbFZDefDS As DataSet
    Private _assetAAsettingsDS As DataSet
    Private _globalAAsettingsDS As DataSet
    Private _AATemplateDataDS As DataSet

    'Standard_test_variables
    Private _RICBoolValue As Boolean
    Private _STANDARD_FieldTemp As Single

    'dc_field fault zone conditions
    Private _ECCEN_LowerThirdAmp As String
    Private _ECCEN_LowerFirstAmp As String
    Private _ECCEN_UpperFirstAmp As String
    Private _ECCEN_UpperThirdAmp As String
    Private _ECCEN_NoiseLevel As String

    ''' <summary>
    ''' Worst-rank trackers for the insulation zone. Each starts at NotTested (-2), is reset to
    ''' NotTested whenever createFaultZoneInsulationDetailAndAbstractEntry runs, and is then raised
    ''' by max comparisons.
    ''' </summary>
    Private _fzRTG As enumSeverityRank = enumSeverityRank.NotTested
    Private _fzCTG As enumSeverityRank = enumSeverityRank.NotTested
    Private _fzDifferential As enumSeverityRank = enumSeverityRank.NotTested
    Private _fzPI As enumSeverityRank = enumSeverityRank.NotTested

    ''' <summary>
    ''' The translated "Not Tested" text is both shown and compared against later, so every Not
    ''' Tested cell must use this field. The colour integers come from
    ''' General.convertRGBStringToInteger, and createTimeSeriesFZDataset matches back colours
    ''' against these exact values.
    ''' </summary>
    Private _NOT_TESTED As String = MultiLang.Translate("Not Tested")
    Private _intColorWHITE As Integer = General.convertRGBStringToInteger("255,255,255")
    Private _intColorBLACK As Integer = General.convertRGBStringToInteger("0,0,0")
    Private _intColorRED As Integer = General.convertRGBStringToInteger("255,0,0")
    Private _intColorYELLOW As Integer = General.convertRGBStringToInteger("255,255,0")


    ''' <summary>
    ''' The numeric values order the ranks: higher is worse, and abstract calculations keep the
    ''' maximum. Example: detail ranks -2, 1 and 5 give a zone rank of 5 (Caution).
    ''' getSeverityCaption shows Good_neg1, Good_zero and any unlisted value such as 3 as Normal.
    ''' </summary>
    Enum enumSeverityRank
        InsufficientData = -3
        NotTested = -2
        Good_neg1 = -1
        Good_zero = 0
        Observe = 1
        Caution = 5
        Severe = 10
    End Enum
#End Region

    ''' <summary>
    ''' Used by Clone. It leaves every reference and asset field Nothing, so setAARef, setPDoRef and
    ''' the asset setters are needed before any calculation.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Stores the references and the asset key. The other asset fields stay Nothing until
    ''' initFaultZoneClsProperties or the setters fill them. The ByRef parameters are never
    ''' reassigned here, so the caller's variables do not change.
    ''' </summary>
    Public Sub New(ByVal asset_org_site As String, ByVal asset_uuid As String, ByRef pdl As Object, ByRef aa_ref As Object)
        _AA = aa_ref
        _PDL = pdl
        _assetOrgSite = asset_org_site
        _assetUUID = asset_uuid
    End Sub

    Public Sub setUIRef(ByRef ui As Object)
        _UI = ui
    End Sub
    ''' <summary>
    ''' These let the references be replaced after construction, which is required for an instance
    ''' made by Clone or the parameterless constructor.
    ''' </summary>
    Public Sub setAARef(ByRef aa As Object)
        _AA = aa
    End Sub

    Public Sub setPDoRef(ByRef pdo As Object)
        _PDL = pdo
    End Sub

#Region "Variable Properties"
    ''' <summary>
    ''' The write-only setters just store into their fields, with no validation.
    ''' initFaultZoneClsPropertiesFromDataset assigns them from the asset row.
    ''' </summary>
    Public WriteOnly Property setAssetOrgSite() As String
        Set(ByVal value As String)
            _assetOrgSite = value
        End Set
    End Property

    Public WriteOnly Property setAssetUUID() As String
        Set(ByVal value As String)
            _assetUUID = value
        End Set
    End Property

    Public WriteOnly Property setAssetTypeID() As String
        Set(ByVal value As String)
            _assetTypeID = value
        End Set
    End Property

    Public WriteOnly Property setAssetName() As String
        Set(ByVal value As String)
            _assetName = value
        End Set
    End Property

    Public WriteOnly Property setAssetLocation() As String
        Set(ByVal value As String)
            _assetLocation = value
        End Set
    End Property

    Public WriteOnly Property set_as_db_id() As String
        Set(ByVal value As String)
            _asDBID = value
        End Set
    End Property

    Public WriteOnly Property set_as_db_site() As String
        Set(ByVal value As String)
            _asDBSite = value
        End Set
    End Property

    Public WriteOnly Property set_as_type_code() As String
        Set(ByVal value As String)
            _asTypeCode = value
        End Set
    End Property


    Public WriteOnly Property set_lc_aa_tmp_id() As String
        Set(ByVal value As String)
            _lcAATmpID = value
        End Set
    End Property

    Public WriteOnly Property set_severityName() As String
        Set(ByVal value As String)
            _belmemexSeverityName = value
        End Set
    End Property

    Public WriteOnly Property set_lc_color_code() As String
        Set(ByVal value As String)
            _lcColorCode = value
        End Set
    End Property

    Public WriteOnly Property set_user_asset_id() As String
        Set(ByVal value As String)
            _userAssetID = value
        End Set
    End Property

    Public WriteOnly Property set_segment_uuid() As String
        Set(ByVal value As String)
            _segmentUUID = value
        End Set
    End Property

    Public WriteOnly Property set_segment_site() As String
        Set(ByVal value As String)
            _segmentSite = value
        End Set
    End Property

    Public WriteOnly Property set_segment_name() As String
        Set(ByVal value As String)
            _segmentName = value
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Returns a fresh instance from the parameterless constructor. No references, asset fields,
    ''' flags or datasets carry over, so the copy must be configured again before use. A failure is
    ''' reported through Debug.DisplayError and yields Nothing.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Try
            Dim cloneFaultZone As New CalcFaultZone
            Return cloneFaultZone
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try
    End Function


    ' FaultZone Calculations Done here!!!
    Public Function calcFaultZone(ByRef return_faultzone_dataset As DataSet, ByVal asset_org_site As String, ByVal asset_uuid As String, Optional ByVal use_for_xml_export As Boolean = False, Optional ByVal gmt_event As String = "", Optional ByRef tracking_string As String = Nothing) As Boolean
        ' The empty user name is passed as the last argument to getAssetsList and is not read
        ' afterwards.
        Dim lc_user_as_username As String = ""
        Dim asset_dataset As DataSet
        Dim ok As Boolean

        ' The fields are set before anything else because every later step reads _assetOrgSite and
        ' _assetUUID, not these parameters. The asset dataset found for the UUID is then handed to
        ' calcFaultZoneCCOMStyle, whose Boolean result is returned unchanged.
        _assetOrgSite = asset_org_site
        _assetUUID = asset_uuid

        asset_dataset = _PDL.getAssetsList("", _assetUUID, False, lc_user_as_username)
        ok = calcFaultZoneCCOMStyle(return_faultzone_dataset, asset_org_site, asset_uuid, asset_dataset, use_for_xml_export, gmt_event, tracking_string)
        Return ok
    End Function

    ''' <summary>
    ''' Returns a dataset that includes for a given gmt_event and asset_uuid, the severity_rank and data_value for the measlocs that are found in the fault-zone settings 
    ''' </summary>
    ''' <param name="return_faultzone_dataset"></param>
    ''' <param name="asset_org_site"></param>
    ''' <param name="asset_uuid"></param>
    ''' <param name="gmt_event"></param>
    ''' <param name="use_for_xml_export"></param>
    ''' <param name="tracking_string"></param>
    ''' <returns></returns>
    ''' <remarks>an extra column is created in each table </remarks>
    Public Function calcFaultZoneForTimeSeries(ByRef return_faultzone_dataset As DataSet, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal gmt_event As String, Optional ByVal use_for_xml_export As Boolean = False, Optional ByRef tracking_string As String = Nothing) As Boolean
        ' Success here means only that createTimeSeriesFZDataset returned a dataset. An exception
        ' in either step gives False.
        Dim temp_faultzone_dataset As New DataSet
        Dim is_ok As Boolean = False
        Try
            ' Runs the full calculation for its effect on the shared fields, ignoring its own
            ' result. The caller's dataset is then replaced by the flattened table, which is
            ' rebuilt from _dbFZDefDS and _faultZoneInfoDS.
            calcFaultZone(return_faultzone_dataset, asset_org_site, asset_uuid, use_for_xml_export, gmt_event, tracking_string)
            return_faultzone_dataset = createTimeSeriesFZDataset(tracking_string)
            is_ok = Not return_faultzone_dataset Is Nothing
        Catch ex As Exception
            is_ok = False
        End Try

        Return is_ok
    End Function

    ''' <summary>
    ''' Copies the template and adds result columns, giving one output row per template row. Each
    ''' row takes its value, date and rank from the matching Details row, and the zone rank from the
    ''' Abstract row. _faultZoneInfoDS must already hold both tables, so this runs after a
    ''' calculation. Progress and errors are appended to tracking_string only when the caller passed
    ''' a non-Nothing string.
    ''' </summary>
    Private Function createTimeSeriesFZDataset(Optional ByRef tracking_string As String = Nothing) As DataSet
        Dim return_faultZone_dataset As New DataSet
        Dim filterSTR As String = ""

        Try
            If Not tracking_string Is Nothing Then
                tracking_string = tracking_string & "calling createTimeSeriesFZDataset" & Environment.NewLine
            End If

            ' The template is loaded here only when no earlier step has loaded it, using the asset
            ' type id. That id must be set or CInt fails.
            If _dbFZDefDS Is Nothing Then
                initGlobalFZTemplateDataset(CInt(_assetTypeID))
            End If

            If Not tracking_string Is Nothing Then
                tracking_string = tracking_string & "adding columns" & Environment.NewLine
            End If
            ' Copy keeps _dbFZDefDS unchanged while columns are added and removed on the result.
            ' The ordering and internal columns are dropped because the flat table does not need
            ' them.
            return_faultZone_dataset = _dbFZDefDS.Copy
            return_faultZone_dataset.Tables(0).Columns.Add("asset_uuid")
            return_faultZone_dataset.Tables(0).Columns.Add("gmt_event")
            return_faultZone_dataset.Tables(0).Columns.Add("severity_rank")
            return_faultZone_dataset.Tables(0).Columns.Add("data_value")
            return_faultZone_dataset.Tables(0).Columns.Add("belmemex_mloc_type_severity_rank")
            return_faultZone_dataset.Tables(0).Columns.Add("gmt_last_updated")
            return_faultZone_dataset.Tables(0).Columns.Add("last_upd_db_site")
            return_faultZone_dataset.Tables(0).Columns.Add("last_upd_db_id")

            ' remove unneeded columns
            If Not tracking_string Is Nothing Then
                tracking_string = tracking_string & "removing columns" & Environment.NewLine
            End If
            removeTableColumn(return_faultZone_dataset.Tables(0), "belmemex_as_type_id")
            removeTableColumn(return_faultZone_dataset.Tables(0), "zone_ordering_seq")
            removeTableColumn(return_faultZone_dataset.Tables(0), "sub_zone_ordering_seq")
            removeTableColumn(return_faultZone_dataset.Tables(0), "test_ordering_seq")
            removeTableColumn(return_faultZone_dataset.Tables(0), "layout_index")

            For Each current_fz_row As DataRow In return_faultZone_dataset.Tables(0).Rows
                current_fz_row("asset_uuid") = _assetUUID
                ' Builds the Details filter with every value quoted as a string, to match the
                ' String columns of Details. The sub zone term is added only for rows that have a
                ' sub_faultzone_id. Example: test 5, zone 3, base type 30, no sub zone gives
                ' TestTypeID='5' and FaultZone_ID='3' and belmemex_mloc_base_type_id='30'.
                filterSTR = "TestTypeID='" & current_fz_row("test_type_id") & "' and FaultZone_ID='" & current_fz_row("faultzone_id") & "' and belmemex_mloc_base_type_id='" & current_fz_row("belmemex_mloc_base_type_id") & "' "
                If Not current_fz_row("sub_faultzone_id") Is DBNull.Value Then
                    filterSTR = filterSTR & " and subzone_id='" & current_fz_row("sub_faultzone_id") & "' "
                End If
                If Not tracking_string Is Nothing Then
                    tracking_string = tracking_string & "filterSTR = " & filterSTR & Environment.NewLine
                End If

                Dim del_row() As DataRow = _faultZoneInfoDS.Tables("Details").Select(filterSTR)

                ' When several Details rows match, only the first supplies the value and date.
                If del_row.Length > 0 Then
                    current_fz_row("data_value") = del_row(0)("value")
                    current_fz_row("gmt_event") = del_row(0)("TestDate")
                    Dim severity_rank As enumSeverityRank = enumSeverityRank.NotTested

                    ' The back colour sets the rank: white gives Good_zero (0), yellow gives
                    ' Caution (5) and red gives Severe (10). Other colours, such as the Observe
                    ' blue or the Normal green, and Not Tested values leave NotTested (-2).
                    ' "backcolor" finds Details' backColor column because DataTable column lookup
                    ' falls back to a case-insensitive match.
                    If Not current_fz_row("data_value") = _NOT_TESTED Then
                        Select Case CInt(del_row(0)("backcolor").ToString)
                            Case _intColorWHITE
                                severity_rank = enumSeverityRank.Good_zero
                            Case _intColorYELLOW
                                severity_rank = enumSeverityRank.Caution
                            Case _intColorRED
                                severity_rank = enumSeverityRank.Severe
                        End Select
                    End If

                    current_fz_row("belmemex_mloc_type_severity_rank") = CInt(severity_rank)
                Else
                    ' A template row with no Details match is written as Not Tested with an empty
                    ' date, so every output row has a rank.
                    current_fz_row("data_value") = _NOT_TESTED
                    current_fz_row("gmt_event") = ""
                    current_fz_row("belmemex_mloc_type_severity_rank") = CInt(enumSeverityRank.NotTested)
                End If


                ' return the severity_rank for the whole fz label
                Dim faultZone_severity_rank As enumSeverityRank = enumSeverityRank.NotTested
                ' The zone rank comes from the first Abstract row with the same FaultZone_ID, and
                ' zones without one report NotTested. Abstract keeps severity_rank as a string,
                ' which is converted back through the enum to an integer.
                del_row = _faultZoneInfoDS.Tables("Abstract").Select("FaultZone_ID='" & current_fz_row("faultzone_id") & "'")
                If del_row.Length > 0 Then
                    faultZone_severity_rank = del_row(0)("severity_rank")
                End If
                current_fz_row("severity_rank") = CInt(faultZone_severity_rank)

            Next
        Catch ex1 As Exception
            If Not tracking_string Is Nothing Then
                tracking_string = tracking_string & "ERROR createTimeSeriesFZDataset - " & ex1.Message & Environment.NewLine
            End If
            ' Any failure discards the partial table and returns Nothing, which
            ' calcFaultZoneForTimeSeries reports as False.
            Return Nothing
        End Try

        Return return_faultZone_dataset
    End Function
    ''' <summary>
    ''' Removes the column only if it is present. Columns.Remove throws when the column takes part
    ''' in a constraint or expression; that is caught, so the caller continues with the column still
    ''' in place.
    ''' </summary>
    Private Sub removeTableColumn(ByRef incoming_datatable As DataTable, ByVal column_name_to_remove As String)
        Try
            If incoming_datatable.Columns.Contains(column_name_to_remove) Then
                incoming_datatable.Columns.Remove(column_name_to_remove)
            End If
        Catch ex As Exception
            'do nothing
        End Try

    End Sub
    ''' <summary>
    ''' Handles one latest-test row. It copies that test's current and baseline scalar data, fills
    ''' the AA template through the handler for its test type, and raises the matching found flag.
    ''' Sections 1, 2, 8, 9, 17, 18 and 24 count as stator; 6 and 22 as rotor; 3, 5, 19 and 21 as
    ''' field; 4 and 20 as armature. Any exception, including a non-numeric test or section id,
    ''' silently ends work on this row.
    ''' </summary>
    Private Sub setGlobalAATemplateViaTestType(ByVal current_test_row As DataRow, ByVal latest_test_scalar_dataset As DataSet)
        Try
            Dim current_test_dataset As New DataSet
            Dim baseline_test_dataset As New DataSet
            Dim test_type_id As String = current_test_row("test_type_id")
            Dim belmemex_as_sect_id As String = current_test_row("belmemex_as_sect_id")
            ' This must come first: it fills both local datasets by reference and adds the
            ' scalar_data row that the create methods later search by test_type_id.
            copyTestDataToGlobalScalarDataSet(current_test_row, latest_test_scalar_dataset, baseline_test_dataset, current_test_dataset)
            Select Case CInt(test_type_id)
                Case 2
                    ' QM_standard
                    If (setGlobalAATemplateWithDataBasedOnFZDefinition(current_test_dataset, test_type_id, CShort(belmemex_as_sect_id), baseline_test_dataset)) Then
                        Select Case belmemex_as_sect_id
                            Case 1, 2, 8, 9, 17, 18, 24
                                ' these tests are considered to be part of the Stator tests
                                _PIStatorFound = True
                            Case 6, 22
                                _PIRotorFound = True
                            Case 3, 5, 19, 21
                                _PIFieldFound = True
                            Case 4, 20
                                _PIArmatureFound = True
                        End Select

                    End If

                Case 4
                    If (setGlobalAATemplateWithRICData(current_test_dataset, test_type_id, belmemex_as_sect_id, baseline_test_dataset)) Then
                        'found RIC Tests, qm_RICT, qm_RICV, QM_RCW, and QM_RCS
                        _RICFound = True
                    End If

                Case 5, 6, 7
                    If (setGlobalAATemplateWithDataBasedOnFZDefinition(current_test_dataset, test_type_id, CShort(belmemex_as_sect_id), baseline_test_dataset)) Then
                        ' stator, rotor, or armature indicates that sizeable amount of tests have been done for the fault zones
                        Select Case belmemex_as_sect_id
                            Case 1, 2, 8, 9, 17, 18, 24
                                _StandardStatorFound = True
                            Case 6, 22
                                _StandardRotorFound = True
                            Case 3, 5, 19, 21
                                ' Only sections 5 and 21 read measurement type 39 here. Its value
                                ' is rounded to one decimal through Format before being stored,
                                ' e.g. 75.26 becomes "75.3" and then 75.3.
                                If (belmemex_as_sect_id = 5 Or belmemex_as_sect_id = 21) And current_test_dataset.Tables.Contains("q_belmemex_test_scalar_data") Then
                                    Dim field_temp_row() As DataRow = current_test_dataset.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id= 39")
                                    If field_temp_row.Length > 0 Then
                                        _STANDARD_FieldTemp = CSng(Format(field_temp_row(0)("data_value"), "#.0"))
                                    End If
                                End If
                                _StandardFieldFound = True
                            Case 4, 20
                                _StandardArmatureFound = True
                        End Select
                    End If

                Case 11
                    Dim is_sync_motor As Boolean = False
                    ' Section 2 is treated as a sync motor, which makes setGlobalEccenVariables
                    ' store "N\A" instead of amplitudes. The flag is raised whenever that call
                    ' completes without an exception.
                    If belmemex_as_sect_id = 2 Then
                        is_sync_motor = True
                    End If
                    If (setGlobalEccenVariables(current_test_dataset, test_type_id, belmemex_as_sect_id, is_sync_motor)) Then
                        ' found ECCEN tests
                        _EccenFound = True
                    End If

                Case 13, 19
                    ' Test types 13, 19 and 21 all raise the same flag.
                    If (setGlobalAATemplateWithDataBasedOnFZDefinition(current_test_dataset, test_type_id, CShort(belmemex_as_sect_id), baseline_test_dataset)) Then
                        _PowerFound = True
                    End If

                Case 21
                    If (setGlobalAATemplateWithDataBasedOnFZDefinition(current_test_dataset, test_type_id, CShort(belmemex_as_sect_id), baseline_test_dataset)) Then
                        _PowerFound = True
                    End If

                Case 14
                    If (setGlobalAATemplateWithDataBasedOnFZDefinition(current_test_dataset, test_type_id, CShort(belmemex_as_sect_id), baseline_test_dataset)) Then
                        _CSAFound = True
                    End If

                Case Else
                    ' Every other test type still feeds the AA template but raises no flag.
                    setGlobalAATemplateWithDataBasedOnFZDefinition(current_test_dataset, test_type_id, CShort(belmemex_as_sect_id), baseline_test_dataset)
            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Appends one scalar_data row for the test and fills two datasets that share the incoming
    ''' dataset's schema. The current one holds the rows at the test's MaxOfgmt_event plus every
    ''' event_num_data row. The baseline one holds the rows at baseLineDate, but only when
    ''' hasBaseLine is "1" and a date is present; otherwise it is Nothing. The caller gets a copy of
    ''' the current dataset, while the row's TestDataDataSet keeps the original instance.
    ''' </summary>
    Private Sub copyTestDataToGlobalScalarDataSet(ByVal test_data_row As DataRow, ByVal latest_test_scalar_data_dataset As DataSet, ByRef return_baseline_scalar_test_dataset As DataSet, ByRef return_test_scalar_test_dataset As DataSet)
        Dim current_scalar_data_row As DataRow
        Dim baseline_gmt_event As String = ""
        Dim return_dataset As New DataSet
        Dim scalar_dataset_row As DataRow
        Try
            ' create a row for _assetTestScalarDataDS
            scalar_dataset_row = _assetTestScalarDataDS.Tables(0).NewRow

            ' find old test_scalar_data to be used as baseline test data
            return_baseline_scalar_test_dataset = Nothing

            ' These columns must exist in the latest-test row. A missing one throws before
            ' Rows.Add, so no scalar_data row is added and the create methods treat this test as
            ' Not Tested.
            scalar_dataset_row("MaxOfgmt_event") = test_data_row("MaxOfgmt_event")
            scalar_dataset_row("belmemex_class_name") = test_data_row("belmemex_class_name")
            scalar_dataset_row("test_name") = test_data_row("test_name")
            scalar_dataset_row("test_type_id") = test_data_row("test_type_id")
            scalar_dataset_row("belmemex_as_sect_id") = test_data_row("belmemex_as_sect_id")
            scalar_dataset_row("belmemex_as_sect_name") = test_data_row("belmemex_as_sect_name")
            scalar_dataset_row("belmemex_tech_class_id") = test_data_row("belmemex_tech_class_id")
            scalar_dataset_row("Asset_Org_Site") = _assetOrgSite
            scalar_dataset_row("Asset_Name") = _assetName
            scalar_dataset_row("Asset_Location") = _assetLocation
            scalar_dataset_row("as_db_id") = _asDBID
            scalar_dataset_row("as_db_site") = _asDBSite
            scalar_dataset_row("as_type_code") = _asTypeCode
            scalar_dataset_row("Asset_UUID") = _assetUUID

            If (test_data_row("hasBaseLine").ToString.Equals("1")) Then

                baseline_gmt_event = test_data_row("baseLineDate").ToString

                If Not baseline_gmt_event Is "" Then

                    ' DataSet.Clone copies only the schema, so ImportRow brings in each matching
                    ' row together with its values and row state.
                    return_baseline_scalar_test_dataset = latest_test_scalar_data_dataset.Clone

                    ' find baseline gmt_event and earlier recorded under scalar data
                    For Each current_scalar_data_row In latest_test_scalar_data_dataset.Tables("q_belmemex_test_scalar_data").Select("gmt_event = '" & baseline_gmt_event & "'")
                        return_baseline_scalar_test_dataset.Tables("q_belmemex_test_scalar_data").ImportRow(current_scalar_data_row)
                    Next
                Else
                    return_baseline_scalar_test_dataset = Nothing
                End If
            End If

            ' find most recent gmt_event 
            Dim temp_scalar_q_rows() As DataRow = latest_test_scalar_data_dataset.Tables("q_belmemex_test_scalar_data").Select("gmt_event = '" + scalar_dataset_row("MaxOfgmt_event") + "'")
            return_dataset = latest_test_scalar_data_dataset.Clone

            For Each current_scalar_data_row In temp_scalar_q_rows
                return_dataset.Tables("q_belmemex_test_scalar_data").ImportRow(current_scalar_data_row)
            Next
            scalar_dataset_row("TestDataDataSet") = return_dataset


            ' Event-number rows are copied whole rather than filtered by date, and
            ' setGlobalEccenVariables later reads its noise level from this table.
            If latest_test_scalar_data_dataset.Tables.Contains("q_belmemex_test_event_num_data") Then
                For Each current_scalar_data_row In latest_test_scalar_data_dataset.Tables("q_belmemex_test_event_num_data").Rows
                    return_dataset.Tables("q_belmemex_test_event_num_data").ImportRow(current_scalar_data_row)
                Next
            End If
            return_test_scalar_test_dataset = return_dataset.Copy
            _assetTestScalarDataDS.Tables(0).Rows.Add(scalar_dataset_row)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds a QueryInformation table of (date, section, measurement type, test type) criteria.
    ''' For each latest test, it adds one row per template row of that test type, plus one per
    ''' additional measurement type. It then repeats the set for the baseline event when the data
    ''' source reports one. As a side effect, it records hasBaseLine and baseLineDate on
    ''' _assetLastTestDatesDS, which copyTestDataToGlobalScalarDataSet reads later.
    ''' </summary>
    Private Function buildFZTestScalarQueryCriteriaDataset(ByVal asset_org_site As String, ByVal asset_uuid As String, Optional ByVal max_gmt_event As String = "") As DataSet
        Dim query_dataset As New DataSet

        ' create new query Datatable 
        query_dataset.Tables.Add("QueryInformation")

        ' add columns that we'll need for our query (search)
        ' These definitions are to get the most latest test_event data
        query_dataset.Tables("QueryInformation").Columns.Add("BelmeMex_test_event.gmt_event", GetType(String))
        query_dataset.Tables("QueryInformation").Columns.Add("BelmeMex_test_event.belmemex_as_sect_id", GetType(String))
        query_dataset.Tables("QueryInformation").Columns.Add("ref_belmemex_meas_loc.belmemex_mloc_type_id", GetType(String))
        query_dataset.Tables("QueryInformation").Columns.Add("BelmeMex_test_event.test_type_id", GetType(String))

        ' The baseline columns are added to the shared latest-tests table only once, and new rows
        ' default hasBaseLine to "0". Rows for which no baseline is found below keep whatever they
        ' held.
        If Not _assetLastTestDatesDS.Tables(0).Columns.Contains("hasBaseLine") Then
            _assetLastTestDatesDS.Tables(0).Columns.Add("hasBaseLine", GetType(String)).DefaultValue = "0"
        End If
        If Not _assetLastTestDatesDS.Tables(0).Columns.Contains("baseLineDate") Then
            _assetLastTestDatesDS.Tables(0).Columns.Add("baseLineDate", GetType(String))
            _assetLastTestDatesDS.Tables(0).Columns("baseLineDate").AllowDBNull = True
        End If

        ' add the search criteria 
        For Each _drAssetLatestTest As DataRow In _assetLastTestDatesDS.Tables(0).Rows
            Dim drRow As DataRow
            Dim drNew As DataRow
            'filters down to the specific test_type_id
            Dim sel As DataRow() = _dbFZDefDS.Tables(0).Select("test_type_id = '" & _drAssetLatestTest("test_type_id") & "'")
            'For each fault zone location filter
            For Each drRow In sel
                'which should be looked at for this test_type_id
                drNew = query_dataset.Tables("QueryInformation").NewRow() ' create new row for Test_Scalar 
                drNew("BelmeMex_test_event.gmt_event") = _drAssetLatestTest("MaxOfgmt_event")
                drNew("BelmeMex_test_event.belmemex_as_sect_id") = drRow("belmemex_as_sect_id") 'remove duplicates
                drNew("ref_belmemex_meas_loc.belmemex_mloc_type_id") = drRow("belmemex_mloc_type_id")
                drNew("BelmeMex_test_event.test_type_id") = drRow("test_type_id") 'remove duplicates
                query_dataset.Tables("QueryInformation").Rows.Add(drNew)

                'check for additional_belmemex_mloc_type_id and add to the query
                If Not drRow("additional_belmemex_mloc_type_id") Is System.DBNull.Value Then
                    ' additional_belmemex_mloc_type_id is a comma-separated list. Each entry gets
                    ' its own query row with the same date, section and test type. Entries are
                    ' used exactly as split, so any space after a comma stays in the value.
                    Dim mloc_list As String() = drRow("additional_belmemex_mloc_type_id").ToString.Split(",")
                    For Each new_mloc_type_id As String In mloc_list
                        drNew = query_dataset.Tables("QueryInformation").NewRow() ' create new row for Test_Scalar 
                        drNew("BelmeMex_test_event.gmt_event") = _drAssetLatestTest("MaxOfgmt_event")
                        drNew("BelmeMex_test_event.belmemex_as_sect_id") = drRow("belmemex_as_sect_id") 'remove duplicates
                        drNew("ref_belmemex_meas_loc.belmemex_mloc_type_id") = new_mloc_type_id
                        drNew("BelmeMex_test_event.test_type_id") = drRow("test_type_id") 'remove duplicates
                        query_dataset.Tables("QueryInformation").Rows.Add(drNew)
                    Next
                End If

            Next

            ' Test type 11 always also queries measurement type 49 for the test's own section,
            ' whether or not the template lists it. This extra row is not repeated for the
            ' baseline date.
            If _drAssetLatestTest("test_type_id") = "11" Then
                drNew = query_dataset.Tables("QueryInformation").NewRow() ' create new row for Test_Scalar 
                drNew("BelmeMex_test_event.gmt_event") = _drAssetLatestTest("MaxOfgmt_event")
                drNew("BelmeMex_test_event.belmemex_as_sect_id") = _drAssetLatestTest("belmemex_as_sect_id")
                drNew("ref_belmemex_meas_loc.belmemex_mloc_type_id") = "49"
                drNew("BelmeMex_test_event.test_type_id") = _drAssetLatestTest("test_type_id")
                query_dataset.Tables("QueryInformation").Rows.Add(drNew)
            End If


            'GET In order to search for the baseline we need the latest date for that testtype and asset <---- if max_gmt_event it supplied we pass that date
            Dim errCode As String = ""
            Dim errString As String = ""
            Dim Ds As DataSet
            ' Looks up earlier events for the same tech class, section and test type, bounded by
            ' max_gmt_event when one is given. Only the first returned row is used as the
            ' baseline.
            Ds = _PDL.getTestEventsByAssetList(asset_org_site,
                                                                        asset_uuid,
                                                                        _drAssetLatestTest("belmemex_tech_class_id"),
                                                                        "1",
                                                                        _drAssetLatestTest("belmemex_as_sect_id"),
                                                                        _drAssetLatestTest("test_type_id"),
                                                                        "",
                                                                        max_gmt_event,
                                                                        False,
                                                                        errString)

            'There is a criteria we need to set depending if the user has selected a test date in the other window
            If Ds.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0 Then

                'Setting column value
                _drAssetLatestTest("hasBaseLine") = "1"
                _drAssetLatestTest("baseLineDate") = Ds.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("gmt_event")

                For Each drRow In sel
                    'which should be looked at for this test_type_id
                    drNew = query_dataset.Tables("QueryInformation").NewRow() ' create new row for Test_Scalar 
                    drNew("BelmeMex_test_event.gmt_event") = Ds.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("gmt_event")
                    drNew("BelmeMex_test_event.belmemex_as_sect_id") = drRow("belmemex_as_sect_id") 'remove duplicates
                    drNew("ref_belmemex_meas_loc.belmemex_mloc_type_id") = drRow("belmemex_mloc_type_id")
                    drNew("BelmeMex_test_event.test_type_id") = drRow("test_type_id") 'remove duplicates
                    query_dataset.Tables("QueryInformation").Rows.Add(drNew)

                    'check for additional_belmemex_mloc_type_id and add to the query
                    If Not drRow("additional_belmemex_mloc_type_id") Is System.DBNull.Value Then
                        Dim mloc_list As String() = drRow("additional_belmemex_mloc_type_id").ToString.Split(",")
                        For Each new_mloc_type_id As String In mloc_list
                            drNew = query_dataset.Tables("QueryInformation").NewRow() ' create new row for Test_Scalar 
                            drNew("BelmeMex_test_event.gmt_event") = Ds.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("gmt_event")
                            drNew("BelmeMex_test_event.belmemex_as_sect_id") = drRow("belmemex_as_sect_id") 'remove duplicates
                            drNew("ref_belmemex_meas_loc.belmemex_mloc_type_id") = new_mloc_type_id
                            drNew("BelmeMex_test_event.test_type_id") = drRow("test_type_id") 'remove duplicates
                            query_dataset.Tables("QueryInformation").Rows.Add(drNew)
                        Next
                    End If
                Next
            End If

        Next

        Return query_dataset
    End Function

    ''' <summary>
    ''' Loads the template for the asset type and numbers its rows in load order as two-digit
    ''' strings ("00", "01", … "99"). Later selects sort by this string column, which follows load
    ''' order while there are at most 100 rows. Failures are swallowed, leaving whatever was loaded
    ''' or numbered so far.
    ''' </summary>
    Private Sub initGlobalFZTemplateDataset(ByVal asset_type_id As Integer)
        Try
            _dbFZDefDS = New DataSet
            _dbFZDefDS = _PDL.getFaultZoneReportTemplate(asset_type_id)

            _dbFZDefDS.Tables(0).Columns.Add("layout_index")
            For lCtr As Integer = 0 To _dbFZDefDS.Tables(0).Rows.Count - 1
                _dbFZDefDS.Tables(0).Rows(lCtr)("layout_index") = lCtr.ToString("00")
            Next lCtr


        Catch ex As Exception
        End Try
    End Sub

#Region "initialization Sub-Functions"
    ''' <summary>
    ''' Fetches the asset by site and UUID and fills the fields. It returns False only on an
    ''' exception. An empty asset table leaves the fields unchanged but still returns True, because
    ''' the inner result is not checked.
    ''' </summary>
    Public Function initFaultZoneClsProperties() As Boolean
        Try
            Dim fz_asset_dataset As New DataSet
            fz_asset_dataset = _PDL.getAssetsList(_assetOrgSite, _assetUUID, False)
            initFaultZoneClsPropertiesFromDataset(fz_asset_dataset)

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same as the overload above but uses a dataset the caller already has, avoiding another
    ''' lookup. The inner result is likewise ignored.
    ''' </summary>
    Public Function initFaultZoneClsProperties(ByVal asset_dataset As DataSet) As Boolean

        Try
            initFaultZoneClsPropertiesFromDataset(asset_dataset)
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' Reads only the first row of the asset table. A dataset without an "asset" table throws,
    ''' which the public wrappers turn into False. Convert.ToString turns DBNull into an empty
    ''' string, so a null column becomes "" rather than Nothing.
    ''' </summary>
    Private Function initFaultZoneClsPropertiesFromDataset(ByVal asset_dataset As DataSet) As Boolean
        Dim dsAssetList As New DataSet
        Dim is_ok As Boolean = True

        dsAssetList = asset_dataset


        If dsAssetList.Tables("asset").Rows.Count > 0 Then
            Me.setAssetOrgSite = _assetOrgSite
            Me.setAssetUUID = _assetUUID
            With dsAssetList.Tables("asset").Rows(0)
                setAssetTypeID = Convert.ToString(.Item("belmemex_as_type_id"))
                setAssetName = Convert.ToString(.Item("user_tag_ident"))
                set_as_db_id = Convert.ToString(.Item("as_db_id"))
                set_as_db_site = Convert.ToString(.Item("as_db_site"))
                set_as_type_code = Convert.ToString(.Item("as_type_code"))
                set_lc_aa_tmp_id = Convert.ToString(.Item("lc_aa_tmp_id"))
                set_user_asset_id = Convert.ToString(.Item("lc_user_as_tag"))
            End With

            ' The location is the parents' display path from General.GetAssetParentDisplayPath,
            ' looked up with the same site and UUID.
            setAssetLocation = General.GetAssetParentDisplayPath(_PDL, _assetUUID, _assetOrgSite, "")
            is_ok = True
        Else
            is_ok = False
        End If


        Return is_ok
    End Function


    ''' <summary>
    ''' Recreates _assetTestScalarDataDS with a single scalar_data table, discarding rows from any
    ''' earlier run. The third DataColumn argument is an expression, and an empty one makes an
    ''' ordinary stored column. TestDataDataSet is typed Object so it can hold the per-test DataSet
    ''' attached by copyTestDataToGlobalScalarDataSet.
    ''' </summary>
    Private Function initGlobalTestScalarDataDataSet() As Boolean
        Dim return_ok = False

        Try
            _assetTestScalarDataDS = New DataSet

            ' create scalar_data
            Dim stTestTSDetailsDT As New DataTable("scalar_data")
            stTestTSDetailsDT.Columns.Add(New DataColumn("MaxOfgmt_event", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("belmemex_class_name", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("test_name", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("test_type_id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("belmemex_as_sect_id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("belmemex_as_sect_name", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("belmemex_mloc_Id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("belmemex_mloc_type_id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("belmemex_tech_class_id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("Asset_Org_Site", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("Asset_Id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("Asset_Name", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("Asset_Location", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("TestDataDataSet", Type.GetType("System.Object"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("as_db_id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("as_db_site", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("as_type_code", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("Asset_UUID", Type.GetType("System.String"), ""))
            _assetTestScalarDataDS.Tables.Add(stTestTSDetailsDT)
            return_ok = True
        Catch ex As Exception
            Return return_ok
        End Try
        Return return_ok
    End Function
#End Region

#Region "initialize FaultZone DataSet Tables"
    ''' <summary>
    ''' Recreates _faultZoneInfoDS with empty Abstract, Details and AssetInfo tables, so each
    ''' calculation starts without old rows. If the caller passes a dataset, the argument is
    ''' replaced with a copy of this empty structure; passing Nothing leaves it Nothing.
    ''' </summary>
    Public Function initializeFaultZoneDatasetTables(Optional ByRef faultZone_dataset As DataSet = Nothing) As Boolean
        Dim return_ok = False
        Try
            _faultZoneInfoDS = New DataSet("FaultZones")

            ' Create the table for the fault zone abstracts 
            Dim stTestTSDetailsDT As New DataTable("Abstract")
            stTestTSDetailsDT.Columns.Add(New DataColumn("FaultZone", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("Condition", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("backcolor", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("forecolor", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("bold", Type.GetType("System.Boolean"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("FaultZone_ID", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("severity_rank", Type.GetType("System.String"), ""))
            _faultZoneInfoDS.Tables.Add(stTestTSDetailsDT)

            ' Create the table for the fault zone details 
            stTestTSDetailsDT = New DataTable("Details")
            stTestTSDetailsDT.Columns.Add(New DataColumn("FaultZone", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("TestTypeName", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("TestTypeLabel", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("Value", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("TestDate", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("backColor", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("foreColor", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("SubZone", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("SubZone_Id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("bold", Type.GetType("System.Boolean"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("Tag", Type.GetType("System.Object"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("FaultZone_ID", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("belmemex_mloc_base_type_id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("TestTypeId", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("meas_loc_UUID", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("tech_class_name", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("eu_db_site", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("eu_db_id", Type.GetType("System.String"), ""))
            stTestTSDetailsDT.Columns.Add(New DataColumn("eu_type_code", Type.GetType("System.String"), ""))
            _faultZoneInfoDS.Tables.Add(stTestTSDetailsDT)

            ' Create the table for the asset info
            Dim dtAssetInfo As New DataTable("AssetInfo")
            dtAssetInfo.Columns.Add(New DataColumn("AssetID", Type.GetType("System.String"), ""))
            dtAssetInfo.Columns.Add(New DataColumn("AssetOrgSite", Type.GetType("System.String"), ""))
            dtAssetInfo.Columns.Add(New DataColumn("AssetTypeID", Type.GetType("System.String"), ""))
            dtAssetInfo.Columns.Add(New DataColumn("AssetName", Type.GetType("System.String"), ""))
            dtAssetInfo.Columns.Add(New DataColumn("AssetLocation", Type.GetType("System.String"), ""))
            dtAssetInfo.Columns.Add(New DataColumn("as_db_id", Type.GetType("System.String"), ""))
            dtAssetInfo.Columns.Add(New DataColumn("as_db_site", Type.GetType("System.String"), ""))
            dtAssetInfo.Columns.Add(New DataColumn("as_type_code", Type.GetType("System.String"), ""))
            dtAssetInfo.Columns.Add(New DataColumn("user_asset_id", Type.GetType("System.String"), ""))
            dtAssetInfo.Columns.Add(New DataColumn("AssetUUID", Type.GetType("System.String"), ""))
            ' The five optional columns are added when either the severity name or the colour code
            ' was set. Segment values alone do not create them.
            If Not (Me._belmemexSeverityName Is Nothing And Me._lcColorCode Is Nothing) Then
                dtAssetInfo.Columns.Add(New DataColumn("severityName", Type.GetType("System.String"), ""))
                dtAssetInfo.Columns.Add(New DataColumn("lc_color_code", Type.GetType("System.String"), ""))
                dtAssetInfo.Columns.Add(New DataColumn("segmentUUID", Type.GetType("System.String"), ""))
                dtAssetInfo.Columns.Add(New DataColumn("segmentSite", Type.GetType("System.String"), ""))
                dtAssetInfo.Columns.Add(New DataColumn("segmentName", Type.GetType("System.String"), ""))
            End If
            _faultZoneInfoDS.Tables.Add(dtAssetInfo)
            If Not faultZone_dataset Is Nothing Then
                faultZone_dataset = _faultZoneInfoDS.Copy
            End If
            return_ok = True
        Catch ex As Exception
            Return False
        End Try
        Return return_ok
    End Function

    ''' <summary>
    ''' Adds the single AssetInfo row from the current fields. It must follow
    ''' initializeFaultZoneDatasetTables, which creates the table, and each optional column is
    ''' written only when its field is non-Nothing.
    ''' </summary>
    Private Sub insertFaultZoneAssetInfo()
        Dim RowDT As DataRow = _faultZoneInfoDS.Tables("AssetInfo").NewRow

        RowDT("AssetUUID") = _assetUUID
        RowDT("AssetOrgSite") = _assetOrgSite
        RowDT("AssetTypeID") = _assetTypeID
        RowDT("AssetName") = _assetName
        RowDT("AssetLocation") = _assetLocation
        RowDT("as_db_id") = _asDBID
        RowDT("as_db_site") = _asDBSite
        RowDT("as_type_code") = _asTypeCode
        RowDT("user_asset_id") = _userAssetID
        If Not _belmemexSeverityName Is Nothing Then
            RowDT("severityName") = _belmemexSeverityName
        End If
        If Not _lcColorCode Is Nothing Then
            RowDT("lc_color_code") = _lcColorCode
        End If
        If Not _segmentUUID Is Nothing Then
            RowDT("segmentUUID") = _segmentUUID
        End If
        If Not _segmentSite Is Nothing Then
            RowDT("segmentSite") = _segmentSite
        End If
        If Not _segmentName Is Nothing Then
            RowDT("segmentName") = _segmentName
        End If
        _faultZoneInfoDS.Tables("AssetInfo").Rows.Add(RowDT)
    End Sub

#End Region

#Region "set test data with faultzone_definitions"
    ''' <summary>
    ''' For every template row matching this section and test type, picks the value to record (see
    ''' getDataValueBasedOnPdaMlocTypeId) and appends an AA template row for it. Exceptions are
    ''' swallowed, and the result is whatever the last fill call reported.
    ''' </summary>
    Private Function setGlobalAATemplateWithDataBasedOnFZDefinition(ByVal incoming_scalar_test_dataset As DataSet, ByVal test_type_id As String, ByVal belmemex_as_sect_id As Short, ByVal baseline_scalar_test_dataset As DataSet) As Boolean
        Dim data_is_ok As Boolean = False

        Try
            ' get all the belmemex_mloc_type_ids for a given belmemex_as_sect_id
            Dim fz_def_sel As DataRow() = _dbFZDefDS.Tables(0).Select("belmemex_as_sect_id='" & CInt(belmemex_as_sect_id) & "' and  test_type_id='" & test_type_id & "'")
            Dim current_fz_def_datarow As DataRow
            Dim data_value As String

            'find the current GMT_EVENT and belmemex_as_sect_id record's belmemex_mloc_type_id's DATA_VALUE
            For Each current_fz_def_datarow In fz_def_sel
                data_value = getDataValueBasedOnPdaMlocTypeId(current_fz_def_datarow, incoming_scalar_test_dataset)

                ' Air Gap rows (zone 5) are skipped here, since
                ' createFaultZoneAirGapDetailsAndAbstractEntry builds that zone from the ECCEN and
                ' RIC fields rather than from AA rows.
                If CInt(current_fz_def_datarow("faultzone_id").ToString) <> 5 Then
                    ' Each call overwrites data_is_ok, so the method returns the outcome of the
                    ' last processed row. Two filled rows followed by an unmatched one give False.
                    data_is_ok = fillGlobalAATemplateWithTestData(incoming_scalar_test_dataset, test_type_id, current_fz_def_datarow("belmemex_mloc_type_id").ToString, data_value, baseline_scalar_test_dataset)
                End If
            Next

        Catch ex As Exception
        End Try
        Return data_is_ok
    End Function

    ''' <summary>
    ''' Returns the first scalar reading for the template row's section and measurement type. When
    ''' the template lists additional measurement types, it then keeps the extreme value across all
    ''' of them. A missing primary reading returns "" without looking at the additional types.
    ''' </summary>
    Private Function getDataValueBasedOnPdaMlocTypeId(ByVal incoming_fz_def_datarow As DataRow, ByVal incoming_scalar_test_dataset As DataSet) As String
        Dim data_value As String = ""
        Dim qm_row() As DataRow = incoming_scalar_test_dataset.Tables("q_belmemex_test_scalar_data").Select("belmemex_as_sect_id='" & incoming_fz_def_datarow("belmemex_as_sect_id").ToString & "' and belmemex_mloc_type_id='" & incoming_fz_def_datarow("belmemex_mloc_type_id").ToString & "'")
        'find single belmemex_mloc_type_id's data_value

        If qm_row.Length > 0 Then
            data_value = qm_row(0)("data_value")
            If Not incoming_fz_def_datarow("additional_belmemex_mloc_type_id") Is DBNull.Value Then
                ' if there are multiple belmemex_mloc_types and has a value, use the lowest value (In the future if other meas-locs have lower value severity!)
                If incoming_fz_def_datarow("additional_belmemex_mloc_type_id").ToString.Trim.Length > 0 Then
                    Dim total_belmemex_mlocs As String() = (incoming_fz_def_datarow("additional_belmemex_mloc_type_id").ToString).Split(",")
                    For Each new_belmemex_mloc As String In total_belmemex_mlocs
                        qm_row = incoming_scalar_test_dataset.Tables("q_belmemex_test_scalar_data").Select("belmemex_as_sect_id='" & incoming_fz_def_datarow("belmemex_as_sect_id").ToString & "' and belmemex_mloc_type_id='" & new_belmemex_mloc & "'")
                        If qm_row.Length > 0 Then

                            ' Test type 14 keeps the smallest reading and every other type the
                            ' largest. Example with a primary reading of 3.2 and additional
                            ' readings 4.1 and 2.5: type 14 returns 2.5, the others 4.1.
                            If incoming_fz_def_datarow("test_type_id") = 14 Then
                                'Get the smallest value!
                                If qm_row(0)("data_value") < data_value Then
                                    data_value = qm_row(0)("data_value")
                                End If
                            Else
                                'Get the largest value!
                                If qm_row(0)("data_value") > data_value Then
                                    data_value = qm_row(0)("data_value")
                                End If
                            End If

                        End If
                    Next
                End If
            End If

        End If
        Return data_value
    End Function

#End Region

#Region "set test data with RIC data"
    ''' <summary>
    ''' Records the RIC reading when the template lists measurement type 114 for this section and
    ''' test type. It sets _RICBoolValue from the first scalar row of that type and appends its AA
    ''' template row.
    ''' </summary>
    Private Function setGlobalAATemplateWithRICData(ByVal incoming_scalar_test_dataset As DataSet, ByVal test_type_id As String, ByVal belmemex_as_sect_id As Integer, ByVal baseline_dataset As DataSet) As Boolean
        Dim data_is_ok As Boolean = False

        Dim sel As DataRow()
        Dim new_mloc_type_id As Integer

        Try

            ' get all the belmemex_mloc_type_ids for a given belmemex_as_sect_id
            new_mloc_type_id = 114
            'get all the datarows found in QM_STATIC FZ definitions that have a belmemex_mloc_type_id = 114
            sel = _dbFZDefDS.Tables(0).Select("belmemex_as_sect_id='" & belmemex_as_sect_id & "' and belmemex_mloc_type_id='" & new_mloc_type_id & "' and test_type_id='" & test_type_id & "'")
            If sel.Length > 0 Then
                'Finding all the "qm_RICT" row with belmemex_mloc_type_id = 114

                sel = incoming_scalar_test_dataset.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id='" & new_mloc_type_id & "'")
                If sel.Length > 0 Then
                    'This ensures that we get the latest data_value of the meas
                    Dim data_value_float As Single = CSng(sel(0)("data_value"))
                    _RICBoolValue = Convert.ToBoolean(data_value_float)
                    fillGlobalAATemplateWithTestData(incoming_scalar_test_dataset, test_type_id, new_mloc_type_id, data_value_float, baseline_dataset)
                End If
                ' Success depends only on the template entry. A test without a matching scalar row
                ' still counts as RIC found, leaving _RICBoolValue unchanged.
                data_is_ok = True
            End If
        Catch ex As Exception
            data_is_ok = False
        End Try
        Return data_is_ok
    End Function
#End Region

#Region "Eccen Rotation setting variables"
    ''' <summary>
    ''' Fills the ECCEN noise level and the four amplitude fields from one test's datasets. The Air
    ''' Gap builder reads them later.
    ''' </summary>
    Private Function setGlobalEccenVariables(ByVal incoming_scalar_test_dataset As DataSet, ByVal test_type_id As String, ByVal belmemex_as_sect_id As Integer, Optional ByVal is_sync_motor As Boolean = False) As Boolean
        Dim data_was_set As Boolean

        Try

            If incoming_scalar_test_dataset.Tables.Contains("q_belmemex_test_event_num_data") Then
                Dim eccen_noise_level As DataRow() = incoming_scalar_test_dataset.Tables("q_belmemex_test_event_num_data").Select("test_type_id=11 and belmemex_mloc_type_id= 104")
                If eccen_noise_level.Length > 0 Then
                    ' The noise level is stored negated, so a reading of 45 becomes "-45". The
                    ' amplitudes below are negated the same way, so both sides of the Air Gap
                    ' comparison share one sign.
                    _ECCEN_NoiseLevel = -eccen_noise_level(0)("data_value")
                End If
            End If


            ' For a sync motor all four amplitudes are "N\A", and the Air Gap builder shows them
            ' as N\A rather than ranking them.
            If is_sync_motor Then
                _ECCEN_LowerFirstAmp = "N\A"
                _ECCEN_LowerThirdAmp = "N\A"
                _ECCEN_UpperFirstAmp = "N\A"
                _ECCEN_UpperThirdAmp = "N\A"
            Else
                getTestScalarDataNegDataValue(incoming_scalar_test_dataset, belmemex_as_sect_id, 133, _ECCEN_LowerFirstAmp)
                getTestScalarDataNegDataValue(incoming_scalar_test_dataset, belmemex_as_sect_id, 48, _ECCEN_LowerThirdAmp)
                getTestScalarDataNegDataValue(incoming_scalar_test_dataset, belmemex_as_sect_id, 134, _ECCEN_UpperFirstAmp)
                getTestScalarDataNegDataValue(incoming_scalar_test_dataset, belmemex_as_sect_id, 166, _ECCEN_UpperThirdAmp)
            End If

            ' Returns True whenever no exception occurs, even if no readings were present and
            ' every field stays "N\A".
            data_was_set = True
        Catch ex As Exception
            data_was_set = False
        End Try
        Return data_was_set
    End Function



    ''' <summary>
    ''' The output is set to "N\A" before the lookup, so a missing row or a failed lookup leaves
    ''' "N\A". A found value is negated and stored as a string, e.g. 62 becomes "-62".
    ''' </summary>
    Private Sub getTestScalarDataNegDataValue(ByVal incoming_scalar_test_dataset As DataSet, ByVal belmemex_as_sect_id As Integer, ByVal belmemex_mloc_type_id As String, ByRef return_value As String)
        return_value = "N\A"
        Try
            Dim sel() As DataRow = incoming_scalar_test_dataset.Tables("q_belmemex_test_scalar_data").Select("belmemex_as_sect_id='" & belmemex_as_sect_id & "' and belmemex_mloc_type_id='" & belmemex_mloc_type_id & "'")

            If sel.Length > 0 Then
                return_value = -sel(0)("data_value")
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Loads the asset's AA settings (passing the asset dataset when one is given), the AA
    ''' measurement list for the asset type, and a fresh AA template dataset. This must run before
    ''' fillGlobalAATemplateWithTestData appends to _AATemplateDataDS. A failure is swallowed,
    ''' leaving the later fields unset.
    ''' </summary>
    Private Sub initGlobalAlertAlarmDatasets(Optional ByVal asset_dataset As DataSet = Nothing)
        Try
            If asset_dataset Is Nothing Then
                _assetAAsettingsDS = General.GetAASettingsDataSet(_PDL, _assetOrgSite, _assetUUID, _lcAATmpID)
            Else
                _assetAAsettingsDS = General.GetAASettingsDataSet(_PDL, _assetOrgSite, _assetUUID, _lcAATmpID, asset_dataset)
            End If

            _globalAAsettingsDS = _PDL.getAAMlocsByBelmemexList(_assetTypeID)

            _AATemplateDataDS = CType(_AA.getCalcAATemplate, DataSet)

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Appends one AA template row, taking identity, status and unit columns from the first scalar
    ''' row of the given measurement type. The supplied value is stored as both data_value and
    ''' Display_label, so it can differ from that row's own reading, e.g. when it is the largest of
    ''' several readings. Returns False when no scalar row matches or any column is missing.
    ''' </summary>
    Private Function fillGlobalAATemplateWithTestData(ByVal test_scalar_dataset As DataSet, ByVal test_type_id As String, ByVal belmemex_mloc_type_id As Short, ByVal value As Object, Optional ByVal baseline_scalar_test_dataset As DataSet = Nothing) As Boolean
        Dim data_is_ok As Boolean = False

        Try
            Dim sel() As DataRow
            sel = test_scalar_dataset.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id='" & belmemex_mloc_type_id & "'")
            If sel.Length > 0 Then
                Dim dr As DataRow = sel(0)


                'Create New Row
                Dim aaDR As DataRow = _AATemplateDataDS.Tables(0).NewRow
                aaDR("asset_org_site") = _assetOrgSite
                aaDR("asset_uuid") = _assetUUID
                aaDR("belmemex_mloc_id") = dr("belmemex_mloc_id")
                aaDR("belmemex_mloc_type_id") = dr("belmemex_mloc_type_id")
                aaDR("belmemex_mloc_base_type_id") = dr("belmemex_mloc_base_type_id")
                aaDR("belmemex_as_sect_id") = dr("belmemex_as_sect_id")
                aaDR("data_value") = value
                aaDR("data_status") = dr("lc_status")
                aaDR("Display_label") = value

                ' A baseline is attached only when a baseline dataset was passed and it holds the
                ' same measurement type. Otherwise the baseline columns stay empty.
                If Not baseline_scalar_test_dataset Is Nothing Then
                    Dim baseline_data_row() As DataRow = baseline_scalar_test_dataset.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & dr("belmemex_mloc_type_id"))
                    If baseline_data_row.Length > 0 Then
                        aaDR("baseline_value") = baseline_data_row(0)("data_value")
                        aaDR("baseline_status") = baseline_data_row(0)("lc_status")
                        aaDR("baseline_display_label") = baseline_data_row(0)("data_value")
                    End If
                End If
                aaDR("belmemex_eu_name") = dr("belmemex_eu_name")
                aaDR("belmemex_ml_name") = dr("belmemex_ml_name")
                aaDR("test_type_id") = test_type_id
                aaDR("meas_loc_UUID") = dr("meas_loc_UUID")
                ' belmemex_tech_type_id is copied only when the AA template has that column. Every
                ' other column named here must exist, or the row is dropped and False is returned.
                If _AATemplateDataDS.Tables(0).Columns.Contains("belmemex_tech_type_id") Then
                    aaDR("belmemex_tech_type_id") = dr("belmemex_tech_type_id")
                End If

                aaDR("eu_db_site") = dr("eu_db_site")
                aaDR("eu_db_id") = dr("eu_db_id")
                aaDR("eu_type_code") = dr("eu_type_code")
                aaDR("tech_class_name") = dr("tech_class_name")

                _AATemplateDataDS.Tables(0).Rows.Add(aaDR)
                data_is_ok = True
            End If
        Catch ex As Exception
            data_is_ok = False
        End Try

        Return data_is_ok
    End Function


    ''' <summary>
    ''' Builds every zone in zone_ordering_seq order, choosing the insulation, Air Gap or generic
    ''' builder by zone id. Details and Abstract must already exist, along with the scalar, AA and
    ''' template data. An empty template returns False.
    ''' </summary>
    Private Function createFaultZoneDetailAndAbstractEntriesViaTemplate() As Boolean

        Try
            Dim sel() As DataRow
            Dim prevFaultZone As Integer = -1
            Dim faultZone_ID As Integer = -1

            sel = _dbFZDefDS.Tables(0).Select("", "zone_ordering_seq asc")
            If sel.Length > 0 Then
                For Each drRow As DataRow In sel
                    ' A zone is built when its id differs from the previous row's, so each run of
                    ' rows with the same id is built once. Rows of one zone must sort together, or
                    ' that zone is built again.
                    If prevFaultZone <> drRow("FaultZone_id") Then
                        prevFaultZone = drRow("FaultZone_id")
                        faultZone_ID = drRow("FaultZone_id")

                        'Build the details and the abstract entry

                        Select Case faultZone_ID
                            Case 2
                                ' Asset types 4 and 8 use the is_dc_asset branch, which tracks
                                ' measurement type 171 in _fzDifferential. All other types track
                                ' 88 in _fzCTG.
                                If _assetTypeID = 4 Or _assetTypeID = 8 Then
                                    createFaultZoneInsulationDetailAndAbstractEntry(faultZone_ID, True, _fzDifferential)
                                Else
                                    createFaultZoneInsulationDetailAndAbstractEntry(faultZone_ID, False, _fzCTG)
                                End If
                            Case 5
                                'create FaultZone Air Gap tree folder
                                createFaultZoneAirGapDetailsAndAbstractEntry()

                            Case Else
                                ' Only the generic builder can stop the loop: its False ends the
                                ' whole build with False. The insulation and Air Gap results are
                                ' ignored.
                                If createFaultZoneDetailAndAbstractEntry(faultZone_ID) = False Then
                                    Return False
                                End If
                        End Select


                    End If

                Next
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Writes one Details row per template row of the zone, in layout order, then adds the zone's
    ''' Abstract row. createFaultZoneAbstractEntry reads the Details rows added here, so it runs
    ''' after them. Returns False only when an exception escapes.
    ''' </summary>
    Private Function createFaultZoneDetailAndAbstractEntry(faultzone_id As String) As Boolean

        Try
            Dim d2() As DataRow
            Dim drRow As DataRow()
            Dim detRow As DataRow

            Dim drF As DataRow  'The fault zone def data
            Dim drAAData As DataRow()
            Dim tempStr As String
            Dim InnerFaultCond As enumSeverityRank 'fault zone existing condition
            Dim bg_color As String
            Dim is_TestChecked As Boolean

            drRow = _dbFZDefDS.Tables(0).Select("faultzone_id='" & faultzone_id & "'", "layout_index Asc")


            For Each drF In drRow
                detRow = _faultZoneInfoDS.Tables("Details").NewRow
                tempStr = drF("test_type_id")
                is_TestChecked = False
                drAAData = Nothing

                ' A template row shows data only when a scalar_data row exists for its test type
                ' and an AA batch row matches its measurement type, section and test type.
                ' Anything else falls through to the Not Tested values below.
                If _assetTestScalarDataDS.Tables(0).Select("test_type_id='" & tempStr & "'").Length > 0 Then

                    Dim belmemex_as_sect_id As String = drF("belmemex_as_sect_id")
                    drAAData = _AATemplateDataDS.Tables("AABatchData").Select("belmemex_mloc_type_id='" & drF("belmemex_mloc_type_id") & "'And belmemex_as_sect_id='" & belmemex_as_sect_id & "' And test_type_id='" & drF("test_type_id") & "'")

                    If drAAData.Length <> 0 Then
                        'Get the FaultZone final condition
                        InnerFaultCond = enumSeverityRank.Good_neg1

                        detRow("tech_class_name") = drAAData(0)("tech_class_name")

                        'value is 0 then use the data value from ALM
                        If drAAData(0)("data_status") = 0 Then
                            detRow("Value") = drAAData(0)("data_value")
                        Else
                            'value is 1 (non-0) then use the display_label
                            detRow("Value") = drAAData(0)("display_label")
                        End If

                        If Not drAAData(0)("severity_rank") Is DBNull.Value Then
                            InnerFaultCond = drAAData(0)("severity_rank")
                        End If

                        ' The row's back colour is the AA display_color converted to an integer.
                        ' The string itself also chooses the text style below.
                        detRow("backColor") = General.convertRGBStringToInteger(drAAData(0)("display_color"))
                        bg_color = drAAData(0)("display_color")
                        detRow("meas_loc_UUID") = drAAData(0)("meas_loc_UUID")

                        ' White bold text goes on the Observe blue and Severe red backgrounds,
                        ' plain black on white, and bold black on any other colour, e.g. yellow.
                        Select Case bg_color
                            Case "0,128,255", "255,0,0"
                                detRow("foreColor") = _intColorWHITE
                                detRow("bold") = True

                            Case "255,255,255"
                                detRow("foreColor") = _intColorBLACK
                                detRow("bold") = False

                            Case Else
                                detRow("foreColor") = _intColorBLACK
                                detRow("bold") = True
                        End Select

                        ' The test date and Tag come from the scalar_data row for this test type
                        ' and section. is_TestChecked is set only when that row exists, so an AA
                        ' match without it still ends as Not Tested.
                        d2 = _assetTestScalarDataDS.Tables(0).Select("test_type_id='" & tempStr & "' and belmemex_as_sect_id='" & belmemex_as_sect_id & "'")

                        If d2.Length > 0 Then
                            detRow("TestDate") = d2(0)("MaxOfgmt_event")
                            detRow("Tag") = d2(0)

                            ' A numeric corrected-resistance value is checked against the asset
                            ' summary. A deviation of 10% or more restyles the cell with the
                            ' Caution colours. Only the colours change;
                            ' createFaultZoneAbstractEntry computes the zone rank from AA data.
                            If drF("belmemex_mloc_type_id") = mLocTypeName.CORRECTED_RESISTANCE Then
                                Dim parsed_value As Single
                                If Single.TryParse(CStr(detRow("Value")), parsed_value) Then
                                    If TempCorrectedNPFieldResist_PercentDeviationGreater(10, CSng(detRow("Value"))) Then
                                        InnerFaultCond = enumSeverityRank.Caution
                                        Dim caption_cond As New CellProp
                                        caption_cond = getSeverityCaption(InnerFaultCond)
                                        detRow("foreColor") = caption_cond.fgColor
                                        detRow("backColor") = caption_cond.bgColor
                                    End If
                                End If
                            End If
                            is_TestChecked = True
                        End If

                    End If
                End If

                If is_TestChecked = False Then
                    detRow("backColor") = _intColorWHITE
                    detRow("forecolor") = _intColorBLACK
                    detRow("bold") = False
                    detRow("Value") = _NOT_TESTED
                    detRow("TestDate") = ""
                End If

                detRow("belmemex_mloc_base_type_id") = drF("belmemex_mloc_base_type_id")
                detRow("TestTypeLabel") = drF("display_label")
                detRow("SubZone") = drF("sub_zone_name")
                detRow("SubZone_Id") = drF("sub_faultzone_id")
                detRow("FaultZone") = drF("faultzone_name")
                detRow("FaultZone_ID") = faultzone_id
                ' The test type columns get their own Try, so a template without them still
                ' produces the row.
                Try
                    detRow("TestTypeName") = drF("test_type_name")
                    detRow("TestTypeId") = drF("test_type_id")

                Catch ex As Exception
                    'do nothing 
                End Try

                Try
                    ' Unit identifiers are copied only when an AA row was found for this template
                    ' row.
                    If (Not drAAData Is Nothing) Then
                        If Not drAAData.Length = 0 Then
                            detRow("eu_db_site") = drAAData(0)("eu_db_site")
                            detRow("eu_db_id") = drAAData(0)("eu_db_id")
                            detRow("eu_type_code") = drAAData(0)("eu_type_code")
                        End If
                    End If
                Catch ex As Exception
                    'do nothing 
                End Try

                'Add the detail row
                _faultZoneInfoDS.Tables("Details").Rows.Add(detRow)
            Next

            ' Calculate the abstract and passed
            createFaultZoneAbstractEntry(faultzone_id)
            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Builds the insulation zone like the generic builder and also tracks the worst rank of four
    ''' measurement types. Measurement 56 goes to _fzPI and 15 to _fzRTG. 171 goes to the ByRef
    ''' field when is_dc_asset is True, and 88 when it is False. All three trackers start at
    ''' NotTested for each run. The zone's Abstract row follows the details.
    ''' </summary>
    Private Function createFaultZoneInsulationDetailAndAbstractEntry(ByVal faultzone_id As String, ByVal is_dc_asset As Boolean, ByRef global_fz_field As enumSeverityRank) As Boolean

        Try
            Dim d2() As DataRow
            Dim drRow As DataRow()
            Dim detRow As DataRow
            Dim drF As DataRow  'The fault zone def data
            Dim drAAData As DataRow()
            Dim tempStr As String
            Dim InnerFaultCond As Integer 'fault zone existing condition
            Dim bg_color As String
            Dim is_TestChecked As Boolean

            _fzPI = enumSeverityRank.NotTested
            _fzRTG = enumSeverityRank.NotTested
            global_fz_field = enumSeverityRank.NotTested


            drRow = _dbFZDefDS.Tables(0).Select("faultzone_id='" & faultzone_id & "'", "layout_index Asc")

            For Each drF In drRow
                is_TestChecked = False

                detRow = _faultZoneInfoDS.Tables("Details").NewRow
                tempStr = drF("test_type_id")

                If _assetTestScalarDataDS.Tables(0).Select("test_type_id='" & tempStr & "'").Length > 0 Then

                    Dim belmemex_as_sect_id As String = drF("belmemex_as_sect_id")
                    ' Unlike the generic builder, this AA lookup ignores test_type_id, so the
                    ' first AA row for the measurement type and section is used whichever test
                    ' produced it.
                    drAAData = _AATemplateDataDS.Tables("AABatchData").Select("belmemex_mloc_type_id='" & drF("belmemex_mloc_type_id") & "'And belmemex_as_sect_id='" & belmemex_as_sect_id & "'")

                    'Get the FaultZone final condition
                    InnerFaultCond = -1
                    ' InnerFaultCond starts at -1 (Good_neg1). It takes the AA severity_rank when
                    ' the status is 0, or becomes -3 (InsufficientData) for a non-zero status.
                    If drAAData.Length > 0 Then
                        'value is 0 then use the data value from ALM
                        If drAAData(0)("data_status") = 0 Then
                            detRow("Value") = drAAData(0)("data_value")
                            If Not drAAData(0)("severity_rank") Is DBNull.Value Then
                                InnerFaultCond = drAAData(0)("severity_rank")
                            End If
                        Else
                            'value is 1 (non-0) then use the display_label
                            detRow("Value") = drAAData(0)("display_label")
                            InnerFaultCond = -3
                        End If

                        detRow("backColor") = General.convertRGBStringToInteger(drAAData(0)("display_color"))
                        bg_color = drAAData(0)("display_color")

                        Select Case bg_color
                            Case "0,128,255", "255,0,0"
                                detRow("foreColor") = _intColorWHITE
                                detRow("bold") = True

                            Case "255,255,255"
                                detRow("foreColor") = _intColorBLACK
                                detRow("bold") = False

                            Case Else
                                detRow("foreColor") = _intColorBLACK
                                detRow("bold") = True
                        End Select

                        d2 = _assetTestScalarDataDS.Tables(0).Select("test_type_id='" & tempStr & "' and belmemex_as_sect_id='" & belmemex_as_sect_id & "'")

                        If d2.Length > 0 Then
                            detRow("TestDate") = d2(0)("MaxOfgmt_event")
                            detRow("Tag") = d2(0)
                        End If

                        ' categorize the fz_condition
                        Select Case CInt(drF("belmemex_mloc_type_id"))
                            Case 56
                                If _fzPI < InnerFaultCond Then
                                    _fzPI = InnerFaultCond
                                End If
                            Case 15
                                If _fzRTG < InnerFaultCond Then
                                    _fzRTG = InnerFaultCond
                                End If
                            Case 171
                                If is_dc_asset Then
                                    If global_fz_field < InnerFaultCond Then
                                        global_fz_field = InnerFaultCond
                                    End If
                                End If
                            Case 88
                                If Not is_dc_asset Then
                                    If global_fz_field < InnerFaultCond Then
                                        global_fz_field = InnerFaultCond
                                    End If
                                End If
                        End Select


                        is_TestChecked = True
                    End If
                End If

                If is_TestChecked = False Then
                    detRow("backColor") = _intColorWHITE
                    detRow("forecolor") = _intColorBLACK
                    detRow("bold") = False
                    detRow("Value") = _NOT_TESTED
                    detRow("TestDate") = ""
                End If

                detRow("belmemex_mloc_base_type_id") = drF("belmemex_mloc_base_type_id")
                detRow("TestTypeLabel") = drF("display_label")
                detRow("SubZone") = drF("sub_zone_name")
                detRow("SubZone_Id") = drF("sub_faultzone_id")
                detRow("FaultZone") = drF("faultzone_name")
                detRow("FaultZone_ID") = faultzone_id
                detRow("TestTypeName") = drF("test_type_name")
                detRow("TestTypeId") = drF("test_type_id")

                'Add the detail row
                _faultZoneInfoDS.Tables("Details").Rows.Add(detRow)
            Next

            ' Calculate the abstract
            createFaultZoneAbstractEntry(faultzone_id)
            ' An exception skips this Return and the function gives its Boolean default, False.
            Return True
        Catch ex As Exception
        End Try


    End Function

    ''' <summary>
    ''' Builds the Air Gap zone (id 5). ECCEN rows are scored by how far each amplitude lies from
    ''' the noise level, and the other rows show the RIC value. The number of red and yellow
    ''' amplitudes, together with the RIC value and the found flags, then sets the single Abstract
    ''' rank.
    ''' </summary>
    Private Function createFaultZoneAirGapDetailsAndAbstractEntry() As Boolean
        Dim FZName As String = MultiLang.Translate("Air Gap")
        Dim FZid As String = 5
        Dim drF As DataRow
        Dim drRow() As DataRow
        Dim bg_color As String = _intColorWHITE
        Dim fg_color As String = _intColorBLACK
        Dim bold_value As Boolean
        Dim c2() As DataRow
        Dim y2 As DataRow

        'Temp Variables:
        Dim redCtr, yellowCtr As Short
        Dim InnerFaultCond As enumSeverityRank
        Dim eccen_test_exists As Boolean
        Dim average_amps As Single
        Dim noise_diff_value As String = ""

        Try
            ' Template rows for zone 5, in layout order. A row whose test type has no scalar_data
            ' row shows Not Tested.
            drRow = _dbFZDefDS.Tables(0).Select("faultzone_id='" & FZid & "'", "layout_index Asc")

            For Each drF In drRow

                'Create a detail record
                y2 = _faultZoneInfoDS.Tables("Details").NewRow

                'Get the applicable measloc
                c2 = _assetTestScalarDataDS.Tables(0).Select("test_type_id='" & drF("test_type_id") & "'")

                If c2.Length > 0 Then
                    ' Rows of test type 11 take one of the four amplitude fields by measurement
                    ' type. Rows of every other test type in this zone show _RICBoolValue.
                    If drF("test_type_id") = 11 Then
                        'run eccen_file
                        Select Case CStr(drF("belmemex_mloc_type_id"))
                            Case 48
                                noise_diff_value = _ECCEN_LowerThirdAmp
                            Case 133
                                noise_diff_value = _ECCEN_LowerFirstAmp
                            Case 134
                                noise_diff_value = _ECCEN_UpperFirstAmp
                            Case 166
                                noise_diff_value = _ECCEN_UpperThirdAmp
                        End Select

                        ' Empty, "0" and "N\A" count as no reading. Anything else must convert to
                        ' a number, or the exception ends the zone with False.
                        If Not (noise_diff_value = "" Or noise_diff_value = "0" Or noise_diff_value = "N\A") Then
                            eccen_test_exists = True

                            average_amps = Math.Abs(CDbl(noise_diff_value) - CDbl(_ECCEN_NoiseLevel))
                            ' Both operands are converted to numbers for this comparison. With "45.0"
                            ' as noise level, "62.0" sorts above it and becomes -17, while "25.0"
                            ' stays +20.
                            If CDbl(noise_diff_value) > CDbl(_ECCEN_NoiseLevel) Then
                                average_amps = -average_amps
                            End If

                            ' A difference of 20 or more is red and counts toward redCtr, 15 up to
                            ' 20 is yellow and counts toward yellowCtr, and anything less is
                            ' white. Example with noise "-45": "-65" gives 20 (red), "-61" gives
                            ' 16 (yellow), and "-40" lies above the noise, becomes -5 and stays
                            ' white.
                            If average_amps >= 20 Then
                                bg_color = _intColorRED
                                fg_color = _intColorWHITE
                                bold_value = True
                                redCtr = redCtr + 1
                            Else
                                If average_amps >= 15 Then
                                    bg_color = _intColorYELLOW
                                    fg_color = _intColorBLACK
                                    bold_value = True
                                    yellowCtr = yellowCtr + 1
                                Else
                                    bg_color = _intColorWHITE
                                    fg_color = _intColorBLACK
                                    bold_value = False
                                End If
                            End If

                            y2("Value") = average_amps
                        Else
                            ' "N\A" readings show the translated N\A, while empty or "0" readings
                            ' show Not Saved. Neither counts toward the red or yellow totals.
                            If noise_diff_value = "N\A" Then
                                y2("Value") = MultiLang.Translate("N\A")
                            Else
                                y2("Value") = MultiLang.Translate("Not Saved")
                            End If

                            y2("TestDate") = ""
                            bg_color = _intColorWHITE
                            fg_color = _intColorBLACK
                            bold_value = False
                        End If
                    Else
                        y2("Value") = _RICBoolValue
                        bg_color = _intColorWHITE
                        fg_color = _intColorBLACK
                        bold_value = False
                    End If

                    y2("backColor") = bg_color
                    y2("foreColor") = fg_color
                    y2("bold") = bold_value
                    y2("TestDate") = c2(0)("MaxOfgmt_event")
                    y2("Tag") = c2(0)


                    ' get the eu_db_site and eu_db_id
                    Try
                        ' Measurement identifiers come from the test's own TestDataDataSet. A
                        ' missing table or row just leaves them empty.
                        Dim current_data_set As DataSet = c2(0)("TestDataDataSet")
                        Dim current_correct_sv_rows() As DataRow = current_data_set.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = '" & drF("belmemex_mloc_type_id").ToString & "'")
                        If current_correct_sv_rows.Length > 0 Then
                            y2("meas_loc_UUID") = current_correct_sv_rows(0)("meas_loc_UUID")
                            y2("eu_db_site") = current_correct_sv_rows(0)("eu_db_site")
                            y2("eu_db_id") = current_correct_sv_rows(0)("eu_db_id")
                            y2("eu_type_code") = current_correct_sv_rows(0)("eu_type_code")
                        End If


                    Catch ex As Exception
                        'do nothing
                    End Try

                Else
                    y2("Value") = _NOT_TESTED
                    y2("TestDate") = ""
                    y2("backColor") = _intColorWHITE
                    y2("foreColor") = _intColorBLACK
                    y2("bold") = bold_value
                End If

                'belmemex_mloc_base_type_id to do fz_graphical chart
                y2("belmemex_mloc_base_type_id") = drF("belmemex_mloc_base_type_id")

                y2("TestTypeLabel") = drF("display_label")
                y2("SubZone") = drF("sub_zone_name")
                y2("SubZone_Id") = drF("sub_faultzone_id")
                y2("FaultZone") = drF("faultzone_name")
                y2("FaultZone_ID") = FZid
                y2("TestTypeName") = drF("test_type_name")
                y2("TestTypeId") = drF("test_type_id")

                'Add the detail row
                _faultZoneInfoDS.Tables("Details").Rows.Add(y2)


            Next
            ' The starting rank is Good_zero. Every branch below reassigns it except the last
            ' nested case, which only confirms Good_zero.
            InnerFaultCond = enumSeverityRank.Good_zero

            ' With RIC found: no ECCEN reading and RIC False gives InsufficientData. Three or more
            ' reds with RIC True give Severe. RIC True alone, or three or more reds and yellows
            ' combined, gives Caution. Example: red 1, yellow 2, RIC False gives Caution; red 2,
            ' yellow 0, RIC False gives Good_zero.
            If _RICFound Then
                If Not eccen_test_exists And Not _RICBoolValue Then
                    InnerFaultCond = enumSeverityRank.InsufficientData
                Else
                    If redCtr >= 3 And _RICBoolValue Then
                        InnerFaultCond = enumSeverityRank.Severe
                    Else
                        If (redCtr >= 3 And Not _RICBoolValue) Or (redCtr + yellowCtr >= 3) Or yellowCtr >= 3 Or _RICBoolValue Then
                            InnerFaultCond = enumSeverityRank.Caution
                        Else
                            If redCtr <= 2 And Not _RICBoolValue Then
                                InnerFaultCond = enumSeverityRank.Good_zero
                            End If
                        End If
                    End If
                End If
            Else
                ' Without RIC, three or more reds and yellows combined give Caution. Fewer give
                ' InsufficientData if ECCEN data was found, and NotTested otherwise, so Good_zero
                ' is never reached here.
                If (redCtr + yellowCtr) >= 3 Then
                    InnerFaultCond = enumSeverityRank.Caution
                Else
                    If (_EccenFound) Then
                        InnerFaultCond = enumSeverityRank.InsufficientData
                    Else
                        InnerFaultCond = enumSeverityRank.NotTested
                    End If
                End If
            End If

            ' The Abstract row takes its caption and colours from the final rank, and stores the
            ' rank as an integer in the string severity_rank column.
            Dim CaptionCond As CellProp = getSeverityCaption(InnerFaultCond)

            Dim severity_rank As Integer = InnerFaultCond

            y2 = _faultZoneInfoDS.Tables("Abstract").NewRow

            'Add to the global variables;
            y2("FaultZone") = FZName
            y2("FaultZone_ID") = FZid
            y2("Condition") = CaptionCond.caption 'outer_caption
            y2("backColor") = CaptionCond.bgColor
            y2("foreColor") = CaptionCond.fgColor
            y2("bold") = CaptionCond.isBold
            y2("severity_rank") = severity_rank

            _faultZoneInfoDS.Tables("Abstract").Rows.Add(y2)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps a rank to its translated caption, colours and boldness. Good_neg1, Good_zero and any
    ''' unlisted value fall to Normal on green. An exception returns an empty CellProp.
    ''' </summary>
    Private Function getSeverityCaption(ByVal Severity As enumSeverityRank) As CellProp
        Try
            Dim cell_property As New CellProp
            cell_property.severity = CInt(Severity)

            Select Case Severity
                Case enumSeverityRank.InsufficientData
                    cell_property.caption = MultiLang.Translate("Insufficient Data")
                    cell_property.bgColor = _intColorWHITE
                    cell_property.fgColor = _intColorBLACK
                    cell_property.isBold = False
                Case enumSeverityRank.NotTested
                    cell_property.caption = _NOT_TESTED
                    cell_property.bgColor = _intColorWHITE
                    cell_property.fgColor = _intColorBLACK
                    cell_property.isBold = False
                Case enumSeverityRank.Observe
                    cell_property.caption = MultiLang.Translate("Observe")
                    cell_property.bgColor = General.convertRGBStringToInteger("0,128,255")
                    cell_property.fgColor = _intColorWHITE
                    cell_property.isBold = True
                Case enumSeverityRank.Caution
                    cell_property.caption = MultiLang.Translate("Caution")
                    cell_property.bgColor = _intColorYELLOW
                    cell_property.fgColor = _intColorBLACK
                    cell_property.isBold = False
                Case enumSeverityRank.Severe
                    cell_property.caption = MultiLang.Translate("Severe")
                    cell_property.bgColor = _intColorRED
                    cell_property.fgColor = _intColorWHITE
                    cell_property.isBold = True
                Case Else
                    cell_property.caption = MultiLang.Translate("Normal")
                    cell_property.bgColor = General.convertRGBStringToInteger("0,255,0")
                    cell_property.fgColor = _intColorBLACK
                    cell_property.isBold = False
            End Select

            Return cell_property
        Catch ex As Exception
            Return New CellProp
        End Try
    End Function

    ''' <summary>
    ''' Computes one zone's Abstract row from the Details rows already written for it. Each detail
    ''' counts only if its test was processed and an AA row exists. The zone takes the worst counted
    ''' rank, but any AA row with a non-zero status makes the whole zone InsufficientData.
    ''' </summary>
    Private Sub createFaultZoneAbstractEntry(ByVal faultzone_id As Integer)
        Dim d1() As DataRow
        Dim d2() As DataRow
        Dim d3() As DataRow
        Dim d4() As DataRow
        Dim drF As DataRow
        Dim y2 As DataRow
        Dim innerFaultCond As enumSeverityRank
        ' This starts at -3 (InsufficientData), the lowest rank, so any tested or NotTested detail
        ' raises it.
        Dim ovrFaultCond As Integer = -3
        Dim x As CellProp
        Dim tempStr, tempStr2 As String
        Dim tester As Boolean
        Dim faultZone_name As String = ""

        Try
            'find the fault zone name given the faultzone_id
            d1 = _dbFZDefDS.Tables(0).Select("faultzone_id='" & faultzone_id & "'")
            If d1.Length > 0 Then
                faultZone_name = d1(0)("faultzone_name")
            End If

            'Get all of the faultzone folders entries for a specific faultzone_id! 
            d3 = _faultZoneInfoDS.Tables("Details").Select("FaultZone_ID='" & faultzone_id & "'")
            For Each drF In d3
                tester = False

                'This is the test_type_id
                tempStr2 = drF("TestTypeId")

                If _assetTestScalarDataDS.Tables(0).Select("test_type_id='" & tempStr2 & "'").Length > 0 Then

                    tempStr = "test_type_id='" & tempStr2 & "' "
                    ' For a detail with a sub zone, the test lookup is narrowed to the section the
                    ' template gives that sub zone. Without one, any section of the test type
                    ' qualifies.
                    If Not drF("subzone") Is DBNull.Value Then
                        If Not drF("subzone") = "" Then
                            'use subzone
                            Dim sel = _dbFZDefDS.Tables(0).Select("faultzone_id='" & faultzone_id & "' And sub_faultzone_id='" & drF("SubZone_id") & "'")
                            If sel.Length > 0 Then
                                tempStr = tempStr & " and belmemex_as_sect_id='" & sel(0)("belmemex_as_sect_id") & "'"
                            End If
                        End If
                    End If

                    If _assetTestScalarDataDS.Tables(0).Select(tempStr).Length > 0 Then


                        'Search for the fault zone definition for specific faultzone_id and belmemex_mloc_base_type_id and test_type_id..  (_drF have also belmemex_mloc_type_id)
                        'because we have the specific belmemex_mloc_type_id
                        d4 = _dbFZDefDS.Tables(0).Select("faultzone_id='" & faultzone_id & "' and belmemex_mloc_base_type_id='" & drF("belmemex_mloc_base_type_id") & "' and test_type_id='" & drF("TestTypeId") & "'", "layout_index Asc")

                        If d4.Length > 0 Then
                            'Get the global status for the given belmemex_mloc_type_id we were looking at
                            d2 = _AATemplateDataDS.Tables("AABatchData").Select("belmemex_mloc_type_id='" & d4(0)("belmemex_mloc_type_id") & "'And belmemex_as_sect_id='" & d4(0)("belmemex_as_sect_id") & "'")

                            If d2.Length > 0 Then
                                tester = True
                                'The status is equal to zero 0
                                If d2(0)("data_status") = 0 Then
                                    ' When severity_rank is DBNull, innerFaultCond keeps the value
                                    ' from the previous detail, or 0 for the first.
                                    If Not d2(0)("severity_rank") Is DBNull.Value Then
                                        innerFaultCond = d2(0)("severity_rank")
                                    End If
                                Else
                                    ovrFaultCond = -3
                                    Exit For
                                End If
                            End If

                        End If
                    End If
                End If

                ' A detail whose test, template or AA row is missing counts as NotTested (-2).
                If Not tester Then
                    innerFaultCond = enumSeverityRank.NotTested
                End If

                'Can be alter, set the outer condition to the WORST innercontion.
                If innerFaultCond > ovrFaultCond Then
                    ovrFaultCond = innerFaultCond
                End If

            Next

            ' Example: details at -2, 1 and 5 give 5, shown as Caution on yellow.
            x = getSeverityCaption(ovrFaultCond)

            y2 = _faultZoneInfoDS.Tables("Abstract").NewRow

            y2("FaultZone") = MultiLang.Translate(faultZone_name)
            y2("FaultZone_ID") = faultzone_id
            If Not x Is Nothing Then
                y2("Condition") = x.caption
                y2("backColor") = x.bgColor
                y2("foreColor") = x.fgColor
                y2("bold") = x.isBold
            End If
            y2("severity_rank") = ovrFaultCond

            'Add the detail row
            _faultZoneInfoDS.Tables("Abstract").Rows.Add(y2)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns a minimal report for an asset that cannot be calculated. It resets the output
    ''' tables, adds the AssetInfo row and adds one Abstract row reading "Not Available" with an
    ''' empty condition and white colours. An exception returns Nothing.
    ''' </summary>
    Function createInvalidFaultZoneDataSet() As DataSet
        Try
            Dim defaultBgColor As Integer = _intColorWHITE
            Dim faultZoneAbstractDT As DataTable
            Dim FZNames(0) As String
            Dim name As String
            Dim InsertRow As DataRow

            ' This enables only areas that have been correctly defined. Check MDIParent1.Menu for FaultZone Template.  
            initializeFaultZoneDatasetTables()
            insertFaultZoneAssetInfo()
            faultZoneAbstractDT = _faultZoneInfoDS.Tables("Abstract")

            FZNames(0) = MultiLang.Translate("Not Available")
            For Each name In FZNames
                InsertRow = faultZoneAbstractDT.NewRow
                InsertRow("FaultZone") = name
                InsertRow("Condition") = ""
                InsertRow("backcolor") = defaultBgColor
                InsertRow("forecolor") = defaultBgColor
                InsertRow("bold") = False
                _faultZoneInfoDS.Tables("Abstract").Rows.Add(InsertRow)
            Next

            Return _faultZoneInfoDS
        Catch ex As Exception
            Return Nothing
        End Try


    End Function


#Region "belmemex_mloc_type_id overrides Section of FaultZone"
    ''' <summary>
    ''' Adjusts a finished report in place. A rotor base type 30 value of 0 or less becomes Not
    ''' Saved, and zone 4's abstract is forced to InsufficientData. For base type 64, a value of 0
    ''' or less becomes Not Saved, and a value of 4 forces the same zone 4 abstract. Rows already
    ''' Not Tested are left alone.
    ''' </summary>
    Private Sub checkFaultZoneRotorFpAmpValuesAndSeverity(ByRef faultzones_dataset As DataSet)
        Dim sel() As DataRow

        'Rotor FP Amp
        sel = faultzones_dataset.Tables("Details").Select("belmemex_mloc_base_type_id = '30'")
        If sel.Length > 0 Then
            If Not sel(0)("value") = _NOT_TESTED Then
                'value <=0 => not saved
                If sel(0)("value") <= 0 Then
                    'not saved
                    sel(0)("value") = MultiLang.Translate("Not Saved")
                    sel(0)("forecolor") = 0
                    sel(0)("backcolor") = 16777215
                    sel(0)("bold") = False

                    'set abstract
                    sel = faultzones_dataset.Tables("Abstract").Select("faultzone_id = 4")
                    If sel.Length > 0 Then
                        sel(0)("Condition") = MultiLang.Translate("Insufficient Data")
                        sel(0)("forecolor") = 0
                        sel(0)("backcolor") = 16777215
                        sel(0)("bold") = False
                        sel(0)("severity_rank") = CInt(enumSeverityRank.InsufficientData)
                    End If
                End If
            End If

        End If

        'ComFault
        sel = faultzones_dataset.Tables("Details").Select("belmemex_mloc_base_type_id = '64'")
        ' The value is matched as a string against numeric cases, relying on the late-bound
        ' conversion of each Case comparison. Any other value leaves the rows unchanged.
        If sel.Length > 0 AndAlso Not sel(0)("value").ToString = _NOT_TESTED Then
            Select Case sel(0)("value").ToString
                Case Is <= 0
                    sel(0)("value") = MultiLang.Translate("Not Saved")
                    sel(0)("forecolor") = 0
                    sel(0)("backcolor") = 16777215
                    sel(0)("bold") = False
                Case 4
                    sel = faultzones_dataset.Tables("Abstract").Select("faultzone_id = 4")
                    If sel.Length > 0 Then
                        sel(0)("Condition") = MultiLang.Translate("Insufficient Data")
                        sel(0)("forecolor") = 0
                        sel(0)("backcolor") = 16777215
                        sel(0)("bold") = False
                        sel(0)("severity_rank") = CInt(enumSeverityRank.InsufficientData)
                    End If
                Case Else
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Compares a saved corrected resistance with one expected from the asset summary. Returns True
    ''' when the relative deviation reaches percent_deviation percent. Missing summary rows, or any
    ''' exception, give False, including the function's default return when the threshold is not
    ''' met.
    ''' </summary>
    Private Function TempCorrectedNPFieldResist_PercentDeviationGreater(ByVal percent_deviation As Single, ByVal saved_value As Single) As Boolean
        Try
            Dim asset_dataset As DataSet

            asset_dataset = _PDL.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)
            Dim corrected_resist As Single
            Dim non_corrected_resist As Single
            Dim sel As DataRow()

            ' Summary types 30 and 26 supply the two resistances. If either is absent, the check
            ' reports no deviation.
            sel = asset_dataset.Tables("q_belmemex_as_sum").Select("belmemex_as_nc_type_id='30'")
            If sel.Length > 0 Then
                corrected_resist = sel(0)("data_value")
            Else
                Return False
            End If

            sel = asset_dataset.Tables("q_belmemex_as_sum").Select("belmemex_as_nc_type_id='26'")
            If sel.Length > 0 Then
                non_corrected_resist = sel(0)("data_value")
            Else
                Return False
            End If

            Dim temp_corrected_resist As Single
            Dim temp_neg_corrected_resist As Single

            temp_corrected_resist = corrected_resist / non_corrected_resist

            ' At 40 the formula reduces to the ratio itself, because 1 + 0.00426 × 40 = 1.1704.
            ' Other temperatures scale it, e.g. a ratio of 1.5 at 20 gives 1.1704 × 1.5 / 1.0852 ≈
            ' 1.618.
            If _STANDARD_FieldTemp = 40 Then
                temp_neg_corrected_resist = temp_corrected_resist
            Else
                temp_neg_corrected_resist = (1.1704 * temp_corrected_resist / (1 + 0.00426 * _STANDARD_FieldTemp))
            End If

            Dim deviation As Single
            ' The deviation is taken relative to the saved value and made positive. With a saved
            ' value of 2.0 and an expected 1.8 it is 0.1, which meets a 10 percent threshold
            ' (0.10) and returns True.
            deviation = (saved_value - temp_neg_corrected_resist) / saved_value

            If deviation < 0 Then
                deviation = deviation * -1
            End If

            If deviation >= percent_deviation / 100 Then
                Return True
            End If
        Catch ex As Exception
        End Try
    End Function
#End Region

End Class
End Namespace
