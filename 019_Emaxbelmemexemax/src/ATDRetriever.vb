' Fills an ActiveTestData object's shared "com" fields from one of three sources: the selected
' test history entry, the currently selected asset and test, or a chart description used for
' reporting. The public entry points pick the source, then fetch the asset summary list and run
' the test-type-specific initial calculations, in that order, so the calculators see a fully
' populated com block. The selection state comes from references.ActiveSelection, which is also
' written back to: the parsed test setup, the tech type id, the event UUID and a cached assets
' list. When raw test data cannot be loaded, the loaders report the error, append details to a
' dated log file under an ErrorLog folder beside the assembly, and return early without throwing.
Imports belmemex.util.selection
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects

Public Class ATDRetriever

    ''' <summary>
    ''' Holds the shared references passed to the constructor; every data lookup (Pdo), UI setting
    ''' and the selection state are reached through it.
    ''' </summary>
    Private references As ReferenceObjects

    Public Sub New(ByRef refs As ReferenceObjects)
        references = refs
    End Sub

    ''' <summary>
    ''' Chooses the loader by com.m_Mode, then loads the asset summary and runs the initial
    ''' calculations. The sampling frequency factor step runs only after the history and report
    ''' loaders, not after the active selection loader. A mode matching no Case loads nothing but
    ''' still gets the summary and calculations. Exceptions are rethrown unchanged, so True is
    ''' returned only when every step completes; an early Exit Sub inside a loader is not an
    ''' exception, so the summary and calculations still run on whatever was filled.
    ''' </summary>
    Public Function GetCommonActiveData(active_test_data As ZenroLin.belmemex.emax.ActiveTestData, Optional chart_info_report As Object = Nothing, Optional set_atd_image_scale_index_based_on_chart_id As Boolean = False) As Boolean
        Try
            ' The agent name is read through references.UI.activeSelection, while the other
            ' methods read the selection through the ActiveSelection property below.
            active_test_data.com.m_AgentName = references.UI.activeSelection.agent.agent_name
            Select Case active_test_data.com.m_Mode
                Case ZenroLin.belmemex.emax.Mode.TestHistory
                    GetDataFromTestHistory(active_test_data)
                    EmaxCalculations.HACK_GetSampFreqFactor(active_test_data)
                Case ZenroLin.belmemex.emax.Mode.ActiveSelection
                    GetDataFromActiveSelection(active_test_data)
                Case ZenroLin.belmemex.emax.Mode.Report
                    ' This loader also sets m_Mode to TestHistory, so after a report load the
                    ' object no longer reports Report mode.
                    GetDataForNonSelectedAsset(active_test_data, chart_info_report, set_atd_image_scale_index_based_on_chart_id)
                    EmaxCalculations.HACK_GetSampFreqFactor(active_test_data)
            End Select
            active_test_data.com.m_AssetSummary = references.Pdo.getBelmeMexAssetSummaryList(active_test_data.com.m_AssetOrgSite, active_test_data.com.m_AssetUUID)
            RunInitialCalculations(active_test_data)
        Catch ex As Exception
            Throw
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Same sequence as the TestHistory branch above, except that the test time passed in replaces
    ''' the selected history entry's time, and the sampling frequency factor step is not run.
    ''' </summary>
    Public Function GetCommonActiveDataOnDate( _
        ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData, _
        gmt_date_time As String) As Boolean
        Try
            With active_test_data
                .com.m_AgentName = ActiveSelection.agent.agent_name
                GetDataFromTestHistory(active_test_data, gmt_date_time)
                .com.m_AssetSummary = references.Pdo.getBelmeMexAssetSummaryList( _
                    .com.m_AssetOrgSite, _
                    .com.m_AssetUUID)
                RunInitialCalculations(active_test_data)
            End With
        Catch ex As Exception
            Throw
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Copies the selected test history entry into com, then queries the raw test data for that
    ''' asset, section, test type and time. It parses the test setup XML into
    ''' ActiveSelection.test.test_setup and writes the tech type id, event UUID and EAM config UUID
    ''' back onto the history selection. Any failure after the copy leaves the copied fields in
    ''' place and ends in the logging path below.
    ''' </summary>
    Private Sub GetDataFromTestHistory(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData, Optional gmt_test_date_time As String = Nothing)
        With active_test_data
            .com.m_AssetTypeID = ActiveSelection.testHistory.belmemex_as_type_id
            ' An empty stored location is replaced by the asset's parent display path built from
            ' its UUID and site.
            If ActiveSelection.testHistory.asset_location = "" Then
                .com.m_AssetLocation = General.GetAssetParentDisplayPath(references.Pdo, ActiveSelection.testHistory.asset_UUID, ActiveSelection.testHistory.asset_org_site, "")
            Else
                .com.m_AssetLocation = ActiveSelection.testHistory.asset_location
            End If
            .com.m_HealthColor = General.convertRGBStringToInteger(ActiveSelection.testHistory.lc_color_code)
            .com.m_as_db_id = ActiveSelection.testHistory.as_db_id
            .com.m_as_db_site = ActiveSelection.testHistory.as_db_site
            .com.m_as_type_code = ActiveSelection.testHistory.as_type_code
            .com.m_AssetOrgSite = ActiveSelection.testHistory.asset_org_site
            .com.m_AssetUUID = ActiveSelection.testHistory.asset_UUID
            .com.m_AssetName = ActiveSelection.testHistory.asset_name
            ' In VB, comparing a String to Nothing is also true for "", so an empty argument falls
            ' back to the history entry's time just like an omitted one.
            If (gmt_test_date_time = Nothing) Then
                gmt_test_date_time = ActiveSelection.testHistory.gmt_date_time
            End If
            .com.m_GMTTestDateTime = gmt_test_date_time
            .com.m_BelmemexAssetSectionId = ActiveSelection.testHistory.belmemex_as_sect_id
            .com.m_BelmemexAssetSectionName = ActiveSelection.testHistory.belmemex_as_sect_name
            ' The tech class id is fixed to 2 here rather than read from history, while report
            ' mode reads belmemex_tech_class_id from the summary.
            .com.m_BelmemexTechClassId = 2
            .com.m_BelmemexTechClassName = ActiveSelection.testHistory.belmemex_class_name
            .com.m_TestName = ActiveSelection.testHistory.test_name
            .com.m_TestTypeId = ActiveSelection.testHistory.test_type_id
            .com.m_HealthName = ActiveSelection.testHistory.belmemex_health_name
            .com.m_HealthLevelID = ActiveSelection.testHistory.lc_health_level_id
            .com.m_AssetSummayPanel = ActiveSelection.testHistory.assetSummaryPanel

            Try
                ' The test time is passed as both date arguments, so the query is narrowed to the
                ' single event at that time.
                .com.m_TestDataDataSet = references.Pdo.getBelmeMexTestDataDataSet( _
                    .com.m_AssetOrgSite, _
                    .com.m_AssetUUID, _
                    .com.m_BelmemexAssetSectionId, _
                    .com.m_TestTypeId, _
                    .com.m_GMTTestDateTime, _
                    .com.m_GMTTestDateTime, _
                    False, , , , , False)

                ' This inner Try isolates the setup parsing: a failure here only clears
                ' test_setup, and the scalar and event lookups below still run.
                Try
                    ' An empty setup table triggers one repeat of the identical query, and its
                    ' result replaces the first data set.
                    If (.com.m_TestDataDataSet.Tables("q_belmemex_test_event_channel_test_setup").Rows.Count <= 0) Then
                        .com.m_TestDataDataSet = references.Pdo.getBelmeMexTestDataDataSet( _
                            .com.m_AssetOrgSite, _
                            .com.m_AssetUUID, _
                            .com.m_BelmemexAssetSectionId, _
                            .com.m_TestTypeId, _
                            .com.m_GMTTestDateTime, _
                            .com.m_GMTTestDateTime, _
                            False, , , , , False)
                    End If


                    If (.com.m_TestDataDataSet.Tables("q_belmemex_test_event_channel_test_setup").Rows.Count > 0) Then
                        ' The first setup row's data_value column holds XML text. It is read into
                        ' a new DataSet and stored on the active selection for later use.
                        Dim xmlSR As IO.StringReader = New IO.StringReader(.com.m_TestDataDataSet.Tables("q_belmemex_test_event_channel_test_setup").Rows(0).Item("data_value").ToString())
                        Dim ds As DataSet = New DataSet
                        ds.ReadXml(xmlSR)
                        ActiveSelection.test.test_setup = ds
                    Else
                        ActiveSelection.test.test_setup = Nothing

                    End If
                Catch ex As Exception
                    ActiveSelection.test.test_setup = Nothing
                End Try

                ' Rows(0) here and on the event table below throws when a table is empty. That
                ' exception is handled by the outer Catch, which logs and exits.
                ActiveSelection.testHistory.tech_type_id = .com.m_TestDataDataSet.Tables("q_belmemex_test_scalar_data").Rows(0)("belmemex_tech_type_id")
                ActiveSelection.testHistory.test_event_uuid = .com.m_TestDataDataSet.Tables("q_belmemex_test_event_by_asset").Rows(0)("UUID").ToString()
                ' A DBNull or empty eam_config_uuid becomes "", so the history entry always holds
                ' a string rather than DBNull.
                If String.IsNullOrEmpty(.com.m_TestDataDataSet.Tables("q_belmemex_test_event_by_asset").Rows(0)("eam_config_uuid").ToString()) Then
                    ActiveSelection.testHistory.eam_config_uuid = ""
                Else
                    ActiveSelection.testHistory.eam_config_uuid = .com.m_TestDataDataSet.Tables("q_belmemex_test_event_by_asset").Rows(0)("eam_config_uuid").ToString()
                End If

                ' The displayed test time comes from the event row's display_gmt_event, formatted
                ' with the UI's date-time format rather than taken from m_GMTTestDateTime.
                .com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.FormatDisplayDateTime(.com.m_TestDataDataSet.Tables("q_belmemex_test_event_by_asset").Rows(0)("display_gmt_event"), references.UI.DateTimeFormat)
            Catch ex As Exception
                ' The user is always told raw data is missing. Only in diagnostic mode do the
                ' exception text and the query keys follow as further messages.
                InformUser.ProgramError(MultiLang.Translate("Raw Data is not available"), MultiLang.Translate("Not available"))
                If active_test_data.GetUIRef.isDiagnosticMode() Then
                    InformUser.ProgramError(ex.ToString(), MultiLang.Translate("Data Error"))
                    InformUser.ProgramError("Asset site:" & .com.m_AssetOrgSite & Environment.NewLine & _
                        "Asset UUID:" & .com.m_AssetUUID & Environment.NewLine & _
                        "Asset BelmemexAssetSectionId:" & .com.m_BelmemexAssetSectionId & Environment.NewLine & _
                        "Asset TestTypeId:" & CInt(.com.m_TestTypeId) & Environment.NewLine & _
                        "Asset GMTTestDateTime:" & .com.m_GMTTestDateTime, MultiLang.Translate("Data Error"))
                End If

                ' CodeBase is a file URI, so its directory is combined with ErrorLog and a
                ' CaptureDate_ name containing the test time, and Uri.LocalPath turns it back into
                ' a disk path. A retry for the same test time appends to the same file.
                Dim error_log_file As String = New Uri(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\CaptureDate_" & .com.m_GMTTestDateTime & ".txt").LocalPath
                Dim error_fileInfo As IO.FileInfo = New IO.FileInfo(error_log_file)
                ' The cleanup runs only when the folder already exists; a newly created folder has
                ' nothing to clean.
                If Not error_fileInfo.Directory.Exists Then
                    IO.Directory.CreateDirectory(error_fileInfo.DirectoryName)
                Else
                    ' clean out error log > 5 days
                    Dim error_file_directory As String = New Uri(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\").LocalPath
                    Dim error_files As String() = System.IO.Directory.GetFiles(error_file_directory)
                    Dim each_error_file As String
                    For Each each_error_file In error_files
                        Dim error_f As IO.FileInfo = New IO.FileInfo(each_error_file)
                        ' Files last accessed more than five days before now are deleted, for
                        ' example a file last read nine days ago is removed, while one read three
                        ' days ago is kept.
                        If error_f.LastAccessTime < DateTime.Now.AddDays(-5) Then
                            error_f.Delete()
                        End If
                    Next
                End If
                ' The second argument True opens the file in append mode, so earlier entries for
                ' the same capture time are kept.
                Dim errFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(error_log_file, True)
                errFile.WriteLine(String.Concat("Asset Site:", .com.m_AssetOrgSite))
                errFile.WriteLine(String.Concat("Asset UUID:", .com.m_AssetUUID))
                errFile.WriteLine("Asset BelmemexAssetSectionId:" & .com.m_BelmemexAssetSectionId)
                errFile.WriteLine("Asset TestTypeId:" & CInt(.com.m_TestTypeId))
                errFile.WriteLine(String.Concat("Asset GMTTestDateTime:", .com.m_GMTTestDateTime))
                errFile.WriteLine("=======Exception Below======")
                errFile.WriteLine(ex.ToString())
                errFile.Close()
                ' Returning instead of rethrowing lets GetCommonActiveData go on to the summary
                ' and calculations with the partially filled com block.
                Exit Sub
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Copies the currently selected asset and test into com without querying any test data.
    ''' m_TestTypeId and the test time are not set here, so they keep whatever the caller left on
    ''' the object.
    ''' </summary>
    Private Sub GetDataFromActiveSelection(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData)
        With active_test_data
            .com.m_AssetTypeID = ActiveSelection.asset.belmemex_as_type_id
            .com.m_AssetLocation = ActiveSelection.asset.asset_location
            .com.m_HealthColor = General.convertRGBStringToInteger(ActiveSelection.asset.lc_color_code)
            .com.m_AssetName = ActiveSelection.asset.name
            .com.m_HealthName = ActiveSelection.asset.belmemex_health_name
            .com.m_as_db_id = ActiveSelection.asset.as_db_id
            .com.m_as_db_site = ActiveSelection.asset.as_db_site
            .com.m_as_type_code = ActiveSelection.asset.as_type_code
            ' Site and UUID are taken from the selected test first. Because "= Nothing" is also
            ' true for "", an empty or missing value falls back to the selected asset's own site
            ' and UUID.
            .com.m_AssetOrgSite = ActiveSelection.test.asset_org_site
            .com.m_AssetUUID = ActiveSelection.test.asset_UUID
            If .com.m_AssetOrgSite = Nothing Then .com.m_AssetOrgSite = ActiveSelection.asset.asset_org_site
            If .com.m_AssetUUID = Nothing Then .com.m_AssetUUID = ActiveSelection.asset.asset_UUID
            .com.m_BelmemexAssetSectionId = ActiveSelection.test.belmemex_as_sect_id
            .com.m_BelmemexAssetSectionName = ActiveSelection.test.belmemex_as_sect_name
            .com.m_BelmemexTechClassId = 2
            .com.m_BelmemexTechClassName = ActiveSelection.test.belmemex_class_name
            ' The health level is read from the test history selection, while the other health
            ' fields come from the selected asset.
            .com.m_HealthLevelID = ActiveSelection.testHistory.lc_health_level_id
        End With
    End Sub

    ''' <summary>
    ''' Loads a chart's asset and test from chart_info_report, which must be a ChartInfoForReport:
    ''' any other type fails the DirectCast. The asset list, tech summary and health level are
    ''' fetched before the raw data. An empty test time is resolved to the asset's latest test of
    ''' that type. Exit Sub on either failure path also skips the optional scale index step at the
    ''' end.
    ''' </summary>
    Private Sub GetDataForNonSelectedAsset(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData, chart_info_report As Object, Optional set_atd_image_scale_index_based_on_chart_id As Boolean = False)
        ' DirectCast of Nothing yields Nothing, and the first property access below then throws.
        ' Either failure propagates out of GetCommonActiveData.
        Dim chartInfo = DirectCast(chart_info_report, ChartInfoForReport)
        With active_test_data
            .com.m_Mode = ZenroLin.belmemex.emax.Mode.TestHistory
            .com.m_AssetOrgSite = chartInfo.AssetOrgSite
            .com.m_AssetUUID = chartInfo.AssetUUID
            .com.m_TestTypeId = chartInfo.TestTypeID
            .com.m_GMTTestDateTime = chartInfo.GMTTestDateTime
            .com.m_BelmemexAssetSectionId = chartInfo.belmemex_as_sect_id

            Dim assetsList As DataSet, testSummaryByAsset As DataSet
            ' The assets list cached on the active selection is reused only when its first asset
            ' row matches the requested site and UUID. Otherwise the list is fetched again and
            ' replaces the cache.
            If ActiveSelection.assetsList Is Nothing Then
                assetsList = references.Pdo.getAssetsList(.com.m_AssetOrgSite, .com.m_AssetUUID)
                ActiveSelection.assetsList = assetsList
            Else
                Dim sel_affl_site As String = ActiveSelection.assetsList.Tables("asset").Rows(0).Item("asset_org_site")
                Dim sel_asset_uuid As String = Convert.ToString(ActiveSelection.assetsList.Tables("asset").Rows(0).Item("asset_UUID"))
                If sel_affl_site = .com.m_AssetOrgSite AndAlso sel_asset_uuid = .com.m_AssetUUID Then
                    assetsList = ActiveSelection.assetsList
                Else
                    assetsList = references.Pdo.getAssetsList(.com.m_AssetOrgSite, .com.m_AssetUUID)
                    ActiveSelection.assetsList = assetsList
                End If
            End If
            ' Only the first Asset row is used: its user_tag_ident becomes the asset name.
            .com.m_AssetName = assetsList.Tables("Asset").Rows(0).Item("user_tag_ident")
            .com.m_AssetTypeID = assetsList.Tables("Asset").Rows(0).Item("belmemex_as_type_id")
            .com.m_as_type_code = assetsList.Tables("Asset").Rows(0).Item("as_type_code").ToString

            Dim possible_updates As DataSet = references.Pdo.getBelmeMexTechSummaryByAssetList(.com.m_AssetUUID)
            testSummaryByAsset = possible_updates

            ' The filter quotes both keys, for example test_type_id = '7' AND belmemex_as_sect_id
            ' = '3'. If no row matches, Item(0) below throws outside any Try here, so the
            ' exception reaches the caller's rethrow.
            Dim q_belmemex_test_summary_by_asset() As DataRow = testSummaryByAsset.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = '" & .com.m_TestTypeId & "' AND belmemex_as_sect_id = '" & .com.m_BelmemexAssetSectionId & "'")
            ' The matched row then supplies the section name, tech class id and class name, and
            ' the test name. The tech class id is taken from this row rather than fixed.
            .com.m_BelmemexAssetSectionId = q_belmemex_test_summary_by_asset(0).Item("belmemex_as_sect_id")
            .com.m_BelmemexTechClassId = q_belmemex_test_summary_by_asset(0).Item("belmemex_tech_class_id")
            .com.m_BelmemexAssetSectionName = q_belmemex_test_summary_by_asset(0).Item("belmemex_as_sect_name")
            .com.m_BelmemexTechClassName = q_belmemex_test_summary_by_asset(0).Item("belmemex_class_name")
            .com.m_TestName = q_belmemex_test_summary_by_asset(0).Item("test_name")

            ' get health color
            Dim health_name As String = ""
            Dim health_color As String = ""
            Dim health_level As Integer
            ' The three locals are passed in, and their values after the call become the health
            ' name, level and colour. The colour string is converted to an integer as in the other
            ' loaders.
            General.GetHealthLevel(references.Pdo, .com.m_AssetOrgSite, .com.m_AssetUUID, health_level, health_name, health_color, -1)
            .com.m_HealthName = health_name
            .com.m_HealthLevelID = health_level
            .com.m_HealthColor = General.convertRGBStringToInteger(health_color)

            Try
                If (.com.m_GMTTestDateTime = "") Then ' means we are in report mode and we want to get the latest date time value for the chosen test type
                    Dim latestTestGMTEventForAsset As DataSet = references.Pdo.getLatestTestsByAssetList(.com.m_AssetOrgSite, .com.m_AssetUUID)
                    ' Only rows for the requested test type are kept; the empty second argument
                    ' applies no sort. The first row's MaxOfgmt_event then supplies the test time.
                    Dim latestTestGMTEventForTestType As DataRow() = latestTestGMTEventForAsset.Tables("q_belmemex_latest_tests_by_asset_id").Select("test_type_id='" & .com.m_TestTypeId & "'", "")
                    ' Custom test does not have data retrieval per display rules, this causes query to return zero record, causes app crash.
                    ' This will catch and output relevant error message without app crash.
                    If (latestTestGMTEventForTestType.Length = 0) Then
                        Dim outmgs As String = MultiLang.Translate("No Test Available")
                        ' When isMsgHide is set, the message is stored in HiddenMsg for the caller
                        ' instead of being shown in a dialog.
                        If .com.isMsgHide Then
                            .com.HiddenMsg = outmgs
                        Else
                            InformUser.ProgramError(outmgs, MultiLang.Translate("Data Error"))
                        End If
                        Exit Sub
                    End If
                    .com.m_GMTTestDateTime = latestTestGMTEventForTestType(0).Item("MaxOfgmt_event")
                End If

                ' The test time, given or just resolved, is passed for both date arguments, as in
                ' the history loader. This call does not pass the trailing arguments that the
                ' history loader gives.
                .com.m_TestDataDataSet = references.Pdo.getBelmeMexTestDataDataSet( _
                    .com.m_AssetOrgSite, _
                    .com.m_AssetUUID, _
                    .com.m_BelmemexAssetSectionId, _
                    .com.m_TestTypeId, _
                    .com.m_GMTTestDateTime, _
                    .com.m_GMTTestDateTime, _
                    False)
                ' The display time is set only when an event row exists; with no rows
                ' m_GMTDisplayTestDateTime keeps its prior value and no error is raised.
                If (.com.m_TestDataDataSet.Tables("q_belmemex_test_event_by_asset").Rows.Count > 0) Then
                    Dim tst_ds As DataSet = .com.m_TestDataDataSet
                    Dim ximb As Date = tst_ds.Tables("q_belmemex_test_event_by_asset").Rows(0).Item("display_gmt_event")
                    .com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.FormatDisplayDateTime(ximb, references.UI.DateTimeFormat)
                End If

            Catch ex As Exception


                ' In this path the diagnostic details are shown one field per message, and the
                ' user-facing message obeys isMsgHide like the no-test case above.
                Dim errmsg As String = MultiLang.Translate("Raw Data is not available")
                If active_test_data.GetUIRef.isDiagnosticMode() Then
                    InformUser.ProgramError(ex.ToString(), MultiLang.Translate("Data Error"))
                    InformUser.ProgramError(String.Concat("Asset site:", .com.m_AssetOrgSite), MultiLang.Translate("Data Error"))
                    InformUser.ProgramError(String.Concat("Asset UUID:", .com.m_AssetUUID), MultiLang.Translate("Data Error"))
                    InformUser.ProgramError(String.Concat("Asset BelmemexAssetSectionId:", .com.m_BelmemexAssetSectionId), MultiLang.Translate("Data Error"))
                    InformUser.ProgramError(String.Concat("Asset TestTypeId:", CInt(.com.m_TestTypeId)), MultiLang.Translate("Data Error"))
                    InformUser.ProgramError(String.Concat("Asset GMTTestDateTime:", .com.m_GMTTestDateTime), MultiLang.Translate("Data Error"))
                End If

                ' Same log location, five-day cleanup and append-mode write as in the history
                ' loader, keyed on the test time known at the moment of failure.
                Dim error_log_file As String = New Uri(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\CaptureDate_" & .com.m_GMTTestDateTime & ".txt").LocalPath
                Dim error_fileInfo As IO.FileInfo = New IO.FileInfo(error_log_file)
                If Not error_fileInfo.Directory.Exists Then
                    IO.Directory.CreateDirectory(error_fileInfo.DirectoryName)
                Else
                    '' clean out error log > 5 days
                    Dim error_file_directory As String = New Uri(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase) & "\ErrorLog\").LocalPath
                    Dim error_files As String() = System.IO.Directory.GetFiles(error_file_directory)
                    Dim each_error_file As String
                    For Each each_error_file In error_files
                        Dim error_f As IO.FileInfo = New IO.FileInfo(each_error_file)
                        If error_f.LastAccessTime < DateTime.Now.AddDays(-5) Then
                            error_f.Delete()
                        End If
                    Next
                End If
                Dim errFile As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(error_log_file, True)
                errFile.WriteLine(String.Concat("Asset Site:", .com.m_AssetOrgSite))
                errFile.WriteLine(String.Concat("Asset UUID:", .com.m_AssetUUID))
                errFile.WriteLine("Asset BelmemexAssetSectionId:" & .com.m_BelmemexAssetSectionId)
                errFile.WriteLine("Asset TestTypeId:" & CInt(.com.m_TestTypeId))
                errFile.WriteLine(String.Concat("Asset GMTTestDateTime:", .com.m_GMTTestDateTime))
                errFile.WriteLine("=======Exception Below======")
                errFile.WriteLine(ex.ToString())
                errFile.Close()

                If .com.isMsgHide Then
                    .com.HiddenMsg = errmsg
                Else
                    InformUser.ProgramError(errmsg, MultiLang.Translate("Data Error"))
                End If
                Exit Sub
            End Try
        End With

        ' optionally sets atd image scale index based on chart info
        If set_atd_image_scale_index_based_on_chart_id Then
            ' Reached only when both data steps above succeed and the caller asked for it; the
            ' chart's GraphID and image_scale_index choose the target.
            setATDScaleIndexBasedOnChartID(active_test_data, chartInfo.GraphID, chartInfo.image_scale_index)
        End If
    End Sub

    ''' <summary>
    ''' Maps a chart id string to one ScaleIndex on the test data and overwrites it. Ids "1305",
    ''' "1316" and any id not listed change nothing. Several ids share a target, for example "1301",
    ''' "1901" and "2101" all set power.TD. An exception during the assignment is swallowed, leaving
    ''' the previous index.
    ''' </summary>
    Private Sub setATDScaleIndexBasedOnChartID(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData, chart_id As String, scale_index As Integer)
        If scale_index = -2 Then Exit Sub ' do not override belmemex calculated scale_index if it is -2. do not set scale_index for IDs not on list.
        Try
            Select Case chart_id
                Case "1101" ' Breakaway Eccenticity
                    active_test_data.eccen.Spec.ScaleIndex = scale_index
                Case "1102" ' Eccentricity
                    active_test_data.eccen.TD.ScaleIndex = scale_index
                Case "1201" ' Breaker Chart
                    active_test_data.inrush.Spec.ScaleIndex = scale_index
                Case "1202" ' InRush/Motor Restar
                    active_test_data.inrush.Spec.ScaleIndex = scale_index
                Case "1301" ' RMS Current/Voltage Time Chart
                    active_test_data.power.TD.ScaleIndex = scale_index
                Case "1302" ' Voltage Demodulate Chart
                    active_test_data.power.vc_FFT.ScaleIndex = scale_index
                Case "1303" ' Voltage Harmonic Spectrum Chart
                    active_test_data.power.vc_Harm.ScaleIndex = scale_index
                Case "1304" ' Powr Demodulate Chart
                    active_test_data.power.Pw_FFT.ScaleIndex = scale_index
                Case "1305" ' Phase Angle Chart
                Case "1314", "2114" ' Power Trend Chart
                    active_test_data.power.Results.ScaleIndex = scale_index
                Case "1315" ' Instantaneous Power Chart
                    active_test_data.power.Instant.ScaleIndex = scale_index
                Case "1316" ' Loading Chart
                Case "1401" ' Rotation Evaluation Chart
                    active_test_data.RotEval.Spec.ScaleIndex = scale_index
                Case "1402" ' Rotation Evaluation Part Speed/Envelope
                    active_test_data.RotEval.TD.ScaleIndex = scale_index
                Case "1403" ' Rotation Envalulation T-F Chart
                    active_test_data.RotEval.TD.ScaleIndex = scale_index
                Case "1501" ' Rotation Bearing Eval Chart
                    active_test_data.demod.Spec.ScaleIndex = scale_index
                Case "1502" ' Rotation Bearing Eval Part Speed/Envelope
                    active_test_data.demod.TD.ScaleIndex = scale_index
                Case "1901" ' Loading Tie
                    active_test_data.power.TD.ScaleIndex = scale_index
                Case "2001" ' Spectral Distribution
                    active_test_data.RotEval.Spec.ScaleIndex = scale_index
                Case "2002" ' Rotation Evaluation Part Speed/Envelope
                    active_test_data.RotEval.TD.ScaleIndex = scale_index
                Case "2101" ' Comp Loading Tie
                    active_test_data.power.TD.ScaleIndex = scale_index
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the calculator that matches com.m_TestTypeId and runs its Init step on the same test
    ''' data object. Several test types share one calculator and differ only in the Type passed, for
    ''' example comp_start runs InRush with Startup like motor_startup. A test type matching no Case
    ''' gets no initial calculation.
    ''' </summary>
    Private Sub RunInitialCalculations(ByRef active_test_data As ZenroLin.belmemex.emax.ActiveTestData)
        With active_test_data
            Select Case .com.m_TestTypeId
                Case BelmemexTestTypes.breakaway_eccentricity, BelmemexTestTypes.Eccentricity
                    Dim ock As New calculations.Eccen(references, active_test_data)
                    ock.InitEccenData()
                Case BelmemexTestTypes.motor_restart ' inrush
                    Dim ock As New calculations.InRush(references, active_test_data)
                    ock.InitInRushData(calculations.InRush.Type.Restart)
                Case BelmemexTestTypes.motor_startup, BelmemexTestTypes.DCInRush ' inrush
                    Dim ock As New calculations.InRush(references, active_test_data)
                    ock.InitInRushData(calculations.InRush.Type.Startup)
                Case BelmemexTestTypes.comp_start
                    Dim ock As New calculations.InRush(references, active_test_data)
                    ock.InitInRushData(calculations.InRush.Type.Startup)
                Case BelmemexTestTypes.motor_rms_current, BelmemexTestTypes.motor_power_compare
                    Dim ock As New calculations.Power(references, active_test_data)
                    ock.InitPowerData(calculations.Power.Type.Current)
                Case BelmemexTestTypes.load_tie
                    Dim ock As New calculations.Power(references, active_test_data)
                    ock.InitPowerData(calculations.Power.Type.Power)
                Case BelmemexTestTypes.motor_noload
                    Dim ock As New calculations.RotEval(references, active_test_data)
                    ock.InitRotEvalData(calculations.RotEval.Type.Standard)
                Case BelmemexTestTypes.spec_dist
                    Dim ock As New calculations.RotEval(references, active_test_data)
                    ock.InitRotEvalData(calculations.RotEval.Type.Summary)
                Case BelmemexTestTypes.motor_bearing_eval, BelmemexTestTypes.Demodulation
                    ' Unlike the other calculators, Demod takes a third constructor argument,
                    ' passed here as Nothing.
                    Dim ock As New calculations.Demod(references, active_test_data, Nothing)
                    ock.InitDemodData()
            End Select
        End With

    End Sub

    ''' <summary>
    ''' The selection is read through references on each access, so every use sees the object
    ''' references currently holds rather than a copy taken at construction.
    ''' </summary>
    Private ReadOnly Property ActiveSelection() As Global.belmemex.util.selection.ActiveSelection
        Get
            Return references.ActiveSelection
        End Get
    End Property

End Class
